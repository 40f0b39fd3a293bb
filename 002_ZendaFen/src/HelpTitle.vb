' Holds a title's name, four file paths and a language ID, plus its record's stream position and
' length. The setters keep the full path, but each file getter passes it through getFileName.
' Callers, StringsLength, totalLength and ToString therefore all see only the file name part.
' totalLength converts the summed character counts into UTF-16 bytes and adds fixed overhead.
Option Explicit On
Option Strict On

'
' this namespace contains the objects used to store Help data
'

Friend Class HelpTitle
    Inherits Object

#Region "Variables"
    Private mname As String = ""
    Private mtitleFile As String = ""
    Private mindexfile As String = ""
    Private mqueryFile As String = ""
    Private mattrFile As String = ""
    ''' <summary>
    ''' 1033 is kept when no langId is assigned, and -1 and 0 mark an unset stream position and
    ''' length.
    ''' </summary>
    Private mlangId As Integer = 1033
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

    Public Property titleFile() As String
        Get
            ' With mtitleFile "C:\h\t.HxS", this returns "t.HxS".
            titleFile = getFileName(mtitleFile)
        End Get
        Set(ByVal Value As String)
            mtitleFile = Value
        End Set
    End Property

    Public Property indexFile() As String
        Get
            indexFile = getFileName(mindexfile)
        End Get
        Set(ByVal Value As String)
            mindexfile = Value
        End Set
    End Property

    Public Property queryFile() As String
        Get
            queryFile = getFileName(mqueryFile)
        End Get
        Set(ByVal Value As String)
            mqueryFile = Value
        End Set
    End Property

    Public Property attrFile() As String
        Get
            attrFile = getFileName(mattrFile)
        End Get
        Set(ByVal Value As String)
            mattrFile = Value
        End Set
    End Property

    Public Property langID() As Integer
        Get
            langID = mlangId
        End Get
        Set(ByVal Value As Integer)
            mlangId = Value
        End Set
    End Property

    Public ReadOnly Property StringsLength() As Integer
        Get
            ' The file terms use getter results, so a folder in a stored path adds nothing to the
            ' count.
            StringsLength = Len(name) + Len(attrFile) + _
                            Len(indexFile) + Len(queryFile) + Len(titleFile)
        End Get
    End Property

    Public ReadOnly Property totalLength() As Integer
        Get
            ' The fixed bytes total 20 + 8 + 16 = 44, so name "T" and titleFile "t.HxS" with the
            ' other files empty give 6 × 2 + 44 = 56.
            totalLength = StringsLength * 2
            ' 4 for header + 4 for the string length * 5 = 20
            totalLength += 20
            ' 4 for langId * 2 lenghts: tag, content = 8
            ' 4 x 4 for lenghs of 4 files = 16
            totalLength += 8 + 16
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

#Region "Helpers"
    Private Function getFileName(ByVal filePath As String) As String
        Try
            getFileName = ""
            ' Nothing compares equal to "" in Visual Basic, so it also yields an empty name; a
            ' path that FileInfo rejects throws and leaves "".
            If Not filePath = "" Then
                Dim finf As New System.IO.FileInfo(filePath)
                getFileName = finf.Name
            End If
        Catch ex As Exception
        End Try
    End Function
#End Region

#Region "Overrides"
    Public Overrides Function ToString() As String
        Dim ret As String = "Title: " & name
        ret = ret & vbCrLf & " Title=" & titleFile
        ret = ret & vbCrLf & " Index=" & indexFile
        ret = ret & vbCrLf & " Query=" & queryFile
        ret = ret & vbCrLf & " Attr=" & attrFile
        ' langID is always printed, even at its default of 1033.
        ret = ret & vbCrLf & " LangID=" & CStr(langID)

        Return ret
    End Function
#End Region

End Class
