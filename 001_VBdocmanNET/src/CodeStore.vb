' Gathers the documentable code elements of a Visual Studio project through the EnvDTE code model,
' wraps each one as a Wrapper, and drives the template that writes documentation files from them.
' compile is the entry point: it resets state through initSettings and collects members with
' getMembers and addMemberWithSubmembers into per-kind collections and the all collection. It then
' resolves 'same' references and inherited comments, builds the index and the macro values, and
' writes either one file per page or, through compileSingle, one combined file. The get...List
' functions build link lists for a wrapper from these shared collections and cache the result on
' that wrapper, so they depend on member gathering having run. Each phase polls the global stopped
' flag, and cleanTrash drops the collections when the flag is set.
Imports System.Windows.Forms

''' <summary>
''' Holds the wrapped members of one compilation and turns them into output; initSettings replaces
''' every member collection, so members from an earlier compilation do not carry over into the next.
''' </summary>
Public Class CodeStore
    ''' <summary>
    ''' Each per-kind collection is keyed by Link.getLinkFromWrapper of its wrappers and holds the
    ''' same wrapper objects as all; initSettings creates them and cleanTrash sets them to Nothing.
    ''' </summary>
    Public methods As Collection
    ''' <summary>
    ''' Besides Sproperty wrappers this also receives the Svariable wrappers of public fields in
    ''' classes and structures, which are documented as properties.
    ''' </summary>
    Public properties As Collection
    Public events As Collection
    ''' <summary>
    ''' Holds Smodule and Sclass wrappers together, forms included; getClassesList, getFormsList and
    ''' getModulesList tell them apart by kind and isForm.
    ''' </summary>
    Public classes As Collection
    Public interfaces As Collection
    Public variables As Collection
    Public constants As Collection
    Public structures As Collection
    Public enumerations As Collection
    Public declares As Collection
    Public delegates As Collection
    Public attributes As Collection
    Public namespaces As Collection

    ''' <summary>
    ''' Set by compile from makeIndex: every wrapper in all, keyed by its link and in the order of
    ''' all; compileSingle sorts it before use.
    ''' </summary>
    Dim index As Collection
    ''' <summary>
    ''' Help ID handed out by addMemberWithSubmembers; compile restarts it at 100, and it grows for
    ''' every wrapped element, including ones the settings later reject, so IDs can have gaps.
    ''' </summary>
    Dim nextHelpID As Integer

    'members sorted by kind, used when everything is compiled into a single file
    Private cmethods As New Collection
    ''' <summary>
    ''' Along with cmethods, these lists are refilled only by compileSingle from the sorted index;
    ''' cmethods also takes Sdeclare wrappers, and cobjects, cforms and cmodules split the Sclass
    ''' and Smodule wrappers between them.
    ''' </summary>
    Private cevents As New Collection
    Private cconstants As New Collection
    Private cvariables As New Collection
    Private cforms As New Collection
    Private cobjects As New Collection
    Private cmodules As New Collection
    Private cdelegates As New Collection
    Private cinterfaces As New Collection
    Private cenums As New Collection
    Private cprops As New Collection
    Private cstruct As New Collection

    ''' <summary>
    ''' Used only when compileGroup is set, where compile turns each project's name into an item of
    ''' GROUP-PROJECTS-LIST.
    ''' </summary>
    Private mvarSolutionProjects As New Collection  'contains (visual studio api link to) projects included in the page group
    ''' <summary>Returns or sets the visual studio api links to projects which are compiled as a group</summary>
    ''' <remarks></remarks>
    Public Property solutionProjects() As Collection
        Get
            solutionProjects = mvarSolutionProjects
        End Get
        Set(ByVal value As Collection)
            mvarSolutionProjects = value
        End Set
    End Property


    ''' <summary>
    ''' When True, compile and compileSingle also write the solution-level 'Solution+' project and
    ''' contents output, and GROUP-PROJECTS-LIST is filled from solutionProjects.
    ''' </summary>
    Private mvarcompileGroup As Boolean = False
    Public Property compileGroup() As Boolean
        Get
            compileGroup = mvarcompileGroup
        End Get
        Set(ByVal value As Boolean)
            mvarcompileGroup = value
        End Set
    End Property


    ''' <summary>
    ''' Set to each wrapper just before its compile() output is produced, so code that reads
    ''' compiledWrapper during page generation sees that page's own member.
    ''' </summary>
    Private mvarcompiledWrapper As Wrapper
    Public Property compiledWrapper() As Wrapper
        Get
            compiledWrapper = mvarcompiledWrapper
        End Get
        Set(ByVal value As Wrapper)
            mvarcompiledWrapper = value
        End Set
    End Property


    ''' <summary>
    ''' Keyed by link id like the per-kind collections; each wrapper that is kept goes into all and
    ''' into one per-kind collection.
    ''' </summary>
    Private mvarall As Collection ' of Wrappers to all the members in the project
    Public Property all() As Collection
        Get
            all = mvarall
        End Get
        Set(ByVal value As Collection)
            mvarall = value
        End Set
    End Property


    Private mvarcompiledProject As EnvDTE.Project
    ''' <summary>Project being compiled</summary>
    ''' <remarks></remarks>
    Public Property compiledProject() As EnvDTE.Project
        Get
            compiledProject = mvarcompiledProject
        End Get
        Set(ByVal value As EnvDTE.Project)
            ' The field is assigned before initSettings runs because initSettings reads
            ' compiledProject.DTE; an exception from initSettings is swallowed and the project
            ' stays assigned.
            Try
                mvarcompiledProject = value
                initSettings()
            Catch ex As Exception
            End Try
        End Set
    End Property


    ''' <summary>
    ''' Replaced with a new Template on every initSettings call, so a reference to an earlier
    ''' template object does not see later loads.
    ''' </summary>
    Private mvartemplate As New Template
    ''' <summary>template being used in the compilation of this object</summary>
    ''' <remarks></remarks>
    Public ReadOnly Property template() As Template
        Get
            template = mvartemplate
        End Get
    End Property

    ''' <summary>
    ''' Resets all member collections and the wrapper name maps, reloads the settings for
    ''' compiledProject through its DTE, and loads a new template from templatePath; compiledProject
    ''' must already be set or the DTE access throws.
    ''' </summary>
    Private Sub initSettings()
        all = New Collection ' of Wrappers to all the members in the project
        methods = New Collection
        properties = New Collection
        events = New Collection
        classes = New Collection
        interfaces = New Collection
        variables = New Collection
        constants = New Collection
        structures = New Collection
        enumerations = New Collection
        declares = New Collection
        delegates = New Collection
        attributes = New Collection
        namespaces = New Collection

        ' Cleared together with the collections so that entries from a previous run are not kept.
        wrapperNamesToIds.Clear()
        IdsTowrapperNames.Clear()
        Dim vbinstance As EnvDTE.DTE
        vbinstance = compiledProject.DTE
        Settings.getSettings(vbinstance, compiledProject)
        mvartemplate = New Template
        template.loadSrc(templatePath, False)
    End Sub


    ''' <summary>
    ''' Runs a whole generation. The order of the phases matters: comments are resolved before
    ''' linking, the index and contents macros are set before any page body is evaluated, and the
    ''' SPLIT macro then chooses between one combined file and many files. After each phase
    ''' Application.DoEvents lets the progress dialog handle a cancel click, and a set stopped flag
    ''' makes the run release its collections through cleanTrash and return.
    ''' </summary>
    Public Sub compile(ByVal VBInstance As EnvDTE.DTE)

        ' Runs again even though the compiledProject setter already called it, so every compile
        ' starts with empty collections and a newly loaded template.
        initSettings()
        ' The prompt appears only when automatic links and commenting of uncommented members are
        ' both on; answering Yes sets addSee to False before any member is gathered, so every
        ' later step sees it switched off.
        If addSee And comNonCommented Then
            Dim answer As MsgBoxResult
            answer = MsgBox("You have checked to automatically find interesting links. " & _
                        "With many non-commented members this may significantly prolong compile time. " & _
                        "Do you want to temporarily disable this option during this compilation?", _
                        MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Do you want to disable automatic interesting links?")
            If answer = MsgBoxResult.Yes Then
                addSee = False
            End If
        End If

        '--- make sure that the output directory exists ---
        '    otherwise attempt to create it
        If Not System.IO.Directory.Exists(outputPath) Then
            ' If the folder cannot be created, the error is logged and compile returns before
            ' anything is analysed or written.
            Try
                System.IO.Directory.CreateDirectory(outputPath)
            Catch ex As Exception
                addToLog("Cannot create output directory: " & outputPath)
                addToLog(ex.Message)
                Exit Sub
            End Try
        End If

        lastLog = ""
        addToLog("Project: " & compiledProject.Name)

        mProgressDlg.ShowProgress("Analysing the project...")

        template.init()

        'Pass1: initialisation of wrappers (populating dictionaries)
        allClassesAndInterfaces = Nothing

        ' Help IDs start at 100 on every run and are handed out in traversal order by
        ' addMemberWithSubmembers.
        nextHelpID = 100

        ' The CHAR-ENCODING macro is trimmed of spaces and leading tabs; the value UTF-8 selects
        ' UTF-8 output and any other value selects oEncoding.none for every file written
        ' afterwards.
        Dim charEncoding As String = LTrimAlsoTabs(Trim(template.evaluateMacro("CHAR-ENCODING", False)))
        If charEncoding = "UTF-8" Then
            FileOperations.outputEncoding = FileOperations.oEncoding.utf_8
        Else
            FileOperations.outputEncoding = FileOperations.oEncoding.none
        End If

        ' Fills all and the per-kind collections, which every later phase reads.
        getMembers(VBInstance)

        ' Application.DoEvents lets a click on the progress dialog's cancel button set stopped;
        ' the check then releases the collections through cleanTrash and ends the run.
        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If

        mProgressDlg.ShowProgress("Processing 'same' tags...")
        ' 'Same' references are resolved first, so a member that copies another member's comment
        ' already has it before missing comments are inherited in the next phase.
        unSameComments()

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If


        mProgressDlg.ShowProgress("Inheritting missing comments...")
        inheritMissingComments()

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If

        'Pass2: linking
        For Each wr As Wrapper In all
            ' needsModule is stored on each wrapper before the index is turned into links, because
            ' linkifyIndex reads it to decide whether to append the containing element's name.
            wr.needsModule = wr.needsModuleName()

            Application.DoEvents()
            If stopped Then
                cleanTrash()
                Exit Sub
            End If
        Next

        'make the index, so that we can dump it into the STD macro
        'in the template
        mProgressDlg.ShowProgress("Analysing index...")
        ' The index must exist before INDEX-LINK-LIST is set, and the per-page loop further down
        ' walks it.
        index = makeIndex()
        'we can dump the INDEX-LINK-LIST in the STD macro
        template.setMacroValue("INDEX-LINK-LIST", linkifyIndex(index))

        mProgressDlg.ShowProgress("Analysing TOC...")
        ' makeContents fills only NAMESPACES-LINK-LIST with entries and binds the other list
        ' macros to empty collections.
        makeContents()

        'adds values of macros which only vary with the setting
        'these macros are used in title and they substitute the corresponding user fields
        template.setMacroValue("user-field1-name", Replace(user1Label, "$", "$$"))
        ' Each '$' in these values is doubled before it is stored, so a label 'Cost $' is stored
        ' as 'Cost $$'; the CUSTOM-VAR, TITLE-PAGE-TEXT and TOPIC-FOOTER values are stored
        ' unchanged.
        template.setMacroValue("user-field2-name", Replace(user2Label, "$", "$$"))
        template.setMacroValue("user-field3-name", Replace(user3Label, "$", "$$"))
        template.setMacroValue("user-field4-name", Replace(user4Label, "$", "$$"))
        template.setMacroValue("user-field5-name", Replace(user5Label, "$", "$$"))
        template.setMacroValue("HXCOMP-PATH", Replace(hxcompPath, "$", "$$"))
        template.setMacroValue("CUSTOM-VAR1", customVar1)
        template.setMacroValue("CUSTOM-VAR2", customVar2)
        template.setMacroValue("CUSTOM-VAR3", customVar3)


        'solution name macro
        Dim solutionName As String
        ' The solution file's name without folder or extension becomes SOLUTION-NAME; a solution
        ' at 'work\Shop.sln' gives 'Shop'.
        solutionName = compiledProject.DTE.Solution.FullName
        solutionName = System.IO.Path.GetFileNameWithoutExtension(solutionName)
        template.setMacroValue("SOLUTION-NAME", solutionName)

        'vbdoc-path macro
        template.setMacroValue("VBDOC-PATH", Replace(appPath, "$", "$$"))

        'template-path macro
        Dim folder As String = templateFolder
        ' A trailing backslash is removed from the template folder before it goes into
        ' TEMPLATE-PATH.
        If Right(folder, 1) = "\" Then
            folder = Left(folder, Len(folder) - 1)
        End If
        template.setMacroValue("TEMPLATE-PATH", Replace(folder, "$", "$$"))


        'edit the output path so that it doesn't end with a backslash
        'this is so that we can rewrite exiting subdirectories
        If Right(outputPath, 1) = "\" Then
            outputPath = Left(outputPath, Len(outputPath) - 1)
        End If

        ' OUTPUT-PATH therefore never ends with a backslash, while outputPath itself always ends
        ' with one from the next line onwards: 'out\' and 'out' both give OUTPUT-PATH 'out' and
        ' outputPath 'out\'.
        template.setMacroValue("OUTPUT-PATH", Replace(outputPath, "$", "$$"))

        'set the \ to the output path
        outputPath = outputPath + "\"


        template.setMacroValue("TITLE-PAGE-TEXT", titlePageText)
        template.setMacroValue("TOPIC-FOOTER", pageFooterText)

        ' The macro is always set, and with compileGroup off it receives an empty collection.
        Dim groupProjects As Collection = New Collection
        Dim litem As ListItem

        If compileGroup Then
            For Each prj As EnvDTE.Project In solutionProjects
                litem = New ListItem
                ' Each project name is stored with a leading double-quote character, so a project
                ' 'Core' gives the item name '"Core'.
                litem.name = """" & prj.Name
                groupProjects.Add(litem)
            Next
        End If
        template.setMacroValue("GROUP-PROJECTS-LIST", groupProjects)

        'if desired, create XML documentation 
        If comWriteDescription Then
            ' The XML documentation is written before any page, from all the wrappers, whatever
            ' the SPLIT value is.
            mProgressDlg.ShowProgress("assembly XML documentation file...")
            createXMLdoc(VBInstance)
        End If

        'Pass 3: individual files are created

        'compile only one page
        If template.evaluateMacro("SPLIT", False) = "0" Then
            ' A SPLIT value of "0" sends everything into one file through compileSingle, which
            ' also runs the after-generation programs, so compile returns right after it.
            compileSingle(VBInstance)
            Exit Sub
        End If

        '=================================================================
        '---------------------------compile group project file------------
        '=================================================================

        Dim projName As String
        Dim fileErr As Integer
        Dim projectExtension As String
        ' In the grouped case the solution output uses the fixed base name 'Solution+' with the
        ' same extensions as the project's own files.
        If compileGroup Then
            mProgressDlg.ShowProgress("solution's project file...")
            projectExtension = template.evaluateMacro("PROJECT-EXT", False)
            projName = "Solution+"
            ' Bodies go through saveCompiledTextToFiles, so a template body can split itself into
            ' several files with newFileDelimiter lines; the text before the first delimiter goes
            ' to the path given here.
            fileErr = saveCompiledTextToFiles(outputPath & projName & projectExtension, template.evaluateMacro("vbdoc-group-project-body", False))

            Application.DoEvents()
            If stopped Then
                cleanTrash()
                Exit Sub
            End If
            '--- compile group contents file ------
            mProgressDlg.ShowProgress("solution's contents...")
            Dim contentsExt As String = template.evaluateMacro("CONTENTS-EXT", False)
            fileErr = saveCompiledTextToFiles(outputPath & projName & contentsExt, template.evaluateMacro("vbdoc-group-contents-body", False))

            Application.DoEvents()
            If stopped Then
                cleanTrash()
                Exit Sub
            End If
        End If

        '=================================================================
        '---------------------------compile project file------------------
        '=================================================================

        mProgressDlg.ShowProgress("project file...")
        projectExtension = template.evaluateMacro("PROJECT-EXT", False)
        projName = compiledProject.Name

        ' PROJECT-NAME is set before any project-level body is evaluated, so each of the following
        ' bodies can use it.
        template.setMacroValue("PROJECT-NAME", projName)
        fileErr = saveCompiledTextToFiles(outputPath & projName & projectExtension, template.evaluateMacro("vbdoc-project-body", False))

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If

        '--- compile contents file ------
        mProgressDlg.ShowProgress("contents...")

        Dim ext As String = template.evaluateMacro("CONTENTS-EXT", False)
        fileErr = saveCompiledTextToFiles(outputPath & projName & ext, template.evaluateMacro("vbdoc-contents-body", False))

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If

        '--- compile index file ------

        mProgressDlg.ShowProgress("index...")

        Dim indExt As String = template.evaluateMacro("INDEX-EXT", False)
        fileErr = saveCompiledTextToFiles(outputPath & projName & indExt, template.evaluateMacro("vbdoc-index-body", False))

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If

        '--- compile title page ---
        mProgressDlg.ShowProgress("title page...")

        Dim memberExt As String = template.evaluateMacro("MEMBER-EXT", False)
        ' The title page is named after the project with '+title' and the member extension, for
        ' example 'App+title' followed by MEMBER-EXT.
        fileErr = saveCompiledTextToFiles(outputPath & projName & "+title" & memberExt, template.evaluateMacro("vbdoc-title-body", False))

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If

        '--- compile member pages ---
        memberExt = template.evaluateMacro("MEMBER-EXT", False)

        ' Each wrapper in the index gets its own page file named by its encodedLink; the body of a
        ' page can still create further files through newFileDelimiter.
        If Not index Is Nothing AndAlso index.Count > 0 Then
            'Not index Is Nothing part fixes the bug whereby the application
            'crashes when you compile a VB solution without any files in it.
            For Each wr As Wrapper In index
                Application.DoEvents()
                If stopped Then
                    cleanTrash()
                    Exit Sub
                End If

                ' compiledWrapper is set before compile() is called, so anything that reads it
                ' while the page is generated sees this member.
                compiledWrapper = wr
                mProgressDlg.ShowProgress(wr.fullName)

                fileErr = saveCompiledTextToFiles(outputPath & wr.encodedLink & memberExt, wr.compile())
            Next
        End If

        '--- execute after generation ---

        mProgressDlg.ShowProgress("external programs...")
        ' The text of the vbdoc-exec-after macro goes to Exec.Exec only after every file has been
        ' written.
        Exec.Exec(template.evaluateMacro("vbdoc-exec-after", False))

        mProgressDlg.ShowProgress("Done")
    End Sub

    ''' <summary>
    ''' Splits a compiled body into files: the text up to the first newFileDelimiter goes to
    ''' defaultFile, and after each delimiter the rest of that line names the next file. For
    ''' example, "AAA" &amp; delimiter &amp; " pages\b.htm" &amp; vbCr &amp; "BBB" saves "AAA" to
    ''' defaultFile and "BBB" to 'pages\b.htm'. With no delimiter the whole text goes to
    ''' defaultFile, and the result is the last saveToFile return value, or 0 when an exception ends
    ''' the method.
    ''' </summary>
    Private Function saveCompiledTextToFiles(ByVal defaultFile As String, ByVal text As String) As Integer
        Try
            Dim i, j As Integer
            Dim saveFile, fText, newText, line As String
            Dim fileErr As Integer = 2
            saveFile = defaultFile
            fText = text
            newText = text
            ' InStr is 1-based and returns 0 when the delimiter is not found, which ends the loop.
            i = InStr(newText, newFileDelimiter)
            Do While Not (i = 0)
                fText = Left(newText, i - 1)
                newText = Mid(newText, i + Len(newFileDelimiter))

                'gets the next line and extracts file path from it
                j = InStr(newText, vbCr)
                ' Only the vbCr is skipped after the path, so a following vbLf stays at the start
                ' of the next file's text.
                If Not (j = 0) Then
                    line = Left(newText, j - 1)
                    line = Trim(line)
                    newText = Mid(newText, j + 1)
                Else
                    ' When the path line has no vbCr, the whole remainder is taken as the path and
                    ' the last file receives empty text.
                    line = Trim(newText)
                    newText = ""
                End If

                'save to a file previously set then sets the new file
                fileErr = FileOperations.saveToFile(saveFile, fText, False)

                ' Each piece is written when the next delimiter is reached, so a file named after
                ' a delimiter receives the text up to the following delimiter or up to the end.
                saveFile = line
                i = InStr(newText, newFileDelimiter)
            Loop
            'saves the last text
            fileErr = FileOperations.saveToFile(saveFile, newText, False)
            ' The text after the last path line is saved here, so every named file, the last one
            ' included, gets written.
            Return fileErr
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Writes everything into one file, outputPath &amp; projName &amp; fileExt: the project body
    ''' starts the file, and the title, contents, every member and the index are appended in that
    ''' order. Members are appended by walking down from each namespace through parentName matches,
    ''' so a member is written only if its parent chain reaches a wrapper in namespaces through the
    ''' kinds that appendMemberRecursivelyToFile visits.
    ''' </summary>
    Private Sub compileSingle(ByVal VBInstance As EnvDTE.DTE)
        Dim fileExt As String = template.evaluateMacro("MEMBER-EXT", False)
        Dim projName As String
        Dim fileErr As Integer

        '--- compile group project file for solution ------
        If compileGroup Then
            mProgressDlg.ShowProgress("solution's project file...")
            ' fileExt is reassigned here and not set back, so when grouping, the project file and
            ' every piece appended to it below use PROJECT-EXT instead of MEMBER-EXT.
            fileExt = template.evaluateMacro("PROJECT-EXT", False)
            projName = "Solution+"
            fileErr = FileOperations.saveToFile(outputPath & projName & fileExt, template.evaluateMacro("vbdoc-group-project-body", False), False)

            Application.DoEvents()
            If stopped Then
                cleanTrash()
                Exit Sub
            End If

            '--- compile group contents file ------
            mProgressDlg.ShowProgress("solution's contents...")

            ' The group contents body is appended to the same 'Solution+' file, whereas compile
            ' writes it to a separate contents file.
            fileErr = FileOperations.appendToFile(outputPath & projName & fileExt, template.evaluateMacro("vbdoc-group-contents-body", False), False)

            Application.DoEvents()
            If stopped Then
                cleanTrash()
                Exit Sub
            End If
        End If

        '=================================================================
        '---------------------------compile project file------------------
        '=================================================================

        mProgressDlg.ShowProgress("project file...")
        projName = compiledProject.Name

        template.setMacroValue("PROJECT-NAME", projName)

        ' saveToFile starts the project's combined file, and every later piece is added with
        ' appendToFile.
        fileErr = FileOperations.saveToFile(outputPath & projName & fileExt, template.evaluateMacro("vbdoc-project-body", False), False)

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If

        '--- compile title page ---
        mProgressDlg.ShowProgress("title page...")

        fileErr = FileOperations.appendToFile(outputPath & projName & fileExt, template.evaluateMacro("vbdoc-title-body", False), False)

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If

        '--- compile contents file ------
        mProgressDlg.ShowProgress("contents...")
        ' makeContents runs again here even though compile already ran it, binding the list macros
        ' anew before the contents body is evaluated.
        makeContents()
        fileErr = FileOperations.appendToFile(outputPath & projName & fileExt, template.evaluateMacro("vbdoc-contents-body", False), False)

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If

        '--- compiles the individual pages in form and then everything in an alphabetical order

        Dim sorted As Collection = Wrapper.sortWrappers(index)
        Dim sortedNSs As Collection = Wrapper.sortWrappers(namespaces)
        ' The per-kind lists are created anew on every single-file run, so entries from an earlier
        ' run are dropped.
        cmethods = New Collection
        cevents = New Collection
        cconstants = New Collection
        cvariables = New Collection
        cforms = New Collection
        cobjects = New Collection
        cmodules = New Collection
        cdelegates = New Collection
        cinterfaces = New Collection
        cenums = New Collection
        cprops = New Collection
        cstruct = New Collection
        Dim t As String

        If Not sorted Is Nothing Then
            For Each wr As Wrapper In sorted
                ' Wrappers are dispatched by runtime type name. A Sclass or Smodule whose kind is
                ' a module goes to cmodules, a form goes to cforms only while showFormsSeparate is
                ' on, and any other class goes to cobjects; type names not listed, such as
                ' Snamespace, are left out.
                t = TypeName(wr)
                If t = "Smethod" OrElse t = "Sdeclare" Then
                    cmethods.Add(wr)
                ElseIf t = "Sdelegate" Then
                    cdelegates.Add(wr)
                ElseIf t = "Sproperty" Then
                    cprops.Add(wr)
                ElseIf t = "Senumeration" Then
                    cenums.Add(wr)
                ElseIf t = "Sinterface" Then
                    cinterfaces.Add(wr)
                ElseIf t = "Sevent" Then
                    cevents.Add(wr)
                ElseIf t = "Svariable" Then
                    cvariables.Add(wr)
                ElseIf t = "Sconstant" Then
                    cconstants.Add(wr)
                ElseIf t = "Sstructure" Then
                    cstruct.Add(wr)
                ElseIf t = "Smodule" OrElse t = "Sclass" Then
                    If wr.kind = EnvDTE.vsCMElement.vsCMElementModule Then
                        cmodules.Add(wr)
                    Else
                        If wr.isForm() And showFormsSeparate Then
                            cforms.Add(wr)
                        Else
                            cobjects.Add(wr)
                        End If
                    End If
                End If
            Next
        End If

        ' Only namespaces start a walk; nested types and members are reached through
        ' appendMemberRecursivelyToFile.
        For Each nsWrapper As Wrapper In sortedNSs
            appendMemberRecursivelyToFile(nsWrapper, projName, fileExt)
        Next

        '--- appends the index file ------
        mProgressDlg.ShowProgress("index...")
        'we can dump the INDEX-LINK-LIST in the STD macro

        template.setMacroValue("INDEX-LINK-LIST", linkifyIndex(index))

        fileErr = FileOperations.appendToFile(outputPath & projName & fileExt, template.evaluateMacro("vbdoc-index-body", False), False)

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If

        '--- execute after generation ---

        mProgressDlg.ShowProgress("external programs...")
        Exec.Exec(template.evaluateMacro("vbdoc-exec-after", False))

        mProgressDlg.ShowProgress("Done")
    End Sub

    ''' <summary>
    ''' Appends the wrapper's page and then its children, found by scanning each per-kind list for
    ''' entries whose parentName equals this wrapper's fullName, so every container costs one pass
    ''' over each list. Types list constructors, properties, other methods, events, nested classes,
    ''' forms, interfaces, structures, delegates, enumerations, variables and constants, in that
    ''' order; namespaces list classes, forms, interfaces, modules, structures, delegates and
    ''' enumerations.
    ''' </summary>
    Private Sub appendMemberRecursivelyToFile(ByVal wrapper As Wrapper, ByVal projName As String, ByVal ext As String)
        appendMemberToFile(wrapper, projName, ext)
        Dim child As Wrapper
        Dim fullName As Object
        fullName = wrapper.fullName

        ' Any other wrapper kind, such as a method or a property, ends the recursion after its own
        ' page.
        Select Case TypeName(wrapper)
            Case "Smodule", "Sclass", "Sinterface", "Sstructure", "Sdelegate"
                'sorts the modules elements into their respective types
                'sorts them by type and the order they'll appear in documentation
                'these are generally in alphabetical order.
                For Each child In cmethods
                    If child.parentName = fullName Then
                        If CType(child, Smethod).functionKind = EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
                            appendMemberRecursivelyToFile(child, projName, ext)
                        End If
                    End If
                Next
                For Each child In cprops
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cmethods
                    If child.parentName = fullName Then
                        If CType(child, Smethod).functionKind <> EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
                            appendMemberRecursivelyToFile(child, projName, ext)
                        End If
                    End If
                Next
                For Each child In cevents
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cobjects
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cforms
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cinterfaces
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cstruct
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cdelegates
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cenums
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cvariables
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cconstants
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
            ' Nested namespaces are not followed from here; compileSingle visits every namespace
            ' from its own loop.
            Case "Snamespace"
                'sorts the namespace elements into their respective types
                'sorts them by type and the order they'll appear in documentation
                'these are generally in alphabetical order.
                For Each child In cobjects
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cforms
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cinterfaces
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cmodules
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cstruct
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cdelegates
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
                For Each child In cenums
                    If child.parentName = fullName Then
                        appendMemberRecursivelyToFile(child, projName, ext)
                    End If
                Next
        End Select
    End Sub
    ''' <summary>
    ''' Sets compiledWrapper before compile() so the output is produced for this member, then
    ''' appends that output to the combined file.
    ''' </summary>
    Private Sub appendMemberToFile(ByVal wrapper As Wrapper, ByVal projName As String, ByVal ext As String)
        compiledWrapper = wrapper
        mProgressDlg.ShowProgress(wrapper.fullName)
        Dim fileErr As Integer
        fileErr = FileOperations.appendToFile(outputPath & projName & ext, wrapper.compile(), False)

        Application.DoEvents()
        If stopped Then
            cleanTrash()
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Sets all and the public per-kind collections to Nothing; the c lists, index and template
    ''' stay as they are. get...List functions that iterate these collections would fail until
    ''' initSettings creates them again.
    ''' </summary>
    Private Sub cleanTrash()
        all = Nothing
        methods = Nothing
        properties = Nothing
        events = Nothing
        classes = Nothing
        interfaces = Nothing
        variables = Nothing
        constants = Nothing
        structures = Nothing
        enumerations = Nothing
        declares = Nothing
        delegates = Nothing
        attributes = Nothing
        namespaces = Nothing
    End Sub
    ''' <summary>
    ''' Writes the XML documentation next to the active project's file, at the project's folder plus
    ''' its AssemblyName property plus '.xml': 'src\App\App.vbproj' with AssemblyName 'Shop' gives
    ''' 'src\App\Shop.xml'. The header is written with saveToFile, which starts the file; then each
    ''' wrapper's generateXMLdoc text is appended and the closing tags come last. Path and name are
    ''' read from getActiveProject rather than from compiledProject.
    ''' </summary>
    Public Sub createXMLdoc(ByVal VBInstance As EnvDTE.DTE)
        Dim projectName As String = ""
        Dim file As String
        Dim xmlFile As String
        Dim wr As Wrapper
        Dim idx As Integer

        Try

            file = getActiveProject(VBInstance).FullName

            idx = InStrRev(file, "\")

            ' When the path has no backslash, idx is 0 and the full project path is kept as the
            ' prefix.
            If idx Then
                file = Left(file, idx)
            End If

            ' If reading the project or its AssemblyName fails, the method ends before any file is
            ' touched.
            projectName = getActiveProject(VBInstance).Properties.Item("AssemblyName").Value

            file = file & projectName & ".xml"
        Catch ex As Exception
            'this fails when project is not in release mode
            Exit Sub
        End Try

        ' Lines are ended with vbCr alone.
        xmlFile = "<?xml version=""1.0""?>" & vbCr
        xmlFile = xmlFile & "<!--" & vbCr
        xmlFile = xmlFile & "Generated by VBdocman .NET, see http://www.docs-generator.example" & vbCr
        xmlFile = xmlFile & "-->" & vbCr
        xmlFile = xmlFile & "<doc>" & vbCr
        xmlFile = xmlFile & "  <assembly>" & vbCr
        xmlFile = xmlFile & "    <name>" & projectName & "</name>" & vbCr
        xmlFile = xmlFile & "  </assembly>" & vbCr
        xmlFile = xmlFile & "  <members>" & vbCr

        Dim oldfileErr As Integer
        oldfileErr = FileOperations.saveToFile(file, xmlFile, False)

        ' Wrappers are written in the order of all through appendWrapperToXMLdoc, where an
        ' exception from one wrapper is swallowed and the remaining wrappers are still written.
        For Each wr In all
            appendWrapperToXMLdoc(wr, file)
        Next

        xmlFile = "  </members>" & vbCr
        xmlFile = xmlFile & "</doc>" & vbCr

        oldfileErr = FileOperations.appendToFile(file, xmlFile, False)

    End Sub

    Private Sub appendWrapperToXMLdoc(ByVal wr As Wrapper, ByVal file As String)
        Try
            Dim fileErr As Integer
            fileErr = FileOperations.appendToFile(file, wr.generateXMLdoc(), False)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies all into a new collection keyed by each wrapper's link; with On Error Resume Next a
    ''' duplicate key skips the later wrapper, so the first wrapper with a given link wins. The
    ''' result keeps the order of all.
    ''' </summary>
    Public Function makeIndex() As Collection
        Dim idx As Collection = New Collection
        Dim linkKey As String
        'Sorting them is or will be done elsewhere
        On Error Resume Next

        For Each wr As Wrapper In all
            linkKey = Link.getLinkFromWrapper(wr)
            idx.Add(wr, linkKey)
        Next
        Return idx
    End Function
    ''' <summary>
    ''' Binds the list macros used by the contents template. Each per-kind list is a new empty
    ''' collection, and only NAMESPACES-LINK-LIST receives items: one linkifyItem entry per wrapper
    ''' in namespaces, labelled with the namespace's full name. On Error Resume Next keeps an error
    ''' from stopping the method.
    ''' </summary>
    Public Sub makeContents()

        Dim sclasses As Collection = New Collection 'needed for top-level class list in methods and properties

        Dim delegates As Collection = New Collection
        Dim Forms As Collection = New Collection
        Dim mets As Collection = New Collection
        Dim props As Collection = New Collection
        Dim constrs As Collection = New Collection

        Dim vars As Collection = New Collection

        Dim evnts As Collection = New Collection
        Dim ifaces As Collection = New Collection
        Dim consts As Collection = New Collection
        Dim enums As Collection = New Collection
        Dim structs As Collection = New Collection
        Dim modules As Collection = New Collection
        Dim ns As Collection = New Collection
        Dim nsLink As ListItem
        On Error Resume Next

        template.setMacroValue("FORMS-LINK-LIST", Forms)
        template.setMacroValue("OBJECTS-LINK-LIST", sclasses)
        template.setMacroValue("ENUMS-LINK-LIST", enums)
        template.setMacroValue("METHODS-LINK-LIST", mets)
        template.setMacroValue("DELEGATES-LINK-LIST", delegates)
        template.setMacroValue("PROPS-LINK-LIST", props)
        template.setMacroValue("EVENTS-LINK-LIST", evnts)
        template.setMacroValue("VARS-LINK-LIST", vars)
        template.setMacroValue("CONSTANTS-LINK-LIST", consts)
        template.setMacroValue("INTERFACES-LINK-LIST", ifaces)
        template.setMacroValue("STRUCTURES-LINK-LIST", structs)
        template.setMacroValue("CONSTRUCTORS-LINK-LIST", constrs)
        template.setMacroValue("STDMODULES-LINK-LIST", modules)

        Dim overload As Collection = New Collection
        ' OVERLOAD-LINK-LIST is also bound to an empty collection here.
        template.setMacroValue("OVERLOAD-LINK-LIST", overload)

        Dim target As Wrapper
        For Each target In namespaces
            nsLink = linkifyItem(target)
            ns.Add(nsLink)
        Next

        template.setMacroValue("NAMESPACES-LINK-LIST", ns)

    End Sub
    ''' <summary>
    ''' Builds a ListItem for the wrapper; a namespace is labelled with its full dotted name, such
    ''' as 'App.Data', and every other member with its short name.
    ''' </summary>
    Private Function linkifyItem(ByVal member As Wrapper) As ListItem
        Dim itemLink As ListItem
        itemLink = New ListItem(member)

        If TypeName(member) = "Snamespace" Then
            itemLink.label = member.fullName
        Else
            itemLink.label = member.name
        End If
        Return itemLink
    End Function
    ''' <summary>
    ''' Turns the index into labelled links for INDEX-LINK-LIST. Each label is the short name
    ''' followed by a kind word from the get...Type functions, with the parameter list inserted for
    ''' overloaded methods, properties and constructors so that their entries differ. When
    ''' needsModule is set, ' {' &amp; cmo.FullName &amp; '}' is added. Items keep the index order,
    ''' and constants that belong to an enumeration are left out.
    ''' </summary>
    Private Function linkifyIndex(ByVal index As Collection) As Collection
        Dim llist As Collection = New Collection
        Dim lnk As ListItem

        Dim i As Long
        Dim wr As Wrapper
        ' Collection is 1-based, so the loop runs from 1 to Count.
        For i = 1 To index.Count
            wr = CType(index.Item(i), Wrapper)
            lnk = linkifyItem(wr)

            Select Case TypeName(wr)
                Case "Sclass"
                    ' A Sclass whose kind is not a class gets the module wording; wrappers whose
                    ' type name is Smodule match no case here and get no kind word.
                    If wr.kind = EnvDTE.vsCMElement.vsCMElementClass Then
                        lnk.label = lnk.label & " " & getClassType()
                    Else
                        lnk.label = lnk.label & " " & getModuleType()
                    End If
                Case "Sevent"
                    lnk.label = lnk.label & " " & getEventType()

                Case "Sproperty"
                    ' isOverloaded decides whether the parameter list is added: a lone property
                    ' 'Size' gets just 'Size' and the property word, while each of two 'Item'
                    ' overloads also gets its own parameter list.
                    If Me.isOverloaded(wr) Then
                        lnk.label = lnk.label & " " & CType(wr, Sproperty).getParamList
                    End If
                    lnk.label = lnk.label & " " & getPropertyType()

                Case "Svariable"
                    ' Variables whose isProperty is set are labelled with the property word
                    ' instead of the variable word.
                    If CType(wr, Svariable).isProperty Then
                        lnk.label = lnk.label & " " & getPropertyType()
                    Else
                        lnk.label = lnk.label & " " & getVariableType()
                    End If

                Case "Sconstant"
                    'members of enumerations are left out of the index
                    Try
                        ' The constant's parentName is looked up as a key in enumerations: a hit
                        ' means the constant is an enumeration member, so its link is set to
                        ' Nothing and it is skipped below; a missing key throws, and the constant
                        ' is labelled as a constant.
                        Dim enumWrapper As Wrapper = CType(enumerations.Item(wr.parentName), Wrapper)
                        lnk = Nothing
                    Catch ex As Exception
                        lnk.label = lnk.label & " " & getConstantType()
                    End Try
                Case "Smethod", "Sdeclare"
                    If CType(wr, Smethod).functionKind <> EnvDTE.vsCMFunction.vsCMFunctionConstructor Then
                        If Me.isOverloaded(wr) Then
                            lnk.label = lnk.label & " " & CType(wr, Smethod).getParamList
                        End If
                        lnk.label = lnk.label & " " & getMethodType()
                    Else 'constructor
                        Dim c As String
                        Dim cI As Integer
                        ' Constructors are labelled with the class name instead of their own:
                        ' parentName 'App.Data.Order' gives 'Order', followed by the parameter
                        ' list when overloaded and then the constructor word.
                        c = wr.parentName
                        cI = InStrRev(c, ".")
                        c = Mid(c, cI + 1)
                        lnk.label = c

                        If Me.isOverloaded(wr) Then
                            lnk.label = lnk.label & " " & CType(wr, Smethod).getParamList
                        End If
                        lnk.label = lnk.label & " " & getConstructorType()

                    End If
                Case "Sdelegate"
                    lnk.label = lnk.label & " " & getDelegateType()
                Case "Senumeration"
                    lnk.label = lnk.label & " " & getEnumerationType()
                Case "Sinterface"
                    lnk.label = lnk.label & " " & getInterfaceType()
                Case "Sstructure"
                    lnk.label = lnk.label & " " & getStructureType()
                Case "Snamespace"
                    lnk.label = lnk.label & " " & getNamespaceType()

            End Select


            ' For a dropped enumeration member lnk is Nothing here, and the Try swallows the
            ' resulting error.
            If wr.needsModule Then
                Try
                    lnk.label = lnk.label & " {" & wr.cmo.FullName & "}"
                Catch ex As Exception
                End Try
            End If

            ' Only links that are not Nothing are added, which is how enumeration members leave
            ' the index.
            If Not (lnk Is Nothing) Then
                llist.Add(lnk)
            End If
        Next
        Return llist
    End Function
    ''' <summary>
    ''' Returns a one-item list naming the wrapper's parent when that parent is a class, interface
    ''' or structure, keyed by the parent's full name; any other parent gives an empty list. The
    ''' result is cached on the wrapper, except when no parent is found in all under parentName:
    ''' then an empty list is returned uncached and the lookup runs again on the next call.
    ''' </summary>
    Public Function getAppliesList(ByVal wrapper As Wrapper) As Collection
        Dim appliesList As Collection
        If Not (wrapper.cachedAppliesList Is Nothing) Then
            appliesList = wrapper.cachedAppliesList
        Else

            appliesList = New Collection
            Dim p As Wrapper
            Try
                p = CType(all.Item(wrapper.parentName), Wrapper)
                Select Case TypeName(p)
                    Case "Sclass", "Sinterface", "Sstructure"
                        appliesList.Add(New ListItem(p, p.name), p.fullName)
                End Select
                wrapper.cachedAppliesList = appliesList
            Catch ex As Exception
                'could not find the parent, do nothing
            End Try
        End If
        Return appliesList
    End Function
    ''' <summary>
    ''' Lists the properties declared in a class, interface or structure, keyed by lowercased name.
    ''' With showInherited it also adds the non-private properties of each ancestor reached through
    ''' superClassWrapper, each marked 'inherited from' its declaring type. The result is cached on
    ''' the wrapper; other wrapper kinds get an empty list that is not cached.
    ''' </summary>
    Public Function getPropsList(ByVal wrapper As Wrapper) As Collection
        ' On Error GoTo 0 leaves this procedure without an error handler, so an exception such as
        ' a duplicate key in Add goes straight to the caller.
        On Error GoTo 0
        Dim propList As Collection
        If Not (wrapper.cachedPropsList Is Nothing) Then
            propList = wrapper.cachedPropsList
            Return propList
        Else
            propList = New Collection
            Dim p As Wrapper
            Select Case TypeName(wrapper)
                Case "Sclass", "Sinterface", "Sstructure"
                    Dim containerName As Object
                    containerName = wrapper.fullName
                    Dim sn As String
                    For Each p In properties
                        If p.parentName = containerName Then

                            sn = p.name
                            ' The key is the lowercased name, so two properties whose names differ
                            ' only in case, or two overloads with the same name, share a key, and
                            ' the second Add throws.
                            propList.Add(New ListItem(p, sn), LCase(sn))
                        End If
                    Next
                    If showInherited Then
                        Dim base As Wrapper
                        base = wrapper.superClassWrapper
                        Dim curBase As Collection
                        Dim curLink As ListItem
                        While Not (base Is Nothing)
                            ' The base's list comes from a recursive call, which builds it or
                            ' reads its cache, and the items added and annotated here come from
                            ' ListItem.cloneListItems' result rather than from that cached
                            ' collection itself.
                            curBase = ListItem.cloneListItems(getPropsList(base))

                            For Each curLink In curBase
                                ' Private members of a base are not inherited; inherited entries
                                ' are keyed by their label, not by the lowercased name used for
                                ' the wrapper's own members.
                                If Not (curLink.targetWrapper.accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate) Then
                                    propList.Add(curLink, curLink.label)
                                    curLink.comment = "inherited from " & curLink.targetWrapper.parentName
                                End If
                            Next

                            ' The walk continues up the chain until superClassWrapper returns
                            ' Nothing.
                            base = base.superClassWrapper

                        End While
                    End If
                    wrapper.cachedPropsList = propList
            End Select
            Return propList
        End If
    End Function
    ''' <summary>
    ''' Follows the getPropsList scheme for methods: the type's own non-constructor methods and its
    ''' own declares, keyed by lowercased name, then the non-private inherited ones when
    ''' showInherited is set. Constructors are left out because getConstructorsList lists them. The
    ''' result is cached only for class, interface and structure wrappers.
    ''' </summary>
    Public Function getMethodsList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim methodList As Collection
        If Not (wrapper.cachedMethodsList Is Nothing) Then
            methodList = wrapper.cachedMethodsList
            Return methodList
        Else
            methodList = New Collection
            Dim p As Wrapper
            Select Case TypeName(wrapper)
                Case "Sclass", "Sinterface", "Sstructure"
                    Dim containerName As Object
                    containerName = wrapper.fullName
                    Dim sn As String
                    For Each p In methods
                        ' Every entry in methods is cast to Smethod to read functionKind.
                        If (CType(p, Smethod)).functionKind() <> EnvDTE.vsCMFunction.vsCMFunctionConstructor _
                                                    And p.parentName = containerName Then
                            sn = p.name
                            methodList.Add(New ListItem(p, sn), LCase(sn))
                        End If
                    Next
                    ' Declares are kept in their own collection, so they are merged in with a
                    ' separate loop.
                    For Each p In declares
                        If p.parentName = containerName Then
                            sn = p.name
                            methodList.Add(New ListItem(p, sn), LCase(sn))
                        End If
                    Next

                    If showInherited Then
                        Dim base As Wrapper
                        base = wrapper.superClassWrapper
                        Dim curBase As Collection
                        Dim curLink As ListItem
                        While Not (base Is Nothing)

                            curBase = ListItem.cloneListItems(getMethodsList(base))

                            For Each curLink In curBase
                                If Not (curLink.targetWrapper.accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate) Then
                                    methodList.Add(curLink, curLink.label)
                                    curLink.comment = "inherited from " & curLink.targetWrapper.parentName
                                End If
                            Next

                            base = base.superClassWrapper
                        End While
                    End If
                    wrapper.cachedMethodsList = methodList
            End Select

            Return methodList
        End If
    End Function
    ''' <summary>
    ''' Lists a type's constructors, each labelled and keyed with the class's short name plus '
    ''' Constructor'; parentName 'App.Order' gives 'Order Constructor'. Inherited constructors from
    ''' non-private bases follow when showInherited is set, and the result is cached for class,
    ''' interface and structure wrappers.
    ''' </summary>
    Public Function getConstructorsList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim constrList As Collection
        If Not (wrapper.cachedConstructorsList Is Nothing) Then
            constrList = wrapper.cachedConstructorsList
            Return constrList
        Else
            constrList = New Collection
            Dim p As Smethod
            Dim l As Integer
            Dim classHelp As String
            Select Case TypeName(wrapper)

                Case "Sclass", "Sinterface", "Sstructure"
                    Dim containerName As Object
                    containerName = wrapper.fullName
                    Dim sn As Object
                    For Each p In methods
                        If (p.functionKind() = EnvDTE.vsCMFunction.vsCMFunctionConstructor) _
                                                    And (p.parentName = containerName) Then
                            classHelp = p.parentName
                            l = InStrRev(classHelp, ".")
                            classHelp = Mid(classHelp, l + 1)
                            classHelp = classHelp & " Constructor"

                            ' The key equals the label, so it is the same for every constructor of
                            ' one class; a second one makes Add throw to the caller.
                            constrList.Add(New ListItem(p, classHelp), classHelp)
                        End If
                    Next

                    If showInherited Then
                        Dim base As Wrapper
                        base = wrapper.superClassWrapper
                        Dim curBase As Collection
                        Dim curLink As ListItem
                        While Not (base Is Nothing)

                            curBase = ListItem.cloneListItems(getConstructorsList(base))

                            For Each curLink In curBase
                                If Not (curLink.targetWrapper.accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate) Then
                                    ' Inherited constructors are relabelled with this class's
                                    ' name, giving 'Child Constructor' for a constructor declared
                                    ' in Parent, and that label is also their key.
                                    sn = curLink.label
                                    'these constructors have no parameters
                                    sn = wrapper.name & " Constructor"
                                    curLink.label = sn
                                    constrList.Add(curLink, sn)
                                    curLink.comment = "inherited from " & curLink.targetWrapper.parentName
                                End If
                            Next

                            base = base.superClassWrapper

                        End While
                    End If
                    wrapper.cachedConstructorsList = constrList
            End Select
            Return constrList
        End If
    End Function
    ''' <summary>
    ''' Lists every overload of a method or property, the wrapper included, each labelled with its
    ''' one-line declaration and keyed by lowercased name plus parameter list. With showInherited,
    ''' same-named non-private members of the same kind declared in an ancestor of the parent class
    ''' are added as well. A list that would hold only the wrapper itself is emptied, so callers get
    ''' either nothing or at least two entries. The result is cached on the wrapper, and other
    ''' wrapper kinds get an empty cached list.
    ''' </summary>
    Public Function getOverloadedList(ByVal wrapper As Wrapper) As Collection
        Dim overloadList As Collection = Nothing
        Try
            If Not (wrapper.cachedOverloadedList Is Nothing) Then
                Return wrapper.cachedOverloadedList
            End If
            overloadList = New Collection
            Dim target As Wrapper
            Dim parentClass As Wrapper
            Select Case TypeName(wrapper)
                Case "Smethod", "Sproperty"
                    ' parentClass comes from Link.getMemberWithFullName and is used only for the
                    ' ancestor test below.
                    parentClass = Link.getMemberWithFullName(wrapper.parentName)
                Case Else
                    wrapper.cachedOverloadedList = overloadList
                    Return overloadList
            End Select

            Dim l As ListItem
            Dim sn As String
            Dim over As Collection
            ' getOverloaded matches on full name ignoring case and never returns the wrapper
            ' itself.
            over = getOverloaded(wrapper)
            Dim typeNm As String
            For Each target In over
                l = New ListItem(target, target.getOneLineDeclaration)
                sn = target.name.ToLower
                typeNm = TypeName(target)
                If typeNm = "Smethod" Then
                    sn = sn & CType(target, Smethod).getParamList
                ElseIf typeNm = "Sproperty" Then
                    sn = sn & CType(target, Sproperty).getParamList
                End If
                ' The key joins the lowercased name and the parameter list, so two overloads only
                ' collide when their parameter lists are equal too; the resulting Add exception is
                ' caught by the outer Try.
                overloadList.Add(l, sn)
            Next

            Dim list As Collection
            Try
                If showInherited Then

                    typeNm = TypeName(wrapper)
                    If typeNm = "Smethod" Then
                        list = methods
                    ElseIf typeNm = "Sproperty" Then
                        list = properties
                    End If

                    Dim name As Object
                    name = wrapper.name.ToLower

                    Dim member As Wrapper
                    ' A candidate must share the name case-insensitively, must not be private, and
                    ' its declaring type must pass parentClass.isSubclassOf; a candidate whose key
                    ' is already present throws in Add and is skipped by the inner Try.
                    For Each member In list
                        If (member.name.ToLower = name) _
                                                    AndAlso Not (member.accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate) _
                                                    AndAlso parentClass.isSubclassOf(member.parentName) Then
                            Try
                                l = New ListItem(member, member.getOneLineDeclaration)
                                l.comment = "inherited from " & member.parentName

                                sn = member.name.ToLower
                                typeNm = TypeName(member)
                                If typeNm = "Smethod" Then
                                    sn = sn & CType(member, Smethod).getParamList
                                ElseIf typeNm = "Sproperty" Then
                                    sn = sn & CType(member, Sproperty).getParamList
                                End If

                                overloadList.Add(l, sn)

                            Catch ex As Exception
                            End Try
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
            ' The wrapper's own entry is added only when other overloads were found; an entry with
            ' the same key is removed first, so the list holds the wrapper's own ListItem for that
            ' signature.
            If overloadList.Count > 0 Then
                l = New ListItem(wrapper, wrapper.getOneLineDeclaration)
                sn = wrapper.name.ToLower
                typeNm = TypeName(wrapper)
                If typeNm = "Smethod" Then
                    sn = sn & CType(wrapper, Smethod).getParamList
                ElseIf typeNm = "Sproperty" Then
                    sn = sn & CType(wrapper, Sproperty).getParamList
                End If
                Try
                    overloadList.Remove(sn)
                Catch ex As Exception
                End Try
                Try
                    overloadList.Add(l, sn)
                Catch ex As Exception
                End Try
            End If
            'we don't show overloaded list if 
            'there's only one conctructor (this one)
            If (overloadList.Count = 1) Then
                ' Add(Integer) with a second Add(String) gives two entries and is kept; a method
                ' without overloads gives 0 entries, and a list left holding only the wrapper is
                ' emptied here.
                overloadList = New Collection
            End If
            wrapper.cachedOverloadedList = overloadList
        Catch ex As Exception

            'do nothing
        End Try
        Return overloadList
    End Function
    ''' <summary>
    ''' Events of a class, interface or structure, keyed by their exact name rather than a
    ''' lowercased one, with the non-private inherited events added when showInherited is set; the
    ''' result is cached only for those three kinds.
    ''' </summary>
    Public Function getEventsList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim evntList As Collection
        If Not (wrapper.cachedEventsList Is Nothing) Then
            evntList = wrapper.cachedEventsList
            Return evntList
        Else
            evntList = New Collection
            Dim p As Wrapper
            Select Case TypeName(wrapper)
                Case "Sclass", "Sinterface", "Sstructure"
                    Dim containerName As Object
                    containerName = wrapper.fullName
                    For Each p In events
                        If (p.parentName = containerName) Then
                            evntList.Add(New ListItem(p), p.name)
                        End If
                    Next
                    If showInherited Then
                        Dim base As Wrapper
                        base = wrapper.superClassWrapper
                        Dim curBase As Collection
                        Dim curLink As ListItem
                        While Not (base Is Nothing)
                            curBase = ListItem.cloneListItems(getEventsList(base))

                            For Each curLink In curBase
                                If Not (curLink.targetWrapper.accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate) Then
                                    evntList.Add(curLink, curLink.label)
                                    curLink.comment = "inherited from " & curLink.targetWrapper.parentName
                                End If
                            Next

                            base = base.superClassWrapper

                        End While
                    End If
                    wrapper.cachedEventsList = evntList
            End Select
            Return evntList
        End If
    End Function
    ''' <summary>
    ''' Child namespaces of any wrapper, matched by parentName against this wrapper's full name and
    ''' keyed by short name; unlike the other lists no wrapper kind is excluded, and the result is
    ''' always cached.
    ''' </summary>
    Public Function getNamespacesList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim namespaceList As Collection
        If Not (wrapper.cachedNamespacesList Is Nothing) Then
            namespaceList = wrapper.cachedNamespacesList
            Return namespaceList
        Else
            namespaceList = New Collection
            Dim p As Wrapper
            Dim containerName As Object
            containerName = wrapper.fullName
            For Each p In namespaces
                If (p.parentName = containerName) Then
                    namespaceList.Add(New ListItem(p), p.name)
                End If
            Next
            wrapper.cachedNamespacesList = namespaceList
        End If
        Return namespaceList
    End Function
    ''' <summary>
    ''' Classes directly inside a namespace, class, interface, structure or module, modules
    ''' excluded; with showFormsSeparate, forms are excluded too because getFormsList lists them.
    ''' The result is cached for every wrapper kind, as an empty list for the others.
    ''' </summary>
    Public Function getClassesList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim classList As Collection
        If Not (wrapper.cachedClassesList Is Nothing) Then
            classList = wrapper.cachedClassesList
            Return classList
        Else
            classList = New Collection
            Dim p As Wrapper
            Dim containerName As Object
            Select Case TypeName(wrapper)
                Case "Snamespace", "Sclass", "Sinterface", "Sstructure", "Smodule"
                    containerName = wrapper.fullName
                    For Each p In classes
                        If (p.parentName = containerName) Then
                            If showFormsSeparate Then
                                If Not (p.isForm()) And Not (p.kind = EnvDTE.vsCMElement.vsCMElementModule) Then
                                    classList.Add(New ListItem(p), p.name)
                                End If
                            Else
                                If Not (p.kind = EnvDTE.vsCMElement.vsCMElementModule) Then
                                    classList.Add(New ListItem(p), p.name)
                                End If
                            End If
                        End If
                    Next

            End Select
            wrapper.cachedClassesList = classList
        End If
        Return classList
    End Function
    ''' <summary>
    ''' Builds the chain of base classes of a class, root first and the direct base last, each as a
    ''' ListItem whose name and label are the full name. For Child : Middle : Top, where resolving
    ''' Top's base throws, Top gets [System.Object], Middle gets [System.Object, Top] and Child gets
    ''' [System.Object, Top, Middle]. Non-class wrappers get an empty list, and every result is
    ''' cached.
    ''' </summary>
    Public Function getSuperClassesList(ByVal wrapper As Wrapper) As Collection

        Dim superClassesList As Collection
        If Not (wrapper.cachedSuperClassesList Is Nothing) Then
            superClassesList = wrapper.cachedSuperClassesList
        Else

            superClassesList = New Collection
            If wrapper.kind = EnvDTE.vsCMElement.vsCMElementClass Then
                Dim classwrapper As Sclass
                classwrapper = CType(wrapper, Sclass)
                Dim temp As Sclass
                Try
                    temp = classwrapper.findOrCreateSuperClassWrapper
                    ' The recursive call builds and caches the base's own chain first, and this
                    ' wrapper's list starts from ListItem.cloneListItems of it.
                    superClassesList = ListItem.cloneListItems(getSuperClassesList(temp))

                    Dim p As New ListItem

                    p.name = temp.fullName
                    p.label = temp.fullName

                    superClassesList.Add(p, temp.fullName)
                Catch ex As Exception
                    ' When the base cannot be resolved, System.Object becomes the only ancestor,
                    ' except for System.Object itself, which gets an empty list.
                    If wrapper.fullName <> "System.Object" Then
                        Try
                            Dim newLink As New ListItem
                            newLink.name = "System.Object"
                            newLink.label = "System.Object"
                            superClassesList.Add(newLink, "System.Object")
                        Catch ex2 As Exception
                            'this should never happen, too
                        End Try
                    End If
                End Try
            End If
            wrapper.cachedSuperClassesList = superClassesList
        End If
        Return superClassesList
    End Function
    ''' <summary>
    ''' Direct subclasses only: class-kind wrappers in classes whose baseFullName equals this
    ''' class's full name, keyed and labelled by full name, so deeper descendants are not included.
    ''' A non-class wrapper gets an empty list before anything is cached.
    ''' </summary>
    Public Function getSubClassesList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim subClassesList As Collection
        If Not (wrapper.cachedSubClassesList Is Nothing) Then
            subClassesList = wrapper.cachedSubClassesList
        Else

            subClassesList = New Collection
            If wrapper.kind <> EnvDTE.vsCMElement.vsCMElementClass Then
                Return subClassesList
            End If
            Dim containerName As Object
            containerName = wrapper.fullName
            Dim targetSclass As Sclass
            For Each targetSclass In classes
                If (targetSclass.kind = EnvDTE.vsCMElement.vsCMElementClass) Then
                    If (targetSclass.baseFullName = containerName) Then
                        subClassesList.Add(New ListItem(targetSclass, targetSclass.fullName), targetSclass.fullName)
                    End If
                End If
            Next
        End If

        ' This line also runs on a cache hit and stores the same collection again.
        wrapper.cachedSubClassesList = subClassesList
        Return subClassesList
    End Function

    ''' <summary>
    ''' Forms directly inside a container, found by isForm and parentName. When showFormsSeparate is
    ''' off, forms are listed among the classes instead, and this returns an empty list without
    ''' caching it.
    ''' </summary>
    Public Function getFormsList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim FormsList As Collection
        If Not (wrapper.cachedFormsList Is Nothing) Then
            FormsList = wrapper.cachedFormsList
            Return FormsList
        Else
            FormsList = New Collection
            If Not (showFormsSeparate) Then
                Return FormsList
            End If
            Dim p As Wrapper
            Dim containerName As Object
            Select Case TypeName(wrapper)
                Case "Snamespace", "Sclass", "Sinterface", "Sstructure", "Smodule"
                    containerName = wrapper.fullName
                    For Each p In classes
                        If (p.isForm() And p.parentName = containerName) Then
                            FormsList.Add(New ListItem(p), p.name)
                        End If
                    Next

            End Select
            wrapper.cachedFormsList = FormsList
        End If
        Return FormsList
    End Function
    ''' <summary>
    ''' Modules are listed only under namespaces, as entries of classes with module kind whose
    ''' parent is the namespace; other wrapper kinds get an empty cached list.
    ''' </summary>
    Public Function getModulesList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim modulesList As Collection
        If Not (wrapper.cachedModulesList Is Nothing) Then
            modulesList = wrapper.cachedModulesList
            Return modulesList
        Else
            modulesList = New Collection
            Dim p As Wrapper
            Dim containerName As Object
            Select Case TypeName(wrapper)
                'Just namespaces
                Case "Snamespace"
                    containerName = wrapper.fullName
                    For Each p In classes
                        If (p.parentName = containerName) Then
                            If (p.kind = EnvDTE.vsCMElement.vsCMElementModule) Then
                                modulesList.Add(New ListItem(p), p.name)
                            End If
                        End If
                    Next
            End Select
            wrapper.cachedModulesList = modulesList
        End If
        Return modulesList
    End Function
    ''' <summary>
    ''' Interfaces declared directly in a namespace, class, interface, structure or module, matched
    ''' by parentName and keyed by short name, without inheritance; the result is cached for every
    ''' wrapper kind.
    ''' </summary>
    Public Function getInterfacesList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim interList As Collection
        If Not (wrapper.cachedInterfacesList Is Nothing) Then
            interList = wrapper.cachedInterfacesList
            Return interList
        Else
            interList = New Collection
            Dim p As Wrapper
            Dim containerName As Object
            Select Case TypeName(wrapper)
                Case "Snamespace", "Sclass", "Sinterface", "Sstructure", "Smodule"
                    containerName = wrapper.fullName
                    For Each p In interfaces
                        If (p.parentName = containerName) Then
                            interList.Add(New ListItem(p), p.name)
                        End If
                    Next
            End Select
            wrapper.cachedInterfacesList = interList
        End If

        Return interList
    End Function
    ''' <summary>
    ''' Structures declared directly in the container, on the same pattern as getInterfacesList; a
    ''' repeated short name makes Add throw to the caller.
    ''' </summary>
    Public Function getStructuresList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim structList As Collection
        If Not (wrapper.cachedStructuresList Is Nothing) Then
            structList = wrapper.cachedStructuresList
            Return structList
        Else

            structList = New Collection
            Dim p As Wrapper
            Dim containerName As Object
            Select Case TypeName(wrapper)
                Case "Snamespace", "Sclass", "Sinterface", "Sstructure", "Smodule"
                    containerName = wrapper.fullName
                    For Each p In structures
                        If (p.parentName = containerName) Then
                            structList.Add(New ListItem(p), p.name)

                        End If
                    Next
            End Select
            wrapper.cachedStructuresList = structList
        End If

        Return structList
    End Function
    ''' <summary>
    ''' Enumerations declared directly in the container, on the same pattern as getInterfacesList.
    ''' </summary>
    Public Function getEnumsList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim enumList As Collection

        If Not (wrapper.cachedEnumsList Is Nothing) Then
            enumList = wrapper.cachedEnumsList
            Return enumList
        Else

            enumList = New Collection
            Dim p As Wrapper
            Dim containerName As Object
            Select Case TypeName(wrapper)
                Case "Snamespace", "Sclass", "Sinterface", "Sstructure", "Smodule"
                    containerName = wrapper.fullName
                    For Each p In enumerations
                        If (p.parentName = containerName) Then
                            enumList.Add(New ListItem(p), p.name)
                        End If
                    Next
            End Select
            wrapper.cachedEnumsList = enumList
        End If

        Return enumList
    End Function
    ''' <summary>
    ''' Delegates declared directly in the container, on the same pattern as getInterfacesList.
    ''' </summary>
    Public Function getDelegatesList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim deleList As Collection

        If Not (wrapper.cachedDelegatesList Is Nothing) Then
            deleList = wrapper.cachedDelegatesList
            Return deleList
        Else

            deleList = New Collection
            Dim p As Wrapper
            Dim containerName As Object
            Select Case TypeName(wrapper)
                Case "Snamespace", "Sclass", "Sinterface", "Sstructure", "Smodule"
                    containerName = wrapper.fullName
                    For Each p In delegates
                        If (p.parentName = containerName) Then
                            deleList.Add(New ListItem(p), p.name)
                        End If
                    Next
            End Select
            wrapper.cachedDelegatesList = deleList
        End If

        Return deleList
    End Function

    ''' <summary>
    ''' Variables of a container, with the non-private inherited ones added through the
    ''' superClassWrapper chain when showInherited is set. Public fields of classes and structures
    ''' sit in properties rather than variables, so they appear through getPropsList instead. The
    ''' result is cached only for the container kinds listed.
    ''' </summary>
    Public Function getVariablesList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim varList As Collection
        If Not (wrapper.cachedVariablesList Is Nothing) Then
            varList = wrapper.cachedVariablesList
            Return varList
        Else
            varList = New Collection
            Dim p As Wrapper
            Dim containerName As Object
            Select Case TypeName(wrapper)
                Case "Snamespace", "Sclass", "Sinterface", "Sstructure", "Smodule"
                    containerName = wrapper.fullName
                    For Each p In variables
                        If (p.parentName = containerName) Then
                            varList.Add(New ListItem(p), p.name)
                        End If
                    Next

                    ' Inherited variables are gathered by the same rule as in getPropsList:
                    ' private ones are skipped and each entry is keyed by its label.
                    If showInherited Then
                        Dim base As Wrapper
                        base = wrapper.superClassWrapper
                        Dim curBase As Collection
                        Dim curLink As ListItem
                        While Not (base Is Nothing)

                            curBase = ListItem.cloneListItems(getVariablesList(base))

                            For Each curLink In curBase
                                If Not (curLink.targetWrapper.accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate) Then
                                    varList.Add(curLink, curLink.label)
                                    curLink.comment = "inherited from " & curLink.targetWrapper.parentName
                                End If
                            Next

                            base = base.superClassWrapper

                        End While
                    End If
                    wrapper.cachedVariablesList = varList
            End Select
            Return varList
        End If
    End Function
    ''' <summary>
    ''' Constants of a container, enumeration members included, each with constant set from the
    ''' item's name and constantValue read from the Sconstant; inherited constants follow when
    ''' showInherited is set.
    ''' </summary>
    Public Function getConstantsList(ByVal wrapper As Wrapper) As Collection
        On Error GoTo 0
        Dim constantsList As Collection
        If Not (wrapper.cachedConstantsList Is Nothing) Then
            constantsList = wrapper.cachedConstantsList
            Return constantsList
        Else
            constantsList = New Collection
            Dim p As Wrapper
            Select Case TypeName(wrapper)
                ' Senumeration is accepted because enumeration members are Sconstant wrappers
                ' whose parent is the enumeration, the same relation linkifyIndex uses to drop
                ' them from the index.
                Case "Snamespace", "Sclass", "Sinterface", "Sstructure", "Smodule", "Senumeration"
                    Dim containerName As Object
                    containerName = wrapper.fullName
                    Dim l As ListItem
                    For Each p In constants
                        If (p.parentName = containerName) Then
                            l = New ListItem(p)
                            l.constant = l.name
                            ' Every matching entry of constants is cast to Sconstant to read its
                            ' value.
                            l.constantValue = CType(p, Sconstant).constantValue

                            constantsList.Add(l, p.name)
                        End If
                    Next
                    If showInherited Then
                        Dim base As Wrapper
                        base = wrapper.superClassWrapper
                        Dim curBase As Collection
                        Dim curLink As ListItem
                        While Not (base Is Nothing)

                            curBase = ListItem.cloneListItems(getConstantsList(base))

                            For Each curLink In curBase
                                If Not (curLink.targetWrapper.accessibility = EnvDTE.vsCMAccess.vsCMAccessPrivate) Then
                                    constantsList.Add(curLink, curLink.label)
                                    curLink.comment = "inherited from " & curLink.targetWrapper.parentName
                                End If
                            Next

                            base = base.superClassWrapper

                        End While
                    End If
                    wrapper.cachedConstantsList = constantsList
            End Select
            Return constantsList
        End If
    End Function
    ''' <summary>
    ''' Gives each member that has no comment, or whose hadComment is False, the result of
    ''' getInheritedComment. warnDeadLink is off during the loop and set to True after it, whatever
    ''' its earlier value was.
    ''' </summary>
    Private Sub inheritMissingComments()
        warnDeadLink = False
        Dim wr As Wrapper
        For Each wr In Me.all
            ' Or evaluates both sides, so hadComment is read even when comment is Nothing.
            If wr.comment Is Nothing Or Not (wr.hadComment) Then
                wr.comment = wr.getInheritedComment
            End If
        Next
        warnDeadLink = True
    End Sub
    ''' <summary>
    ''' Resolves members whose comment points to another member through a 'same' tag. Flags record
    ''' progress: 0 not visited yet, 1 could not be resolved (missing target or a cycle), 2 resolved
    ''' or not following anyone. members is a link-keyed copy of all that followSame uses to find
    ''' targets.
    ''' </summary>
    Private Sub unSameComments()
        ' check for same attributes and chains comments
        Dim wr As Wrapper
        Dim chain As Collection
        Dim members As Collection = New Collection
        For Each wr In all
            wr.flag = 0
            members.Add(wr, Link.getLinkFromWrapper(wr))
        Next
        ' Each unvisited member starts a walk with a new chain, so cycles are judged within one
        ' walk; members finished by an earlier walk have a nonzero flag and are skipped.
        For Each wr In members
            If (wr.flag = 0) Then
                chain = New Collection
                followSame(wr, members, chain)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Follows one member's 'same' reference to its target, recursively, and copies the final
    ''' target's comment back along the path. With A same B, B same C and C untagged: C gets flag 2,
    ''' B takes C's comment, and A takes B's, which is now C's. With A same B and B same A, the
    ''' second visit to A finds it in chain and flags it 1; then B and A both end with flag 1 and
    ''' keep their own comments.
    ''' </summary>
    Private Sub followSame(ByVal wr As Wrapper, _
                                      ByVal members As Collection, _
                                      ByVal chain As Collection)
        ' see unSameComments()
        If wr.flag Then
            ' this member is already processed
            Exit Sub
        End If
        Dim nextM As Wrapper
        Dim sameLink As String
        Dim id As String = Link.getLinkFromWrapper(wr)
        Dim ct As CommentParser = wr.getCommentParser
        ' An empty string from getSame means no 'same' tag, and the member is marked finished with
        ' flag 2 at the end.
        sameLink = ct.getSame()

        Dim bad As Boolean
        If sameLink <> "" Then
            ' following aplied
            bad = False
            Try
                ' Finding wr in chain means the walk has come back to a member already on the
                ' current path.
                Dim r As Object = chain.Item(Link.getLinkFromWrapper(wr))
            Catch ex As Exception
                bad = True
            End Try
            If Not bad Then
                'member is in recursion chain - dont resolve
                wr.flag = 1
                Exit Sub
            End If
            ' Members on the way are kept, so a reference back to one of them ends the walk.
            chain.Add(wr, id)

            ' The raw reference goes through Link.canonizeLink together with wr before it is
            ' looked up in members by key.
            sameLink = Link.canonizeLink(wr, sameLink)

            ' must not link to this member (this member may be processed many times)
            bad = False
            Try
                ' A target missing from members marks this member 1 and leaves its comment
                ' unchanged.
                nextM = (members.Item(sameLink))
            Catch ex As Exception
                ' can not find destination
                bad = True
            End Try
            If bad Then
                wr.flag = 1
                Exit Sub
            End If
            ' The target is resolved first so that its comment is final before it is copied; a
            ' target that already has a flag returns at once, and that flag decides the outcome
            ' here.
            followSame(nextM, members, chain)
            If nextM.flag = 1 Then
                'misspelled or date or other error
                wr.flag = 1
                Exit Sub
            End If
            ' inherit source comment (not the whole line)
            wr.flag = 2
            ' Only the comment is copied from the target; the rest of the wrapper is left as it
            ' is.
            wr.comment = nextM.comment
            Exit Sub
        End If
        ' no following - normal member
        wr.flag = 2
    End Sub
    ''' <summary>
    ''' Gathers members: every top-level code element of each file's FileCodeModel in comModules is
    ''' passed to addMemberWithSubmembers with itself as parent. A file that gives no code model, or
    ''' an element that throws, is skipped. The namespace of the first top-level element that is not
    ''' a namespace becomes a root Snamespace, which is added to namespaces and all after every file
    ''' has been walked.
    ''' </summary>
    Public Sub getMembers(ByVal VBInstance As EnvDTE.DTE)
        Dim candidate As EnvDTE.CodeElement
        Dim defaultNamespace As EnvDTE.CodeNamespace = Nothing
        ' comModule becomes True when standard modules, classes or forms are to be documented.
        comModule = comStdModule Or comObject Or comForm 'combines the results of the clases

        Dim prjItem As EnvDTE.ProjectItem
        Dim fileCM As EnvDTE.FileCodeModel
        Dim fileWrapper As Wrapper
        Dim defaultWrapper As Snamespace
        For Each prjItem In comModules
            Try
                fileCM = prjItem.FileCodeModel

                For Each candidate In fileCM.CodeElements
                    Try
                        'add member includes the submembers
                        'the candidates are either namespaces,class and interfaces
                        addMemberWithSubmembers(candidate, candidate, Nothing, Nothing)
                        'finds the default namespace for this file
                        If defaultNamespace Is Nothing And Not (candidate.Kind = EnvDTE.vsCMElement.vsCMElementNamespace) Then
                            ' The element is wrapped a second time only to read its namespac; just
                            ' the first such element in the loop sets defaultNamespace.
                            fileWrapper = Wrapper.wrapMember(candidate, candidate)
                            defaultNamespace = fileWrapper.namespac
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        Next
        Try

            If Not defaultNamespace Is Nothing Then

                ' The root namespace wrapper gets an empty comment collection, the none comment
                ' style and isRootNamespace set to True.
                defaultWrapper = New Snamespace

                defaultWrapper.member = defaultNamespace
                defaultWrapper.comment = New Collection
                defaultWrapper.commentType = commentStyle.noneComment
                defaultWrapper.isRootNamespace = True
                ' If a namespace with the same link is already present, Add throws and the Try
                ' leaves the root wrapper out.
                Me.namespaces.Add(defaultWrapper, Link.getLinkFromWrapper(defaultWrapper))
                Me.all.Add(defaultWrapper, Link.getLinkFromWrapper(defaultWrapper))
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Wraps one code element, keeps it if its access level and kind are enabled in the settings
    ''' and its comment is legal, and then recurses into its members. Each kind follows the same
    ''' steps: read the comment with getComment, check hasLegalComment, and add the wrapper under
    ''' its link to its per-kind collection and to all. Children are visited even when the element
    ''' itself is rejected, because the recursion lies outside the Try. startPoint and endPoint are
    ''' used only for properties.
    ''' </summary>
    Private Sub addMemberWithSubmembers(ByVal member As EnvDTE.CodeElement, _
                                      ByVal parent As EnvDTE.CodeElement, _
                                      Optional ByVal startPoint As EnvDTE.EditPoint = Nothing, _
                                      Optional ByVal endPoint As EnvDTE.EditPoint = Nothing _
        )
        Dim id As String
        Try
            Dim wr As Wrapper
            wr = Wrapper.wrapMember(parent, member)
            ' helpID is assigned before the Nothing check, so a Nothing wrapper throws here and is
            ' caught at the end of the Try.
            wr.helpID = nextHelpID
            nextHelpID += 1

            If Not (wr Is Nothing) Then
                ' Only these five access levels can pass, each gated by its own setting; any other
                ' access value rejects the element.
                Select Case wr.accessibility
                    Case EnvDTE.vsCMAccess.vsCMAccessPrivate
                        If comPrivate = False Then Exit Sub
                    Case EnvDTE.vsCMAccess.vsCMAccessPublic
                        If comPublic = False Then Exit Sub
                    Case EnvDTE.vsCMAccess.vsCMAccessProtected
                        If comProtected = False Then Exit Sub
                    Case EnvDTE.vsCMAccess.vsCMAccessProjectOrProtected
                        If comProtectedFriend = False Then Exit Sub
                    Case EnvDTE.vsCMAccess.vsCMAccessProject
                        If comFriend = False Then Exit Sub
                    Case Else
                        Exit Sub
                End Select
                Dim t As String
                t = TypeName(wr)
                ' Modules, forms and other classes all go into classes, each gated by its own
                ' setting: comStdModule, comForm or comObject.
                If t = "Smodule" Then
                    If comStdModule Then
                        wr.comment = wr.getComment()
                        If wr.hasLegalComment Then
                            id = Link.getLinkFromWrapper(wr)
                            classes.Add(wr, id)
                            all.Add(wr, id)
                        End If
                    End If
                ElseIf t = "Sclass" Then
                    If wr.isForm Then
                        If comForm = True Then
                            wr.comment = wr.getComment()
                            If wr.hasLegalComment Then
                                id = Link.getLinkFromWrapper(wr)
                                classes.Add(wr, id)
                                all.Add(wr, id)
                            End If
                        End If
                    Else
                        If comObject Then

                            wr.comment = wr.getComment()
                            If wr.hasLegalComment Then
                                id = Link.getLinkFromWrapper(wr)
                                classes.Add(wr, id)
                                all.Add(wr, id)
                            End If
                        End If
                    End If
                ElseIf t = "Sconstant" Then

                    If comConstant Then

                        wr.comment = wr.getComment()
                        If wr.hasLegalComment Then
                            id = Link.getLinkFromWrapper(wr)
                            constants.Add(wr, id)
                            all.Add(wr, id)
                        End If
                    End If

                ElseIf t = "Sdeclare" Then

                    If comDeclare Then
                        wr.comment = wr.getComment()
                        If wr.hasLegalComment Then
                            id = Link.getLinkFromWrapper(wr)
                            declares.Add(wr, id)
                            all.Add(wr, id)
                        End If
                    End If
                ElseIf t = "Sdelegate" Then
                    If comDelegate Then
                        wr.comment = wr.getComment()
                        If wr.hasLegalComment Then
                            id = Link.getLinkFromWrapper(wr)
                            delegates.Add(wr, id)
                            all.Add(wr, id)
                        End If
                    End If

                ElseIf t = "Senumeration" Then
                    If comEnumeration Then
                        wr.comment = wr.getComment()
                        If wr.hasLegalComment Then
                            id = Link.getLinkFromWrapper(wr)
                            enumerations.Add(wr, id)
                            all.Add(wr, id)
                        End If
                    End If
                ElseIf t = "Sevent" Then
                    If comEvent Then
                        wr.comment = wr.getComment()
                        If wr.hasLegalComment Then
                            id = Link.getLinkFromWrapper(wr)
                            events.Add(wr, id)
                            all.Add(wr, id)
                        End If
                    End If
                ElseIf t = "Sinterface" Then
                    If comInterface Then
                        wr.comment = wr.getComment()
                        If wr.hasLegalComment Then
                            id = Link.getLinkFromWrapper(wr)
                            interfaces.Add(wr, id)
                            all.Add(wr, id)
                        End If
                    End If
                ElseIf t = "Smethod" Then
                    If comMethod Then
                        wr.comment = wr.getComment()
                        If wr.hasLegalComment Then
                            id = Link.getLinkFromWrapper(wr)
                            methods.Add(wr, id)
                            all.Add(wr, id)
                        End If
                    End If
                ElseIf t = "Sproperty" Then
                    If comProperty Then
                        If (Not startPoint Is Nothing) Then
                            ' CreateEditPoint gives the wrapper its own edit points, so later
                            ' moves of the caller's spp and epp do not shift them.
                            wr.startPoint = startPoint.CreateEditPoint
                            wr.startPoint.MoveToAbsoluteOffset(startPoint.AbsoluteCharOffset)
                        End If
                        If (Not endPoint Is Nothing) Then
                            wr.endPoint = endPoint.CreateEditPoint
                            wr.endPoint.MoveToAbsoluteOffset(endPoint.AbsoluteCharOffset)
                        End If

                        wr.comment = wr.getComment()
                        If wr.hasLegalComment Then
                            id = Link.getLinkFromWrapper(wr)
                            properties.Add(wr, id)
                            all.Add(wr, id)
                        End If
                    End If

                ElseIf t = "Sstructure" Then
                    If comStructure Then
                        wr.comment = wr.getComment()
                        If wr.hasLegalComment Then
                            id = Link.getLinkFromWrapper(wr)
                            structures.Add(wr, id)
                            all.Add(wr, id)
                        End If
                    End If
                ElseIf t = "Snamespace" Then
                    ' Namespaces have no setting of their own; any namespace with a legal comment
                    ' is kept.
                    wr.comment = wr.getComment()
                    If wr.hasLegalComment Then
                        id = Link.getLinkFromWrapper(wr)
                        namespaces.Add(wr, id)
                        all.Add(wr, id)
                    End If
                ElseIf t = "Svariable" Then
                    ' public variables of classes and structures are documented as properties
                    If wr.accessibility = EnvDTE.vsCMAccess.vsCMAccessPublic And _
                        (parent.Kind = EnvDTE.vsCMElement.vsCMElementClass Or parent.Kind = EnvDTE.vsCMElement.vsCMElementStruct) Then

                        ' Such fields are gated by comProperty, not comVariable, and go into
                        ' properties; structures count as well as classes because of the Or on
                        ' parent.Kind.
                        If comProperty Then
                            wr.comment = wr.getComment()
                            If wr.hasLegalComment Then
                                id = Link.getLinkFromWrapper(wr)
                                properties.Add(wr, id)
                                all.Add(wr, id)
                            End If
                        End If
                    Else
                        If comVariable Then
                            wr.comment = wr.getComment()
                            If wr.hasLegalComment Then
                                id = Link.getLinkFromWrapper(wr)
                                variables.Add(wr, id)
                                all.Add(wr, id)
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            'this function has to be fault tolerant
        End Try



        'search any other childs of this member
        'rule: 'process only members which can have childs
        If member.IsCodeType Then
            ' The members of a code type are walked: non-property members recurse at once, while
            ' properties are first collected in a Hashtable keyed by their code element.
            Dim container As EnvDTE.CodeType
            container = member
            Dim colProperties As Hashtable
            colProperties = New Hashtable
            Dim doProperties As Boolean = False
            Dim subMember As EnvDTE.CodeElement
            For Each subMember In container.Members

                'stop/cancel button support
                Application.DoEvents()
                If stopped Then
                    cleanTrash()
                    Exit Sub
                End If
                Try
                    If (subMember.Kind <> EnvDTE.vsCMElement.vsCMElementProperty) Then
                        ' if member is not property, recursively calls self and wraps
                        addMemberWithSubmembers(subMember, member, Nothing, Nothing)
                    Else
                        Try
                            colProperties.Add(subMember, subMember)
                        Catch ex1 As Exception
                            ' A property element that is already a key makes Add throw, which
                            ' switches this container to the line-by-line scan below instead of
                            ' the Hashtable pass.
                            doProperties = True
                        End Try
                    End If
                Catch ex2 As Exception
                End Try
            Next
            'problem, if any properties collide, must use old method
            If Not (doProperties) Then
                ' Without a collision each collected property is added once; Hashtable enumeration
                ' order does not follow declaration order.
                Dim p As DictionaryEntry
                For Each p In colProperties
                    subMember = p.Value
                    addMemberWithSubmembers(subMember, member, Nothing, Nothing)
                Next


            Else
                ' if problem
                Dim sp As EnvDTE.EditPoint
                Dim ep As EnvDTE.EditPoint
                Dim spp As EnvDTE.EditPoint
                Dim epp As EnvDTE.EditPoint
                ' The fallback scans the container line by line from its start point to its end
                ' point, asking each position for the property that encloses it.
                sp = container.StartPoint.CreateEditPoint
                ep = container.EndPoint.CreateEditPoint
                While sp.LessThan(ep)
                    'stop/cancel button support
                    Application.DoEvents()
                    If stopped Then
                        cleanTrash()
                        Exit Sub
                    End If
                    Try
                        ' When no property encloses sp, CodeElement throws and the catch moves on
                        ' to the next line.
                        subMember = sp.CodeElement(EnvDTE.vsCMElement.vsCMElementProperty)
                        ' First, we check whether the property is inside its starting line.
                        If ((sp.Line < subMember.StartPoint.CreateEditPoint.Line) Or (sp.Line > subMember.EndPoint.CreateEditPoint.Line)) Then
                            ' When sp's line lies outside the span the returned element reports,
                            ' the span is found in the text instead: backwards for the line that
                            ' starts the Property declaration, and forwards for 'End Property' or,
                            ' inside an interface, for the end of the declaration expression.
                            spp = findStartOfPropertyAt(sp)
                            If (member.Kind = EnvDTE.vsCMElement.vsCMElementInterface) Then
                                epp = findEndOfPropertyAt(sp, True)
                            Else
                                epp = findEndOfPropertyAt(sp, False)
                            End If
                            Try
                                addMemberWithSubmembers(subMember, member, spp, epp)
                            Catch ex As Exception
                            End Try
                        Else
                            ' Otherwise the element's own end point is used only to skip ahead,
                            ' and no explicit span is passed.
                            epp = subMember.EndPoint.CreateEditPoint
                            Try
                                addMemberWithSubmembers(subMember, member, Nothing, Nothing)
                            Catch ex As Exception
                            End Try
                        End If
                        ' sp jumps to the end of the property just handled and LineDown moves past
                        ' it, so one scan does not hand over the same property twice.
                        sp.MoveToAbsoluteOffset(epp.AbsoluteCharOffset)
                    Catch ex As Exception
                    End Try
                    ' LineDown also runs after a failed step, so the loop keeps advancing.
                    sp.LineDown(1)
                End While
            End If
        ElseIf (member.Kind = EnvDTE.vsCMElement.vsCMElementNamespace) Then
            ' Each element of a namespace is passed on with the namespace as its parent.
            Dim namespac As EnvDTE.CodeNamespace
            namespac = member
            Dim sm As EnvDTE.CodeElement
            For Each sm In namespac.Members
                'stop/cancel button support
                Application.DoEvents()
                If (stopped) Then
                    cleanTrash()
                    Exit Sub
                End If
                Try
                    addMemberWithSubmembers(sm, member, Nothing, Nothing)
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Finds the start of the Property declaration around currentEp. It searches backwards from the
    ''' end of currentEp's line for a 'Property' keyword that follows the line start or a colon with
    ''' no double quote in between, using the Visual Studio find syntax where :Wh matches white
    ''' space, and then moves to column 1 of the line given by Wrapper.getFirstLine. If the pattern
    ''' is not found, currentEp's own position is used instead; on an exception the function returns
    ''' Nothing.
    ''' </summary>
    Public Shared Function findStartOfPropertyAt(ByVal currentEp As EnvDTE.EditPoint) As EnvDTE.EditPoint

        Try
            Dim stPoint As EnvDTE.EditPoint
            Dim subep As EnvDTE.EditPoint
            stPoint = currentEp.CreateEditPoint
            subep = currentEp.CreateEditPoint
            ' The search runs on a separate edit point placed at currentEp's offset, so the
            ' caller's point does not move.
            subep.MoveToAbsoluteOffset(currentEp.AbsoluteCharOffset)
            subep.EndOfLine()
            ' subep is now at the end of the current line

            If Not (subep.FindPattern("(^|\:)([^""])*:Wh*Property:Wh+", _
                          EnvDTE.vsFindOptions.vsFindOptionsRegularExpression + _
                          EnvDTE.vsFindOptions.vsFindOptionsBackwards, stPoint)) Then
                ' A failed search may have moved subep, so it is placed at currentEp again.
                subep = currentEp.CreateEditPoint
                subep.MoveToAbsoluteOffset(currentEp.AbsoluteCharOffset)
            End If
            'sets the start of this line to the subep
            subep.MoveToLineAndOffset(Wrapper.getFirstLine(subep, subep.Line), 1)
            findStartOfPropertyAt = subep

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Finds where the property near currentEp ends. For an interface property the end comes from
    ''' Wrapper.getExpressionLastEp; otherwise FindPattern searches forwards for 'End Property' at a
    ''' line start or after a colon and, on success, moves stPoint to the end of that match. If
    ''' nothing is found currentEp's own position is returned, and on an exception the function
    ''' returns Nothing.
    ''' </summary>
    Public Shared Function findEndOfPropertyAt(ByVal currentEp As EnvDTE.EditPoint, Optional ByVal inInterface As Boolean = False) As EnvDTE.EditPoint
        Try
            Dim found As Boolean
            Dim subep As EnvDTE.EditPoint
            Dim stPoint As EnvDTE.EditPoint
            stPoint = currentEp.CreateEditPoint
            subep = currentEp.CreateEditPoint
            subep.MoveToAbsoluteOffset(currentEp.AbsoluteCharOffset)
            ' Interface properties have no body, so no 'End Property' line exists to search for.
            If inInterface = True Then
                'find the last character in the definition in interface property 
                stPoint = Wrapper.getExpressionLastEp(subep)
            Else
                'the 'End Property' keyword is searched from the current position
                found = subep.FindPattern("(^|\:):Wh*End Property", _
                      EnvDTE.vsFindOptions.vsFindOptionsRegularExpression, stPoint)
                If (found = False) Then
                    stPoint = currentEp.CreateEditPoint
                    stPoint.MoveToAbsoluteOffset(currentEp.AbsoluteCharOffset)
                End If
            End If
            findEndOfPropertyAt = stPoint
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Walks the same tree as addMemberWithSubmembers but keeps every wrapped element: no access or
    ''' kind settings, no comment check, no help IDs and no stop checks. It also appends each
    ''' wrapper to the childrenWrappers of its parent, found in all under parent.FullName; when no
    ''' parent is found under that key, that step is skipped.
    ''' </summary>
    Public Sub addMemberWithAllSubmembers(ByVal member As EnvDTE.CodeElement, _
                                    ByVal parent As EnvDTE.CodeElement, _
                                    Optional ByVal startPoint As EnvDTE.EditPoint = Nothing, _
                                    Optional ByVal endPoint As EnvDTE.EditPoint = Nothing _
        )
        Dim id As String
        Try
            Dim wr As Wrapper
            wr = Wrapper.wrapMember(parent, member)

            Try
                ' The parent is looked up before this element is added to all or to any per-kind
                ' collection.
                CType(all.Item(parent.FullName), Wrapper).childrenWrappers.Add(wr)
            Catch ex As Exception

            End Try


            If Not (wr Is Nothing) Then
                Dim t As String
                t = TypeName(wr)

                If t = "Smodule" Then

                    id = Link.getLinkFromWrapper(wr)
                    classes.Add(wr, id)
                    all.Add(wr, id)

                ElseIf t = "Sclass" Then

                    id = Link.getLinkFromWrapper(wr)
                    classes.Add(wr, id)
                    all.Add(wr, id)

                ElseIf t = "Sconstant" Then
                    id = Link.getLinkFromWrapper(wr)
                    constants.Add(wr, id)
                    all.Add(wr, id)
                ElseIf t = "Sdeclare" Then
                    id = Link.getLinkFromWrapper(wr)
                    declares.Add(wr, id)
                    all.Add(wr, id)
                ElseIf t = "Sdelegate" Then
                    id = Link.getLinkFromWrapper(wr)
                    delegates.Add(wr, id)
                    all.Add(wr, id)
                ElseIf t = "Senumeration" Then
                    id = Link.getLinkFromWrapper(wr)
                    enumerations.Add(wr, id)
                    all.Add(wr, id)
                ElseIf t = "Sevent" Then
                    id = Link.getLinkFromWrapper(wr)
                    events.Add(wr, id)
                    all.Add(wr, id)
                ElseIf t = "Sinterface" Then
                    id = Link.getLinkFromWrapper(wr)
                    interfaces.Add(wr, id)
                    all.Add(wr, id)
                ElseIf t = "Smethod" Then
                    id = Link.getLinkFromWrapper(wr)
                    methods.Add(wr, id)
                    all.Add(wr, id)
                ElseIf t = "Sproperty" Then
                    If (Not (startPoint Is Nothing)) Then
                        wr.startPoint = startPoint.CreateEditPoint
                        wr.startPoint.MoveToAbsoluteOffset(startPoint.AbsoluteCharOffset)
                    End If
                    If (Not (endPoint Is Nothing)) Then
                        wr.endPoint = endPoint.CreateEditPoint
                        wr.endPoint.MoveToAbsoluteOffset(endPoint.AbsoluteCharOffset)
                    End If
                    id = Link.getLinkFromWrapper(wr)
                    properties.Add(wr, id)
                    all.Add(wr, id)
                ElseIf t = "Sstructure" Then
                    id = Link.getLinkFromWrapper(wr)
                    structures.Add(wr, id)
                    all.Add(wr, id)
                ElseIf t = "Snamespace" Then
                    id = Link.getLinkFromWrapper(wr)
                    namespaces.Add(wr, id)
                    all.Add(wr, id)
                ElseIf t = "Svariable" Then
                    ' As in addMemberWithSubmembers, public fields of classes and structures go
                    ' into properties.
                    If wr.accessibility = EnvDTE.vsCMAccess.vsCMAccessPublic And _
                        (parent.Kind = EnvDTE.vsCMElement.vsCMElementClass Or parent.Kind = EnvDTE.vsCMElement.vsCMElementStruct) Then
                        id = Link.getLinkFromWrapper(wr)
                        properties.Add(wr, id)
                        all.Add(wr, id)
                    Else
                        id = Link.getLinkFromWrapper(wr)
                        variables.Add(wr, id)
                        all.Add(wr, id)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try



        'search any other childs of this member
        'rule: 'process only members which can have childs
        If member.IsCodeType Then

            Dim container As EnvDTE.CodeType
            container = member

            Dim colProperties As Hashtable
            colProperties = New Hashtable
            Dim doProperties As Boolean = False
            Dim subMember As EnvDTE.CodeElement
            For Each subMember In container.Members
                Try
                    If (subMember.Kind <> EnvDTE.vsCMElement.vsCMElementProperty) Then
                        ' if member is not property, recursively calls self and wraps
                        addMemberWithAllSubmembers(subMember, member, Nothing, Nothing)
                    Else
                        Try
                            colProperties.Add(subMember, subMember)
                        Catch ex1 As Exception
                            ' As in addMemberWithSubmembers, a repeated property key switches this
                            ' container to the line-by-line scan.
                            doProperties = True
                        End Try
                    End If
                Catch ex2 As Exception
                End Try
            Next
            'problem, if any properties collide, must use old method
            If Not (doProperties) Then
                Dim p As DictionaryEntry
                For Each p In colProperties
                    subMember = p.Value
                    addMemberWithAllSubmembers(subMember, member, Nothing, Nothing)
                Next


            Else
                ' if problem
                Dim sp As EnvDTE.EditPoint
                Dim ep As EnvDTE.EditPoint
                Dim spp As EnvDTE.EditPoint
                Dim epp As EnvDTE.EditPoint
                sp = container.StartPoint.CreateEditPoint
                ep = container.EndPoint.CreateEditPoint
                While sp.LessThan(ep)

                    Try
                        subMember = sp.CodeElement(EnvDTE.vsCMElement.vsCMElementProperty)
                        ' First, we check whether the property is inside its starting line.
                        If ((sp.Line < subMember.StartPoint.CreateEditPoint.Line) Or (sp.Line > subMember.EndPoint.CreateEditPoint.Line)) Then
                            spp = findStartOfPropertyAt(sp)
                            If (member.Kind = EnvDTE.vsCMElement.vsCMElementInterface) Then
                                epp = findEndOfPropertyAt(sp, True)
                            Else
                                epp = findEndOfPropertyAt(sp, False)
                            End If
                            Try
                                addMemberWithAllSubmembers(subMember, member, spp, epp)
                            Catch ex As Exception

                            End Try
                        Else
                            epp = subMember.EndPoint.CreateEditPoint
                            Try
                                addMemberWithAllSubmembers(subMember, member, Nothing, Nothing)
                            Catch ex As Exception
                            End Try
                        End If
                        sp.MoveToAbsoluteOffset(epp.AbsoluteCharOffset)
                    Catch ex As Exception
                    End Try
                    sp.LineDown(1)
                End While
            End If
        ElseIf (member.Kind = EnvDTE.vsCMElement.vsCMElementNamespace) Then
            Dim namespac As EnvDTE.CodeNamespace
            namespac = member
            Dim sm As EnvDTE.CodeElement
            For Each sm In namespac.Members
                Try
                    addMemberWithAllSubmembers(sm, member, Nothing, Nothing)
                Catch ex As Exception
                End Try
            Next

        End If
    End Sub


    ''' <summary>
    ''' Collects wrappers for every class and interface in all modules of the active project, nested
    ''' ones included, keyed by link. It uses neither this instance nor the documentation settings;
    ''' a file or element that throws is skipped, and a duplicate link throws in Add and cuts off
    ''' the rest of that top-level element's results.
    ''' </summary>
    Public Shared Function getAllClassesAndInterfaces(ByVal vbinstance As EnvDTE.DTE) As Collection
        Dim allClasses As New Collection
        Dim allModules As Collection
        allModules = Settings.getAllModules(getActiveProject(vbinstance).ProjectItems())

        Dim prjItem As EnvDTE.ProjectItem
        Dim fileCM As EnvDTE.FileCodeModel
        Dim candidate As EnvDTE.CodeElement
        Dim allMembers As Collection
        Dim classWrapper As Wrapper

        For Each prjItem In allModules
            Try
                fileCM = prjItem.FileCodeModel

                For Each candidate In fileCM.CodeElements
                    Try
                        'Candidate is the codeElement, parent is the codeElement
                        'we're trying to explore.
                        allMembers = getClassWithAllNestedClasses(candidate, candidate)
                        For Each classWrapper In allMembers
                            allClasses.Add(classWrapper, Link.getLinkFromWrapper(classWrapper))
                        Next
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        Next
        Return allClasses
    End Function
    'gives collection with member and all nested classes and interfaces

    Private Shared Function getClassWithAllNestedClasses(ByVal member As EnvDTE.CodeElement, _
                                      ByVal parent As EnvDTE.CodeElement) As Collection
        Dim id As String
        Dim classesAndInterfaces As New Collection
        Dim w As Wrapper
        Dim target As Wrapper

        Try
            ' Structures and other code types are not added themselves, but their members are
            ' still searched for nested classes below.
            If (member.Kind = EnvDTE.vsCMElement.vsCMElementClass Or member.Kind = EnvDTE.vsCMElement.vsCMElementInterface) Then
                w = Wrapper.wrapMember(parent, member)
            End If
            'if wrappable is a class, add the class, if not, return nothing.
            If Not (w Is Nothing) Then
                id = Link.getLinkFromWrapper(w)
                classesAndInterfaces.Add(w, id)
            End If
        Catch ex As Exception
        End Try

        If member.IsCodeType Then

            Dim container As EnvDTE.CodeType
            container = member
            Dim subMember As EnvDTE.CodeElement
            For Each subMember In container.Members

                Try
                    ' A result whose key is already present throws in Add, and the Try drops the
                    ' rest of that child's results.
                    For Each target In getClassWithAllNestedClasses(subMember, member)
                        classesAndInterfaces.Add(target, Link.getLinkFromWrapper(target))
                    Next

                Catch ex As Exception
                End Try
            Next

        ElseIf (member.Kind = EnvDTE.vsCMElement.vsCMElementNamespace) Then

            Dim namespac As EnvDTE.CodeNamespace
            namespac = member
            Dim sm As EnvDTE.CodeElement
            For Each sm In namespac.Members
                Try
                    For Each target In getClassWithAllNestedClasses(sm, member)
                        classesAndInterfaces.Add(target, Link.getLinkFromWrapper(target))
                    Next
                Catch ex As Exception
                End Try
            Next
        End If
        Return classesAndInterfaces

    End Function

    ''' <summary>
    ''' True when another wrapper in methods (for an Smethod) or in properties (for an Sproperty)
    ''' has an equal fullName; it compares with = while getOverloaded lowercases both sides, and
    ''' other wrapper kinds give False.
    ''' </summary>
    Public Function isOverloaded(ByVal wrapper As Wrapper) As Boolean
        'This function does nothing more than find out whether a method or property
        'has another member with the same full name.
        Try
            isOverloaded = False ' default
            Select Case (TypeName(wrapper))
                Case "Smethod"
                    Dim obj As Wrapper
                    For Each obj In methods
                        ' And evaluates both sides, and Is compares identity, so the wrapper never
                        ' matches itself.
                        If (obj.fullName = wrapper.fullName) And Not (obj Is wrapper) Then
                            isOverloaded = True
                            Exit For
                        End If
                    Next
                Case "Sproperty"
                    Dim obj As Wrapper
                    For Each obj In properties
                        If (obj.fullName = wrapper.fullName) And Not (obj Is wrapper) Then
                            isOverloaded = True
                            Exit For
                        End If
                    Next
            End Select
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns the other wrappers whose full name matches ignoring case, so for 'App.Order.Add'
    ''' every other 'app.order.add' in methods; the wrapper itself is excluded by identity. Kinds
    ''' other than Smethod and Sproperty get an empty collection, and on an exception the entries
    ''' collected so far are returned.
    ''' </summary>
    Public Function getOverloaded(ByVal wrapper As Wrapper) As Collection
        'This function does nothing more than return a collection of all the overloaded
        'members with the same full name.
        Dim [overloads] As Collection = Nothing
        Try

            [overloads] = New Collection
            Dim fn As Object
            fn = wrapper.fullName.ToLower
            Select Case TypeName(wrapper)
                Case "Smethod"
                    Dim obj As Wrapper
                    For Each obj In methods
                        If ((obj.fullName.ToLower = fn) And Not (obj Is wrapper)) Then
                            [overloads].Add(obj)
                        End If
                    Next
                Case "Sproperty"
                    Dim obj As Wrapper
                    For Each obj In properties
                        If ((obj.fullName.ToLower = fn) And Not (obj Is wrapper)) Then
                            [overloads].Add(obj)
                        End If
                    Next
            End Select
        Catch ex As Exception
        End Try
        Return [overloads]
    End Function

End Class
