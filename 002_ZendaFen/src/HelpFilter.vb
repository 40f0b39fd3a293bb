' Holds one filter's name and query, together with its record position and length in the stream;
' totalLength gives the bytes the two strings take as UTF-16 plus fixed overhead.
Option Explicit On
Option Strict On

'
' this namespace contains the objects used to store Help data
'

Friend Class HelpFilter
    Inherits Object

#Region "Variables"
    Private mname As String = ""
    Private mquery As String = ""
    ''' <summary>
    ''' -1 and 0 mark a filter whose stream position and length have not been set.
    ''' </summary>
    Private pos As Long = -1
    Private origLen As Integer = 0
#End Region

#Region "Properties"
    Public Property name() As String
        Get
            name = mname
        End Get
        Set(ByVal Value As String)
            mname = Value
        End Set
    End Property

    Public Property query() As String
        Get
            query = mquery
        End Get
        Set(ByVal Value As String)
            mquery = Value
        End Set
    End Property

    Public ReadOnly Property StringsLength() As Integer
        Get
            ' Len of Nothing is 0, so a property set to Nothing counts as empty.
            StringsLength = Len(name) + Len(query)
        End Get
    End Property

    Public ReadOnly Property totalLength() As Integer
        Get
            ' Len counts characters and each takes two bytes, so name "ab" and query "xyz" give 5
            ' × 2 + 8 = 18.
            totalLength = StringsLength * 2
            ' 4 for header + 4 (just 4, not 4x4)
            ' for both fields
            totalLength += 8
        End Get
    End Property

    Public Property originalStreamPosition() As Long
        Get
            originalStreamPosition = pos
        End Get
        Set(ByVal Value As Long)
            pos = Value
        End Set
    End Property

    Public Property originalLength() As Integer
        Get
            originalLength = origLen
        End Get
        Set(ByVal Value As Integer)
            origLen = Value
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Overrides"
    Public Overrides Function ToString() As String
        Dim ret As String = "Filter: " & name
        ret = ret & vbCrLf & "  " & query
        Return ret
    End Function
#End Region

End Class
