' Holds a plugin definition: parent and nested namespace names, their TOC names, a nested
' attribute file name, and the record's stream position and length. Each string defaults to empty,
' and the size properties turn the string lengths into a byte count.
Option Explicit On
Option Strict On

'
' this namespace contains the objects used to store Help data
'

''' <summary>
''' A userdefined collection's plugin definition
''' </summary>
Friend Class HelpPlugin
    Inherits Object

#Region "Variables"
    Private mparentNamespace As String = ""
    Private mnestedNamespace As String = ""
    Private mparentTOC As String = ""
    Private mnestedTOC As String = ""
    Private mnestedAttr As String = ""
    ''' <summary>
    ''' -1 and 0 stand for a plugin not yet located in the stream.
    ''' </summary>
    Private pos As Long = -1
    Private origLen As Integer = 0
#End Region

#Region "Properties"
    Public Property parentNamespace() As String
        Get
            parentNamespace = mparentNamespace
        End Get
        Set(ByVal Value As String)
            mparentNamespace = Value
        End Set
    End Property

    Public Property nestedNamespace() As String
        Get
            nestedNamespace = mnestedNamespace
        End Get
        Set(ByVal Value As String)
            mnestedNamespace = Value
        End Set
    End Property

    Public Property parentTOC() As String
        Get
            parentTOC = mparentTOC
        End Get
        Set(ByVal Value As String)
            mparentTOC = Value
        End Set
    End Property

    Public Property nestedTOC() As String
        Get
            nestedTOC = mnestedTOC
        End Get
        Set(ByVal Value As String)
            mnestedTOC = Value
        End Set
    End Property

    Public Property nestedHxA() As String
        Get
            ' nestedHxA is backed by mnestedAttr; the names differ, but it is one value.
            nestedHxA = mnestedAttr
        End Get
        Set(ByVal Value As String)
            mnestedAttr = Value
        End Set
    End Property

    Public ReadOnly Property StringsLength() As Integer
        Get
            ' Four of the five strings are counted; parentNamespace is left out of the length.
            StringsLength = Len(parentTOC) + Len(nestedNamespace) + _
                            Len(nestedTOC) + Len(nestedHxA)
        End Get
    End Property

    Public ReadOnly Property totalLength() As Integer
        Get
            ' Each counted field adds a fixed 4 bytes, so parentTOC "p", nestedNamespace "ns" and
            ' the rest empty give 3 × 2 + 16 = 22.
            totalLength = StringsLength * 2
            ' 4 for header + 4 (just 4, not 4x4)
            ' for the all 4 fields
            totalLength += 16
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
        ' The plugin is labelled by nestedNamespace, and parentNamespace does not appear in the
        ' text.
        Dim ret As String = "Plugin: " & nestedNamespace
        ret = ret & vbCrLf & " ParentTOC=" & parentTOC
        ret = ret & vbCrLf & " NestedTOC=" & nestedTOC
        ret = ret & vbCrLf & " NestedHxA=" & nestedHxA
        Return ret
    End Function
#End Region

End Class
