' Persists the program's option values, held in the shared Globals module, as named variables of
' an EnvDTE.Globals store. The store is either the active project's or the environment-wide one.
' Settings are layered: setDefaults fills hard-coded values, loadDefaultSettings overlays the
' environment-wide store, and then the project store is overlaid, with each load step replacing
' only the values it can read and convert. setProp and getProp add a fixed prefix to every key.
' The set of modules to document is stored as one "comModules_<item name>" flag per project item.
' Helper functions also locate the help compiler executable, derive a default output folder and
' list the project items that carry code.
Imports Microsoft.Win32

Module Settings
    ''' <summary>
    ''' The key strings used here and in loadSettingsFromGlobals must stay identical, or a saved
    ''' value is never read back.
    ''' </summary>
    Private Sub saveSettingsToGlobals(ByVal g As EnvDTE.Globals)
        ' A failing statement here, such as the template-path lines or reading pi.Name in the
        ' module loop, is skipped and saving continues with the next line; setProp already
        ' swallows its own errors.
        On Error Resume Next
        ' Store all state in globp form
        setProp(g, "addSee", Globals.addSee)
        setProp(g, "addParam", Globals.addParam)
        setProp(g, "addReturn", Globals.addReturn)
        setProp(g, "addDescription", Globals.addDescription)
        setProp(g, "addRem", Globals.addRem)
        setProp(g, "addSame", Globals.addSame)
        setProp(g, "addExample", Globals.addExample)
        setProp(g, "addException", Globals.addException)
        setProp(g, "addAuthor", Globals.addAuthor)
        setProp(g, "addRevision", Globals.addRevision)
        setProp(g, "addVersion", Globals.addVersion)
        setProp(g, "addIncludeSource", Globals.addIncludeSource)
        setProp(g, "addUser1", Globals.addUser1)
        setProp(g, "addUser2", Globals.addUser2)
        setProp(g, "addUser3", Globals.addUser3)
        setProp(g, "addUser4", Globals.addUser4)
        setProp(g, "addUser5", Globals.addUser5)
        setProp(g, "user1Name", Globals.user1Name)
        setProp(g, "user2Name", Globals.user2Name)
        setProp(g, "user3Name", Globals.user3Name)
        setProp(g, "user4Name", Globals.user4Name)
        setProp(g, "user5Name", Globals.user5Name)
        setProp(g, "user1Default", Globals.user1Default)
        setProp(g, "user2Default", Globals.user2Default)
        setProp(g, "user3Default", Globals.user3Default)
        setProp(g, "user4Default", Globals.user4Default)
        setProp(g, "user5Default", Globals.user5Default)
        setProp(g, "user1Label", Globals.user1Label)
        setProp(g, "user2Label", Globals.user2Label)
        setProp(g, "user3Label", Globals.user3Label)
        setProp(g, "user4Label", Globals.user4Label)
        setProp(g, "user5Label", Globals.user5Label)
        setProp(g, "comNonCommented", Globals.comNonCommented)
        setProp(g, "comPublic", Globals.comPublic)
        setProp(g, "comPrivate", Globals.comPrivate)
        setProp(g, "comFriend", Globals.comFriend)
        setProp(g, "comProtected", Globals.comProtected)
        setProp(g, "comProtectedFriend", Globals.comProtectedFriend)
        setProp(g, "comMethod", Globals.comMethod)
        setProp(g, "comStdModule", Globals.comStdModule)
        setProp(g, "comObject", Globals.comObject)
        setProp(g, "comForm", Globals.comForm)
        setProp(g, "comProperty", Globals.comProperty)
        setProp(g, "comEvent", Globals.comEvent)
        setProp(g, "comVariable", Globals.comVariable)
        setProp(g, "comConstant", Globals.comConstant)
        setProp(g, "comEnumeration", Globals.comEnumeration)
        setProp(g, "comStructure", Globals.comStructure)
        setProp(g, "comDelegate", Globals.comDelegate)
        setProp(g, "comInterface", Globals.comInterface)
        setProp(g, "comAttribute", Globals.comAttribute)
        setProp(g, "comEventDecl", Globals.comEventDecl)
        setProp(g, "comDeclare", Globals.comDeclare)
        setProp(g, "comContextID", Globals.comContextID)
        setProp(g, "comWriteDescription", Globals.comWriteDescription)
        setProp(g, "showFormsSeparate", Globals.showFormsSeparate)
        setProp(g, "indentMode", Globals.indentMode)
        setProp(g, "addingMode", Globals.addingMode)
        setProp(g, "insertSourceGlobal", Globals.insertSourceGlobal)
        setProp(g, "unbreakSourceLines", Globals.unbreakSourceLines)
        setProp(g, "commentStyleRecognize", Globals.commentStyleRecognize)
        setProp(g, "commentStyleProduce", Globals.commentStyleProduce)
        setProp(g, "xmlCommentLinePrefix", Globals.xmlCommentLinePrefix)
        setProp(g, "hxcompPath", Globals.hxcompPath)
        setProp(g, "customVar1", Globals.customVar1)
        setProp(g, "customVar2", Globals.customVar2)
        setProp(g, "customVar3", Globals.customVar3)
        setProp(g, "autoUpdateParams", Globals.autoUpdateParams)
        setProp(g, "wordWrapLength", Globals.wordWrapLength)
        setProp(g, "autoInsertEOL", Globals.autoInsertEOL)
        setProp(g, "titlePageText", Globals.titlePageText)
        setProp(g, "pageFooterText", Globals.pageFooterText)
        setProp(g, "outputPath", Globals.outputPath)
        setProp(g, "templateFolder", Globals.templateFolder)
        ' We want to store just template name in VS settings
        Dim i As Integer = InStrRev(Globals.templatePath, "\")
        Dim templateName As String = Mid(Globals.templatePath, i + 1)
        setProp(g, "templatePath", templateName)

        ' Store the comModules
        clearAllModules(g)
        Dim pi As EnvDTE.ProjectItem
        ' Each selected item becomes its own key; for example, an item named "Form1.vb" is stored
        ' as "comModules_Form1.vb" = "On". A Nothing collection saves no flags.
        If Not Globals.comModules Is Nothing Then
            For Each pi In Globals.comModules
                setProp(g, "comModules_" + pi.Name, "On")
            Next
        End If
    End Sub
    ''' <summary>
    ''' Adds the common prefix, writes the value and marks the variable persistent so the store
    ''' keeps it beyond the current session. Any failure is swallowed, leaving that setting unsaved
    ''' without notice.
    ''' </summary>
    Private Sub setProp(ByVal g As EnvDTE.Globals, ByVal name As String, ByVal value As Object)
        Try
            name = "VBdocman_" + name
            g.VariableValue(name) = value
            g.VariablePersists(name) = True
        Catch ex As Exception
            ' Not found
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors setProp's prefixing so callers pass bare names. It has no error handling, so a
    ''' failed lookup raises into the caller, whose On Error Resume Next or Try decides what
    ''' happens.
    ''' </summary>
    Private Function getProp(ByVal g As EnvDTE.Globals, ByVal name As String) As Object
        name = "VBdocman_" + name
        Return g.VariableValue(name)
    End Function
    ''' <summary>
    ''' Matches the module-flag prefix by comparing the leading characters of every variable name in
    ''' the store. Each variable is handled in its own Try, so one failure does not stop the rest.
    ''' </summary>
    Private Sub clearAllModules(ByVal g As EnvDTE.Globals)
        Try
            Dim varname As String
            Dim vars As Array = g.VariableNames
            For Each varname In vars
                If Left(varname, Len("VBdocman_comModules_")) = "VBdocman_comModules_" Then
                    Try
                        g.VariableValue(varname) = "Off"
                        g.VariablePersists(varname) = False
                    Catch ex As Exception
                        'just ignore
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds Globals.comModules from the "On" flags, mapping each stored name back to a live
    ''' ProjectItem found by getAllModules. project defaults to the active project of g's
    ''' environment.
    ''' </summary>
    Private Sub readAllModules(ByVal g As EnvDTE.Globals, Optional ByVal project As EnvDTE.Project = Nothing)
        Try
            If project Is Nothing Then
                project = getActiveProject(g.DTE)
            End If
            ' The current items are listed once up front, so each flag is matched against what the
            ' project holds now rather than at save time.
            Dim allModules As Collection = getAllModules(project.ProjectItems)
            Dim varname As String
            Dim vars As Array = g.VariableNames
            Dim modules As Collection = New Collection

            Dim moduleName As String
            For Each varname In vars
                If Left(varname, Len("VBdocman_comModules_")) = "VBdocman_comModules_" Then
                    Try
                        ' getProp re-adds the common prefix, so only the part after it is passed.
                        ' Comparing the result with "On" picks the flags saveSettingsToGlobals set
                        ' and skips the ones clearAllModules turned "Off".
                        If getProp(g, Mid(varname, Len("VBdocman_") + 1)) = "On" Then
                            moduleName = Mid(varname, Len("VBdocman_comModules_") + 1)
                            Try
                                ' Looking up a Collection key that getAllModules did not produce
                                ' throws, so flags for renamed or removed items are dropped here.
                                modules.Add(allModules(moduleName), moduleName)
                            Catch ex As Exception
                                'Unknown module, skip
                            End Try
                        End If
                    Catch ex As Exception
                        'just forget it
                    End Try
                End If
            Next
            ' If no stored flag matches a current item, comModules is left as it was, which after
            ' setDefaults is the full item list.
            If (modules.Count > 0) Then
                Globals.comModules = modules
            End If
        Catch ex As Exception
            ' Error exit
        End Try
    End Sub
    ''' <summary>
    ''' Overlays values from g onto the shared Globals module; a value that cannot be read or
    ''' converted is skipped by On Error Resume Next. isDef marks the environment-wide store and
    ''' skips outputPath and the module flags. project selects whose items the flags are matched
    ''' against.
    ''' </summary>
    Private Sub loadSettingsFromGlobals(ByVal g As EnvDTE.Globals, Optional ByVal isDef As Boolean = False, Optional ByVal project As EnvDTE.Project = Nothing)
        'Try to read saved settings
        On Error Resume Next
        ' We just leave all settings untouched in Globals when setDefaults 
        ' was not called before loadSettings
        Globals.addSee = CType(getProp(g, "addSee"), Boolean)
        Globals.addParam = CType(getProp(g, "addParam"), Boolean)
        Globals.addReturn = CType(getProp(g, "addReturn"), Boolean)
        Globals.addDescription = CType(getProp(g, "addDescription"), Boolean)
        Globals.addRem = CType(getProp(g, "addRem"), Boolean)
        Globals.addSame = CType(getProp(g, "addSame"), Boolean)
        Globals.addExample = CType(getProp(g, "addExample"), Boolean)
        Globals.addException = CType(getProp(g, "addException"), Boolean)
        Globals.addAuthor = CType(getProp(g, "addAuthor"), Boolean)
        Globals.addRevision = CType(getProp(g, "addRevision"), Boolean)
        Globals.addVersion = CType(getProp(g, "addVersion"), Boolean)
        Globals.addIncludeSource = CType(getProp(g, "addIncludeSource"), Boolean)
        Globals.addUser1 = CType(getProp(g, "addUser1"), Boolean)
        Globals.addUser2 = CType(getProp(g, "addUser2"), Boolean)
        Globals.addUser3 = CType(getProp(g, "addUser3"), Boolean)
        Globals.addUser4 = CType(getProp(g, "addUser4"), Boolean)
        Globals.addUser5 = CType(getProp(g, "addUser5"), Boolean)
        Globals.user1Name = CType(getProp(g, "user1Name"), String)
        Globals.user2Name = CType(getProp(g, "user2Name"), String)
        Globals.user3Name = CType(getProp(g, "user3Name"), String)
        Globals.user4Name = CType(getProp(g, "user4Name"), String)
        Globals.user5Name = CType(getProp(g, "user5Name"), String)
        Globals.user1Default = CType(getProp(g, "user1Default"), String)
        Globals.user2Default = CType(getProp(g, "user2Default"), String)
        Globals.user3Default = CType(getProp(g, "user3Default"), String)
        Globals.user4Default = CType(getProp(g, "user4Default"), String)
        Globals.user5Default = CType(getProp(g, "user5Default"), String)
        Globals.user1Label = CType(getProp(g, "user1Label"), String)
        Globals.user2Label = CType(getProp(g, "user2Label"), String)
        Globals.user3Label = CType(getProp(g, "user3Label"), String)
        Globals.user4Label = CType(getProp(g, "user4Label"), String)
        Globals.user5Label = CType(getProp(g, "user5Label"), String)
        Globals.comNonCommented = CType(getProp(g, "comNonCommented"), Boolean)
        Globals.comPublic = CType(getProp(g, "comPublic"), Boolean)
        Globals.comPrivate = CType(getProp(g, "comPrivate"), Boolean)
        Globals.comFriend = CType(getProp(g, "comFriend"), Boolean)
        Globals.comProtected = CType(getProp(g, "comProtected"), Boolean)
        Globals.comProtectedFriend = CType(getProp(g, "comProtectedFriend"), Boolean)
        Globals.comMethod = CType(getProp(g, "comMethod"), Boolean)
        Globals.comStdModule = CType(getProp(g, "comStdModule"), Boolean)
        Globals.comObject = CType(getProp(g, "comObject"), Boolean)
        Globals.comForm = CType(getProp(g, "comForm"), Boolean)
        Globals.comProperty = CType(getProp(g, "comProperty"), Boolean)
        Globals.comEvent = CType(getProp(g, "comEvent"), Boolean)
        Globals.comVariable = CType(getProp(g, "comVariable"), Boolean)
        Globals.comConstant = CType(getProp(g, "comConstant"), Boolean)
        Globals.comEnumeration = CType(getProp(g, "comEnumeration"), Boolean)
        Globals.comStructure = CType(getProp(g, "comStructure"), Boolean)
        Globals.comDelegate = CType(getProp(g, "comDelegate"), Boolean)
        Globals.comInterface = CType(getProp(g, "comInterface"), Boolean)
        Globals.comAttribute = CType(getProp(g, "comAttribute"), Boolean)
        Globals.comEventDecl = CType(getProp(g, "comEventDecl"), Boolean)
        Globals.comDeclare = CType(getProp(g, "comDeclare"), Boolean)
        Globals.comContextID = CType(getProp(g, "comContextID"), Boolean)
        Globals.comWriteDescription = CType(getProp(g, "comWriteDescription"), Boolean)
        Globals.showFormsSeparate = CType(getProp(g, "showFormsSeparate"), Boolean)
        Globals.indentMode = CType(getProp(g, "indentMode"), Integer)
        Globals.addingMode = CType(getProp(g, "addingMode"), Integer)
        Globals.insertSourceGlobal = CType(getProp(g, "insertSourceGlobal"), Integer)
        Globals.unbreakSourceLines = CType(getProp(g, "unbreakSourceLines"), Boolean)
        Globals.commentStyleRecognize = CType(getProp(g, "commentStyleRecognize"), Integer)
        Globals.commentStyleProduce = CType(getProp(g, "commentStyleProduce"), Integer)
        Globals.xmlCommentLinePrefix = CType(getProp(g, "xmlCommentLinePrefix"), String)
        Globals.hxcompPath = CType(getProp(g, "hxcompPath"), String)
        Globals.customVar1 = CType(getProp(g, "customVar1"), String)
        Globals.customVar2 = CType(getProp(g, "customVar2"), String)
        Globals.customVar3 = CType(getProp(g, "customVar3"), String)
        Globals.autoUpdateParams = CType(getProp(g, "autoUpdateParams"), Integer)
        Globals.wordWrapLength = CType(getProp(g, "wordWrapLength"), Integer)
        Globals.autoInsertEOL = CType(getProp(g, "autoInsertEOL"), Integer)
        Globals.titlePageText = CType(getProp(g, "titlePageText"), String)
        Globals.pageFooterText = CType(getProp(g, "pageFooterText"), String)
        ' outputPath is taken only from a project store, so the path setDefaults computed for the
        ' active project stays in place when only defaults are loaded.
        If Not isDef Then
            Globals.outputPath = CType(getProp(g, "outputPath"), String)
        End If
        Globals.templateFolder = CType(getProp(g, "templateFolder"), String)
        ' The stored name is rejoined with the folder loaded just above. If templateFolder failed
        ' to load, the folder from setDefaults or an earlier load is used instead.
        Dim templateName As String = CType(getProp(g, "templatePath"), String)
        Globals.templatePath = Globals.templateFolder + "\" + templateName

        ' Error handling is reset here, so from this point an exception propagates to the caller
        ' instead of being skipped.
        On Error GoTo 0
        ' A template file that no longer exists falls back to chm.vbdt in the Templates folder
        ' under appPath. Path and folder are reset together so they stay consistent.
        If Not System.IO.File.Exists(Globals.templatePath) Then
            Globals.templatePath = Globals.appPath + "\Templates\chm.vbdt"
            Globals.templateFolder = Globals.appPath + "\Templates"
        End If
        If Not isDef Then
            readAllModules(g, project)
        End If
    End Sub
    ''' <summary>
    ''' Saves to the active project's store, so the settings stay with that project.
    ''' </summary>
    Public Sub saveSettings(ByVal VBInstance As EnvDTE.DTE)
        saveSettingsToGlobals(getActiveProject(VBInstance).Globals)
    End Sub

    ''' <summary>
    ''' Saves to the environment-wide store, which loadDefaultSettings reads for every project.
    ''' </summary>
    Public Sub saveSettingsAsDefault(ByVal VBInstance As EnvDTE.DTE)
        saveSettingsToGlobals(VBInstance.Globals)
    End Sub

    ''' <summary>
    ''' Reads the active project's store, with module flags and outputPath included.
    ''' </summary>
    Public Function loadSettings(ByVal VBInstance As EnvDTE.DTE) As Integer
        loadSettingsFromGlobals(getActiveProject(VBInstance).Globals)
    End Function

    ''' <summary>
    ''' Reads only the environment-wide store, passing isDef = True so per-project values are not
    ''' touched.
    ''' </summary>
    Public Function loadDefaultSettings(ByVal VBInstance As EnvDTE.DTE) As Integer
        loadSettingsFromGlobals(VBInstance.Globals, True)
    End Function

    ''' <summary>
    ''' Builds the effective settings in three layers: hard-coded defaults, then environment-wide
    ''' defaults, then the active project's own values. Each later layer overrides only what it can
    ''' read. On Error Resume Next lets a failure in one layer, such as having no active project,
    ''' leave the earlier layers in place.
    ''' </summary>
    Public Sub getSettings(ByVal VBInstance As EnvDTE.DTE)
        On Error Resume Next
        setDefaults(VBInstance)
        loadDefaultSettings(VBInstance)
        If loadSettings(VBInstance) Then
            setDefaults(VBInstance)
        End If
    End Sub

    ''' <summary>
    ''' Applies the same layering for a given project rather than the active one. proj is passed on
    ''' so its module flags are matched against its own items.
    ''' </summary>
    Public Sub getSettings(ByVal VBInstance As EnvDTE.DTE, ByVal proj As EnvDTE.Project)
        On Error Resume Next
        setDefaults(VBInstance, proj)
        loadDefaultSettings(VBInstance)
        loadSettingsFromGlobals(proj.Globals, , proj)
    End Sub
    ''' <summary>
    ''' Resets every option to a fixed value. comModules is first set to an empty collection and
    ''' then replaced by all code items of project, which defaults to the active project. Any
    ''' exception ends the method, leaving the remaining options unchanged.
    ''' </summary>
    Public Sub setDefaults(ByVal VBInstance As EnvDTE.DTE, Optional ByVal project As EnvDTE.Project = Nothing)
        Try

            Globals.addSee = False
            Globals.addParam = True
            Globals.addReturn = True
            Globals.addDescription = True
            Globals.addRem = True
            Globals.addSame = False
            Globals.addExample = False
            Globals.addException = False
            Globals.addAuthor = False
            Globals.addRevision = False
            Globals.addVersion = False
            Globals.addIncludeSource = False
            Globals.addUser1 = False
            Globals.addUser2 = False
            Globals.addUser3 = False
            Globals.addUser4 = False
            Globals.addUser5 = False
            Globals.user1Name = "user1"
            Globals.user2Name = "user2"
            Globals.user3Name = "user3"
            Globals.user4Name = "user4"
            Globals.user5Name = "user5"
            Globals.user1Default = ""
            Globals.user2Default = ""
            Globals.user3Default = ""
            Globals.user4Default = ""
            Globals.user5Default = ""
            Globals.user1Label = "User Field 1"
            Globals.user2Label = "User Field 2"
            Globals.user3Label = "User Field 3"
            Globals.user4Label = "User Field 4"
            Globals.user5Label = "User Field 5"
            Globals.comNonCommented = True
            Globals.comPublic = True
            Globals.comPrivate = False
            Globals.comFriend = False
            Globals.comConstant = False
            Globals.comEvent = True
            Globals.comMethod = True
            Globals.comStdModule = False
            Globals.comObject = True
            Globals.comForm = True
            Globals.comProperty = True
            Globals.comVariable = False
            Globals.comEnumeration = False
            Globals.comStructure = False
            Globals.comDelegate = False
            Globals.comInterface = False
            Globals.comAttribute = False
            Globals.comEventDecl = False
            Globals.comDeclare = False
            Globals.comContextID = False
            Globals.comWriteDescription = True
            Globals.showFormsSeparate = False
            Globals.indentMode = 0
            Globals.addingMode = 0
            Globals.insertSourceGlobal = 0
            Globals.unbreakSourceLines = False
            Globals.autoUpdateParams = 0
            Globals.wordWrapLength = 80
            Globals.autoInsertEOL = 0
            Globals.titlePageText = ""
            Globals.pageFooterText = "Generated by VBdocman .NET"
            Globals.commentStyleRecognize = Globals.commentStyle.bothComments
            Globals.commentStyleProduce = Globals.commentStyle.vbdocmanComment
            Globals.xmlCommentLinePrefix = "'''"
            ' The compiler path is searched for on disk each time defaults are set, and it is an
            ' empty string when none is found.
            Globals.hxcompPath = getHxcompPath()
            Globals.customVar1 = ""
            Globals.customVar2 = ""
            Globals.customVar3 = ""

            ' The default output folder is derived from where the active project file lives.
            Globals.outputPath = getDefOutputDir(VBInstance)
            Globals.templatePath = Globals.appPath + "\Templates\chm.vbdt"
            Globals.templateFolder = Globals.appPath + "\Templates"
            Globals.comModules = New Collection
            If project Is Nothing Then
                project = getActiveProject(VBInstance)
            End If
            Globals.comModules = getAllModules(project.ProjectItems)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Tries three locations in order and returns the first existing HxComp.exe. Each probe has its
    ''' own Try, so a missing folder or registry key raising in one step just moves the search to
    ''' the next. With no match the result stays "".
    ''' </summary>
    Public Function getHxcompPath() As String
        Try
            getHxcompPath = ""
            Dim hxcompPath As String
            Try
                ' getSDK2inProgramFilesFolder returns Nothing when its folder is absent, and
                ' Path.Combine then throws; the surrounding Catch treats that as not found.
                hxcompPath = getSDK2inProgramFilesFolder()
                hxcompPath = System.IO.Path.Combine(hxcompPath, "HxComp.exe")
                If System.IO.File.Exists(hxcompPath) Then
                    getHxcompPath = hxcompPath
                    Exit Function
                End If
            Catch ex As Exception
            End Try
            Try
                hxcompPath = getVS7path()
                ' The install directory read from the registry is joined with a relative path to
                ' the IDE folder.
                hxcompPath = System.IO.Path.Combine(hxcompPath, "Common7\IDE\HxComp.exe")
                If System.IO.File.Exists(hxcompPath) Then
                    getHxcompPath = hxcompPath
                    Exit Function
                End If
            Catch ex As Exception
            End Try
            Try
                hxcompPath = getVS71path()
                hxcompPath = System.IO.Path.Combine(hxcompPath, "Common7\IDE\HxComp.exe")
                If System.IO.File.Exists(hxcompPath) Then
                    getHxcompPath = hxcompPath
                    Exit Function
                End If
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the SDK folder under Program Files only if it exists; otherwise the function result
    ''' is left as Nothing.
    ''' </summary>
    Public Function getSDK2inProgramFilesFolder() As String
        Try
            Dim sdkFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
            sdkFolder = System.IO.Path.Combine(sdkFolder, "Microsoft Help 2.0 SDK")
            If System.IO.Directory.Exists(sdkFolder) Then
                getSDK2inProgramFilesFolder = sdkFolder
            End If

        Catch
        End Try
    End Function
    ''' <summary>
    ''' Reads the InstallDir value of a key under HKEY_LOCAL_MACHINE. When the key is missing,
    ''' OpenSubKey returns Nothing, the call on it throws, and the result stays Nothing.
    ''' </summary>
    Public Function getVS7path() As String
        'Gets root for VS.Net
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.0")
            getVS7path = CStr(regKey.GetValue("InstallDir", vbNullString))
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Performs the same lookup under a different registry key and serves as the third probe in
    ''' getHxcompPath.
    ''' </summary>
    Public Function getVS71path() As String
        'Gets root for VS.Net
        Try
            Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.1")
            getVS71path = CStr(regKey.GetValue("InstallDir", vbNullString))
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Collects, keyed by item name, every project item that has a FileCodeModel. It recurses into
    ''' items without one that have children, such as folders, so nested files are flattened into
    ''' one collection. A name already present makes Add throw; the per-entry Catch then skips that
    ''' entry and, for a subfolder, the rest of that subfolder's items.
    ''' </summary>
    Public Function getAllModules(ByVal projectItems As EnvDTE.ProjectItems) As Collection
        Try
            Dim result As New Collection
            Dim entry As EnvDTE.ProjectItem
            For Each entry In projectItems
                Try
                    Dim cm As EnvDTE.FileCodeModel = entry.FileCodeModel
                    If Not cm Is Nothing Then
                        result.Add(entry, entry.Name)
                    Else
                        If entry.ProjectItems.Count > 0 Then
                            Dim subResult As Collection
                            subResult = getAllModules(entry.ProjectItems)
                            Dim item As EnvDTE.ProjectItem
                            For Each item In subResult
                                result.Add(item, item.Name)
                            Next
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
            ' If the enumeration itself fails, the outer Catch returns Nothing instead of a
            ' partial collection.
            getAllModules = result
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Derives &lt;project folder&gt;\VBdoc from the project file path; for example,
    ''' "C:\proj\App.vbproj" gives i = 8 and "C:\proj\VBdoc". With no backslash the full name is
    ''' returned unchanged. Any failure, such as having no active project, yields appPath.
    ''' </summary>
    Public Function getDefOutputDir(ByVal VBInstance As EnvDTE.DTE)
        Try
            Dim fullname As String = getActiveProject(VBInstance).FullName()
            Dim i As Integer = InStrRev(fullname, "\")
            If i = 0 Then
                getDefOutputDir = fullname
            Else
                getDefOutputDir = Left(fullname, i) + "VBdoc"
            End If
        Catch ex As Exception
            getDefOutputDir = appPath
        End Try
    End Function
    ''' <summary>
    ''' Replaces each CRLF with a fixed marker so that multi-line text fits a single-line value.
    ''' </summary>
    Private Function textToLine(ByVal text As String) As String
        On Error Resume Next
        textToLine = Replace(text, vbCrLf, "^vbdmEOL^")
    End Function

    ''' <summary>
    ''' Maps True to 1 and False to 0.
    ''' </summary>
    Function b2i(ByVal b As Boolean) As Integer
        If b Then b2i = 1 Else b2i = 0
    End Function

    ''' <summary>
    ''' Any nonzero integer gives True; only 0 gives False.
    ''' </summary>
    Function i2b(ByVal i As Integer) As Boolean
        If i Then i2b = True Else i2b = False
    End Function

    ''' <summary>
    ''' Only the exact string "0" maps to False; "", "False" or any other text maps to True. It
    ''' round-trips with b2s but not with arbitrary text.
    ''' </summary>
    Function s2b(ByVal s As String) As Boolean
        If s = "0" Then
            s2b = False
        Else
            s2b = True
        End If

    End Function

    ''' <summary>
    ''' Produces "1" or "0", the form that s2b reads back.
    ''' </summary>
    Function b2s(ByVal b As Boolean) As String
        If b Then b2s = "1" Else b2s = "0"
    End Function

End Module
