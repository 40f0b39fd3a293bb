' Holds two locations with an integer ID, plus the record's stream position and length. Both
' location getters append a backslash unless the stored value already ends in a slash of either
' kind. StringsLength and totalLength measure those returned values, so the added separator counts
' toward the byte size.
Option Explicit On
Option Strict On

'
' this namespace contains the objects used to store Help data
'

Friend Class HelpLocations
    Inherits Object

#Region "Variables"
    Private mloc1 As String = ""
    Private mloc2 As String = ""
    ''' <summary>
    ''' ID starts at 1 and the position at -1 until they are set.
    ''' </summary>
    Private mID As Integer = 1
    Private pos As Long = -1
    Private origLen As Integer = 0
#End Region

#Region "Properties"
    Public Property location1() As String
        Get
            Dim vs As String
            vs = mloc1
            Dim s1 As String = Right(vs, 1)
            ' An empty value gives Right = "", so "" comes back as "\"; "C:\help" becomes
            ' "C:\help\", and "C:\help/" is kept as it is.
            If s1 <> "\" And s1 <> "/" Then
                vs = vs & "\"
            End If
            location1 = vs
        End Get
        Set(ByVal Value As String)
            mloc1 = Value
        End Set
    End Property

    Public Property location2() As String
        Get
            Dim vs As String
            vs = mloc2
            Dim s1 As String = Right(vs, 1)
            If s1 <> "\" And s1 <> "/" Then
                vs = vs & "\"
            End If
            location2 = vs
        End Get
        Set(ByVal Value As String)
            mloc2 = Value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            ID = mID
        End Get
        Set(ByVal Value As Integer)
            mID = Value
        End Set
    End Property

    Public ReadOnly Property StringsLength() As Integer
        Get
            StringsLength = Len(location1) + Len(location2)
        End Get
    End Property

    Public ReadOnly Property totalLength() As Integer
        Get
            ' With location1 "C:\a" and location2 empty, the getters give 5 + 1 characters, so the
            ' total is 6 × 2 + 8 + 4 = 24 bytes.
            totalLength = StringsLength * 2
            ' 4 for header + 4 (just 4, not 4x4)
            ' for the key
            totalLength += 8
            ' 4 for the int value
            totalLength += 4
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
        Dim ret As String = "Locations:"
        ' ToString shows the slash-terminated forms, not the stored values.
        ret = ret & vbCrLf & "  " & location1
        ret = ret & vbCrLf & "  " & location2
        Return ret
    End Function
#End Region

End Class
