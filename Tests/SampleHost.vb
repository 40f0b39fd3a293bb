Imports VSHost

''' <summary>
''' A copy of the sample solution in a temporary folder, opened in the host stand-in with the
''' add-in connected, as Visual Studio would run it.
''' </summary>
Public Class SampleHost
    Implements IDisposable

    Public ReadOnly folder As String
    Public ReadOnly dte As HostDTE

    Public Sub New(Optional ByVal path As String = "Sample/Sample.vbproj", Optional ByVal file As String = Nothing, Optional ByVal existing As String = Nothing)
        folder = existing
        If folder Is Nothing Then
            folder = IO.Path.Combine(TestHome.init(), Guid.NewGuid().ToString("N"))
            copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Data"), folder)
        End If
        dte = HostDTE.open(IO.Path.Combine(folder, path), If(file Is Nothing, Nothing, IO.Path.Combine(folder, file)))
        dte.connectAddIn()
    End Sub

    Private Shared Sub copy(ByVal source As String, ByVal target As String)
        IO.Directory.CreateDirectory(target)
        For Each f As String In IO.Directory.GetFiles(source)
            IO.File.Copy(f, IO.Path.Combine(target, IO.Path.GetFileName(f)))
        Next
        For Each d As String In IO.Directory.GetDirectories(source)
            copy(d, IO.Path.Combine(target, IO.Path.GetFileName(d)))
        Next
    End Sub

    Public Function project(ByVal index As Integer) As EnvDTE.Project
        Return CType(dte.Solution.Projects.Item(index).proxy, EnvDTE.Project)
    End Function

    Public ReadOnly Property document() As HostDocument
        Get
            Return dte.ActiveDocument
        End Get
    End Property

    ''' <summary>
    ''' Puts the caret at the start of the first line holding the text.
    ''' </summary>
    Public Sub caretAt(ByVal text As String)
        Dim offset As Integer = document.text.IndexOf(text)
        document.Selection.moveTo(offset, offset)
    End Sub

    Public Sub click(ByVal caption As String)
        dte.click(dte.findButton(caption))
    End Sub

    Public Function fileText(ByVal relative As String) As String
        Return IO.File.ReadAllText(IO.Path.Combine(folder, relative))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        dte.disconnectAddIn()
    End Sub
End Class
