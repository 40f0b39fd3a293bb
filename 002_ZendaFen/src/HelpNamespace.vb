' Holds a namespace's name, collection file path and description, plus its record's stream
' position and length. getHelpFolder and getTOCFile derive paths from hxcPath. getTOCFile opens
' that file through HXCReader, takes the TOC file name from it and resolves that name against the
' collection file's folder. Both return an empty string when anything fails.
Option Explicit On
Option Strict On


'
' this namespace contains the objects used to store Help data
'

Friend Class HelpNamespace
    Inherits Object

#Region "Variables"
    Private mnamespaceName As String = ""
    Private mhxcPath As String = ""
    ''' <summary>
    ''' mdescription has no initializer, so description is Nothing until it is set. Len of Nothing
    ''' is 0, so the lengths still work.
    ''' </summary>
    Private mdescription As String
    Private pos As Long = -1
    Private origLen As Integer = 0
#End Region

#Region "Properties"
    Public Property namespaceName() As String
        Get
            namespaceName = mnamespaceName
        End Get
        Set(ByVal Value As String)
            mnamespaceName = Value
        End Set
    End Property

    Public Property hxcPath() As String
        Get
            hxcPath = mhxcPath
        End Get
        Set(ByVal Value As String)
            mhxcPath = Value
        End Set
    End Property

    Public Property description() As String
        Get
            description = mdescription
        End Get
        Set(ByVal Value As String)
            mdescription = Value
        End Set
    End Property

    Public ReadOnly Property StringsLength() As Integer
        Get
            StringsLength = Len(namespaceName) + Len(hxcPath) + _
                            Len(description)
        End Get
    End Property

    Public ReadOnly Property totalLength() As Integer
        Get
            ' Three fixed 4-byte slots are added, so name "ns", path "a.HxC" and no description
            ' give 7 × 2 + 12 = 26.
            totalLength = StringsLength * 2
            ' 4 for header + 4 (just 4, not 4x4)
            ' for the all 3 fields
            totalLength += 12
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

#Region "Methods"
    Public Function getHelpFolder() As String
        Try
            getHelpFolder = ""
            ' FileInfo resolves a relative hxcPath against the current directory; an empty path
            ' throws and leaves the result at "".
            getHelpFolder = (New System.IO.FileInfo(hxcPath)).Directory.FullName
        Catch ex As Exception
        End Try
    End Function

    Public Function getTOCFile() As String
        Try
            getTOCFile = ""

            Dim hxc As New HXCReader(hxcPath)
            Dim vt As String = hxc.getTOC
            ' Path.Combine returns vt unchanged when it is rooted and the folder alone when it is
            ' empty; with hxcPath "C:\h\c.HxC" and TOC "c.HxT" the result is "C:\h\c.HxT". A
            ' Nothing TOC makes Combine throw, so "" is returned.
            vt = IO.Path.Combine((New System.IO.FileInfo(hxcPath)).Directory.FullName, vt)
            getTOCFile = vt
        Catch ex As Exception
        End Try
    End Function

#End Region

#Region "Constructors"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Overrides"
    Public Overrides Function ToString() As String
        Try
            ' A Nothing description joins as an empty string.
            Dim ret As String = "Namespace: " & mnamespaceName
            ret = ret & vbCrLf & "  " & hxcPath
            ret = ret & vbCrLf & "  " & description
            Return ret
        Catch ex As Exception
        End Try
    End Function
#End Region

End Class
