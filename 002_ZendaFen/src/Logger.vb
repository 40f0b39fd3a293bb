Option Explicit On
Option Strict On

''' <summary>
''' Writes messages to the standard output and, when a log file path was given, to that file too.
''' An empty path means no log file.
''' </summary>
Friend Class Logger
    Inherits Object

#Region "Variables"
    Private writer As System.IO.StreamWriter = Nothing
#End Region

#Region "Constructors"
    Public Sub New(ByVal logFile As String)
        MyBase.New()
        If logFile <> "" Then
            writer = New System.IO.StreamWriter(logFile, True)
        End If
    End Sub
#End Region

#Region "Methods"
    Public Sub WriteLine()
        WriteLine("")
    End Sub

    Public Sub WriteLine(ByVal text As String)
        Console.WriteLine(text)
        If Not writer Is Nothing Then
            writer.WriteLine(text)
        End If
    End Sub

    Public Sub close()
        If Not writer Is Nothing Then
            writer.Close()
            writer = Nothing
        End If
    End Sub
#End Region

End Class
