Imports VBdocmanNET

''' <summary>
''' Documentation built through the progress dialog's compile, as the settings dialog starts it.
''' </summary>
Public Class CompileTests

    ''' <summary>
    ''' The progress dialog set up for the projects, as the settings dialog's compile buttons leave it.
    ''' </summary>
    Private Shared Function prepare(ByVal host As SampleHost, ByVal ParamArray projects() As EnvDTE.Project) As ProgressDlg
        ' The dialog lives in a shared field, so the cancel test puts a new one there when it is
        ' done.
        Dim dlg As ProgressDlg = VBdocmanNET.Globals.mProgressDlg
        dlg.VBInstance = CType(host.dte.proxy, EnvDTE.DTE)
        ' A new Collection replaces any list left by an earlier prepare, so only these projects
        ' are compiled.
        dlg.projectsToCompile = New Collection
        For Each p As EnvDTE.Project In projects
            dlg.projectsToCompile.Add(p)
        Next
        Return dlg
    End Function

    Private Shared Sub compile(ByVal host As SampleHost, ByVal ParamArray projects() As EnvDTE.Project)
        ' startCompile is called without showing the dialog, unlike the cancel test, which goes
        ' through Show.
        prepare(host, projects).startCompile()
    End Sub

    ''' <summary>
    ''' The page of the member with that full name.
    ''' </summary>
    Private Shared Function page(ByVal folder As String, ByVal fullName As String) As String
        ' Pages are found by their title, not by file name; the first match wins, and no match
        ' fails the test with the name.
        For Each f As String In IO.Directory.GetFiles(folder, "topic_*.htm")
            Dim text As String = IO.File.ReadAllText(f)
            If text.Contains("<title>" & fullName & "</title>") Then Return text
        Next
        Throw New Xunit.Sdk.XunitException("No page for " & fullName)
    End Function

    <Fact>
    Public Sub ProjectCompileWritesPagesFromTheComments()
        Using host As New SampleHost()
            VBdocmanNET.Globals.comInterface = True
            Settings.saveSettings(CType(host.dte.proxy, EnvDTE.DTE))
            compile(host, host.project(1))
            ' Output goes to VBdoc inside the project's folder.
            Dim output As String = IO.Path.Combine(host.folder, "Sample", "VBdoc")
            ' These are the HTML Help project, contents, index and title page, each named after
            ' the project.
            For Each name As String In {"Sample.hhp", "Sample.hhc", "Sample.hhk", "Sample+title.htm"}
                Assert.True(IO.File.Exists(IO.Path.Combine(output, name)), name)
            Next
            Dim grow As String = page(output, "Sample.Geometry.Circle.Grow")
            Assert.Contains("Grows the circle.", grow)
            ' The parameter is listed as a dt/dd pair, with "Required." before its text.
            Assert.Contains("<dt>factor</dt><dd>Required. How many times larger.</dd>", grow)
            Assert.Contains("The new radius.", grow)
            Assert.Contains("Grow(2) doubles the radius.", grow)
            ' "@see .Area" becomes a link to Area's topic page, whose file name is hexadecimal.
            Assert.Matches("<a href=""topic_[0-9A-F]+\.htm"">Area</a>", grow)
            Assert.Contains("The radius of the circle.", page(output, "Sample.Geometry.Circle.Radius"))
            Assert.Contains("Circles are round.", page(output, "Sample.Geometry.Circle"))
            Assert.Contains("Project: Sample", VBdocmanNET.Globals.log)
            ' Inherited past a framework interface's member, from the overridden one.
            Assert.Contains("Closes the base.", page(output, "Sample.Links.Runner.Close"))
            ' Two 'same' references naming each other end the walk.
            page(output, "Sample.Links.Runner.Ping")
            ' Circle implements IShape, so IShape must not report itself as a subclass of Circle.
            Assert.False(VBdocmanNET.Globals.store.interfaces("Sample.Geometry.IShape").isSubclassOf("Sample.Geometry.Circle"))
        End Using
    End Sub

    <Fact>
    Public Sub XmlCommentsGiveParametersReturnRemarksExampleAndLinks()
        Using host As New SampleHost()
            ' No settings are saved first; Multiply's page comes from the XML comment in Tools.vb.
            compile(host, host.project(1))
            Dim multiply As String = page(IO.Path.Combine(host.folder, "Sample", "VBdoc"), "Sample.Helpers.Tools.Multiply")
            Assert.Contains("Multiplies two numbers.", multiply)
            Assert.Contains("<dt>a</dt><dd>Required. The first factor.</dd>", multiply)
            ' The returns text stands in its own paragraph.
            Assert.Contains("<p>The product.</p>", multiply)
            Assert.Contains("Only whole numbers.", multiply)
            Assert.Contains("Multiply(2, 3) gives 6.", multiply)
            ' The seealso cref ".Add" becomes a link to Add's page.
            Assert.Matches("<a href=""topic_[0-9A-F]+\.htm"">Add</a>", multiply)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsAreSavedToTheProjectAndFilterTheMembers()
        Dim folder As String
        Using host As New SampleHost()
            folder = host.folder
            ' Reset has no doc comment and Moved is an event, so with these off, neither gets a
            ' page (checked at the end).
            VBdocmanNET.Globals.comNonCommented = False
            VBdocmanNET.Globals.comEvent = False
            VBdocmanNET.Globals.titlePageText = "Saved title"
            Settings.saveSettings(CType(host.dte.proxy, EnvDTE.DTE))
        End Using
        ' A new host reads them back from the project's Globals, as after a restart.
        Using host As New SampleHost(existing:=folder)
            ' The second host reads the settings back on opening, before anything is compiled.
            Assert.False(VBdocmanNET.Globals.comNonCommented)
            Assert.Equal("Saved title", VBdocmanNET.Globals.titlePageText)
            compile(host, host.project(1))
            Dim output As String = IO.Path.Combine(folder, "Sample", "VBdoc")
            page(output, "Sample.Geometry.Circle.Grow")
            Assert.Throws(Of Xunit.Sdk.XunitException)(Function() page(output, "Sample.Helpers.Tools.Reset"))
            Assert.Throws(Of Xunit.Sdk.XunitException)(Function() page(output, "Sample.Geometry.Circle.Moved"))
            ' The saved title reaches the title page.
            Assert.Contains("Saved title", host.fileText("Sample/VBdoc/Sample+title.htm"))
        End Using
    End Sub

    <Fact>
    Public Sub TemplateMacrosAndSplitIntoSeveralFiles()
        Dim folder As String
        Using host As New SampleHost()
            folder = host.folder
            ' As the settings dialog sets them when a template is chosen from a folder.
            VBdocmanNET.Globals.templateFolder = IO.Path.Combine(folder, "Templates")
            ' The template path is built with a backslash under the chosen folder.
            VBdocmanNET.Globals.templatePath = VBdocmanNET.Globals.templateFolder & "\macros.vbdt"
            Settings.saveSettings(CType(host.dte.proxy, EnvDTE.DTE))
            compile(host, host.project(1))
        End Using
        ' The output is read after the host is disposed, so the files must stay on disk.
        Dim output As String = IO.Path.Combine(folder, "Sample", "VBdoc")
        Dim pages As New List(Of String)
        For Each f As String In IO.Directory.GetFiles(output, "topic_*.txt")
            pages.Add(IO.File.ReadAllText(f))
        Next
        ' The macros template writes .txt pages whose name line gives the member name in upper
        ' case.
        Dim grow As String = pages.Find(Function(p) p.Contains("name=Circle.GROW "))
        ' After the id and counter, one "[index:name]" line follows for each parameter.
        Assert.Matches("name=Circle\.GROW id=\d+ counter=1,2\r?\n\[1:factor\]\r?\n", grow)
        Assert.Contains("no parameters", pages.Find(Function(p) p.Contains("name=Tools.Reset ")))
        ' b is Add's second parameter.
        Assert.Contains("[2:b]", pages.Find(Function(p) p.Contains("name=Tools.Add ")))
        ' The quoted file target of the @see gives notes.htm on both sides of the bar.
        Assert.Contains("see=notes.htm|notes.htm", pages.Find(Function(p) p.Contains("name=Runner.Linked ")))
        Assert.DoesNotContain("second part", grow)
        ' The split sends Grow's second part to its own file, named after the member.
        Assert.Equal("second part of Circle.Grow", IO.File.ReadAllText(IO.Path.Combine(output, "Circle.Grow.part")).Trim())
    End Sub

    <Fact>
    Public Sub BlocksWithoutTheirEndTagDropTheRestOfTheTemplate()
        ' Each header opens a block, $IFNOTEMPTY$ or $DOLIST$, that is never closed.
        For Each header As String In {"$IFNOTEMPTY$ $OUTPUT-PATH$", "$DOLIST$ $SEE-LINK-LIST$"}
            ' A new GUID name keeps each template file apart.
            Dim file As String = IO.Path.Combine(TestHome.init(), Guid.NewGuid().ToString("N") & ".vbdt")
            IO.File.WriteAllText(file, "$vbdoc-description$" & vbLf & "Kept" & vbLf & header & vbLf & "dropped" & vbLf & "$end-vbdoc-description$" & vbLf)
            ' Only the line before the header survives, followed by a space, and everything from
            ' the header on is dropped.
            Assert.Equal("Kept ", New Template().getTemplateDescription(file))
        Next
    End Sub

    <Fact>
    Public Sub SolutionCompileWritesTheGroupFiles()
        Using host As New SampleHost("Group.sln")
            ' Group.sln holds the two projects.
            compile(host, host.project(1), host.project(2))
            Dim output As String = IO.Path.Combine(host.folder, "Sample", "VBdoc")
            ' The solution's help project names both projects' .chm files.
            Assert.Contains("Sample.chm", host.fileText("Sample/VBdoc/Solution+.hhp"))
            Assert.Contains("Other.chm", host.fileText("Sample/VBdoc/Solution+.hhp"))
            Assert.True(IO.File.Exists(IO.Path.Combine(output, "Solution+.hhc")))
            ' Each project still gets its own help project, and Other's is written into this same
            ' folder.
            Assert.True(IO.File.Exists(IO.Path.Combine(output, "Other.hhp")))
            Assert.Contains("Adds one.", page(output, "Other.Counter.Increment"))
        End Using
    End Sub

    <Fact>
    Public Sub CancelDuringTheBuildAbortsIt()
        Using host As New SampleHost()
            ' prepare alone does not compile, so here the build starts only through Show.
            Dim dlg As ProgressDlg = prepare(host, host.project(1))
            Try
                ' Load queues the build; the click queued after it runs at the build's first DoEvents.
                dlg.Show()
                dlg.BeginInvoke(New MethodInvoker(AddressOf dlg.CancelButtn.PerformClick))
                Application.DoEvents()
                ' The caption reports the abort, and the Show button stays disabled.
                Assert.Equal("Compilation aborted by user", dlg.Text)
                Assert.False(dlg.ShowButton.Enabled)
                Dim output As String = IO.Path.Combine(host.folder, "Sample", "VBdoc")
                ' The check passes if there is no output folder, or if the folder holds no topic
                ' pages.
                Assert.False(IO.Directory.Exists(output) AndAlso IO.Directory.GetFiles(output, "topic_*.htm").Length > 0)
                dlg.OKButton.PerformClick()
                ' OK after the abort disposes the dialog.
                Assert.True(dlg.IsDisposed)
            Finally
                ' The shared slot gets a new dialog even when an assertion fails, so later prepare
                ' calls never receive a disposed one.
                VBdocmanNET.Globals.mProgressDlg = New ProgressDlg
            End Try
        End Using
    End Sub
End Class
