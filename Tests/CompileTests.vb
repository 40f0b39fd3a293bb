Imports VBdocmanNET

''' <summary>
''' Documentation built through the progress dialog's compile, as the settings dialog starts it.
''' </summary>
Public Class CompileTests

    Private Shared Sub compile(ByVal host As SampleHost, ByVal ParamArray projects() As EnvDTE.Project)
        VBdocmanNET.Globals.mProgressDlg.VBInstance = CType(host.dte.proxy, EnvDTE.DTE)
        VBdocmanNET.Globals.mProgressDlg.projectsToCompile = New Collection
        For Each p As EnvDTE.Project In projects
            VBdocmanNET.Globals.mProgressDlg.projectsToCompile.Add(p)
        Next
        VBdocmanNET.Globals.mProgressDlg.startCompile()
    End Sub

    ''' <summary>
    ''' The page of the member with that full name.
    ''' </summary>
    Private Shared Function page(ByVal folder As String, ByVal fullName As String) As String
        For Each f As String In IO.Directory.GetFiles(folder, "topic_*.htm")
            Dim text As String = IO.File.ReadAllText(f)
            If text.Contains("<title>" & fullName & "</title>") Then Return text
        Next
        Throw New Xunit.Sdk.XunitException("No page for " & fullName)
    End Function

    <Fact>
    Public Sub ProjectCompileWritesPagesFromTheComments()
        Using host As New SampleHost()
            compile(host, host.project(1))
            Dim output As String = IO.Path.Combine(host.folder, "Sample", "VBdoc")
            For Each name As String In {"Sample.hhp", "Sample.hhc", "Sample.hhk", "Sample+title.htm"}
                Assert.True(IO.File.Exists(IO.Path.Combine(output, name)), name)
            Next
            Dim grow As String = page(output, "Sample.Geometry.Circle.Grow")
            Assert.Contains("Grows the circle.", grow)
            Assert.Contains("<dt>factor</dt><dd>Required. How many times larger.</dd>", grow)
            Assert.Contains("The new radius.", grow)
            Assert.Contains("The radius of the circle.", page(output, "Sample.Geometry.Circle.Radius"))
            Assert.Contains("Circles are round.", page(output, "Sample.Geometry.Circle"))
            Assert.Contains("Project: Sample", VBdocmanNET.Globals.log)
        End Using
    End Sub

    <Fact>
    Public Sub SolutionCompileWritesTheGroupFiles()
        Using host As New SampleHost("Group.sln")
            compile(host, host.project(1), host.project(2))
            Dim output As String = IO.Path.Combine(host.folder, "Sample", "VBdoc")
            Assert.Contains("Sample.chm", host.fileText("Sample/VBdoc/Solution+.hhp"))
            Assert.Contains("Other.chm", host.fileText("Sample/VBdoc/Solution+.hhp"))
            Assert.True(IO.File.Exists(IO.Path.Combine(output, "Solution+.hhc")))
            Assert.True(IO.File.Exists(IO.Path.Combine(output, "Other.hhp")))
            Assert.Contains("Adds one.", page(output, "Other.Counter.Increment"))
        End Using
    End Sub
End Class
