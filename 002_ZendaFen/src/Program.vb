' Command-line tool that registers or unregisters a Help 2 namespace, an HTML Help 1.x CHM file,
' and a Visual Studio dynamic help XML file; the namespace comes with titles, filters and plugins
' read from an XML config file. Main first looks up the help system and Visual Studio folders. It
' then lets parseCmdLine fill the module-level globals from the arguments and the config file, and
' runs one primary command followed by at most one dynamic help command. The worker functions
' share the globals quiet and log for messages and report an integer code: 0 for success, or a
' negative value naming the failed stage. Main returns that code as the process exit code, and a
' negative primary result skips the dynamic help step.
Option Strict On
Imports System.IO
Imports Microsoft.Win32

Module Program

    'Globals
    Friend exeFolder As String
    Friend exeName As String
    ''' <summary>
    ''' Nothing when the help folder is absent; register then fails with -1 because Path.Combine
    ''' throws on it.
    ''' </summary>
    Friend helpSystemFolder As String = Nothing
    Friend XMLLinksFolder7 As String = Nothing
    Friend XMLLinksFolder71 As String = Nothing
    Friend LCID7 As String = "1033"
    Friend LCID71 As String = "1033"
    ''' <summary>
    ''' Suppresses the banner and result messages, but not the rename error or the usage text
    ''' itself.
    ''' </summary>
    Friend quiet As Boolean = False
    ''' <summary>
    ''' Without -r, -u, -c or -x the command stays "help", so a run with no arguments prints the
    ''' usage.
    ''' </summary>
    Friend command As String = "help"
    ''' <summary>
    ''' Set by -d or -e; this second command runs after the primary one.
    ''' </summary>
    Friend command2 As String = Nothing
    Friend help As Boolean = False
    ''' <summary>
    ''' Empty until -f. parseCmdLine sets it to Nothing when the given file is missing, and because
    ''' VB treats Nothing as equal to "", the default HelpRegCfg.xml is then used.
    ''' </summary>
    Friend configFile As String = ""
    Friend logFile As String = ""
    ''' <summary>
    ''' Replaced by the config file's namespace when that file is found.
    ''' </summary>
    Friend configNamespace As New HelpNamespace
    Friend titles As New Collection
    Friend filters As New Collection
    Friend plugins As New Collection
    Friend dynHelpFile As String = Nothing
    Friend chmFile As String = Nothing
    ''' <summary>
    ''' Replaced in Main after parsing, so that the -l path takes effect.
    ''' </summary>
    Friend log As New Logger("")

    Public Function Main(ByVal CmdArgs() As String) As Integer

        ' Starts at 0, so a run that never assigns it (help together with -d or -e) still reaches
        ' the dynamic help step.
        Dim retCode As Integer
        Dim retMessage As String = ""

        helpSystemFolder = getHelpSystemFolder()
        ' A missing Visual Studio install makes the lookup return Nothing, and the dynamic help
        ' steps skip any folder that is Nothing.
        Try
            ' The Visual Studio 7.0 and 7.1 install folders; a lookup that finds nothing leaves
            ' its folder Nothing.
            XMLLinksFolder7 = getVS7path()
            XMLLinksFolder71 = getVS71path()
            ' The dynamic help XML goes into the 1033 XMLLinks subfolder of each install, e.g.
            ' InstallDir + HTML\XMLLinks\1033.
            If XMLLinksFolder7 IsNot Nothing Then XMLLinksFolder7 = Path.Combine(XMLLinksFolder7, "HTML\XMLLinks\1033")
            If XMLLinksFolder71 IsNot Nothing Then XMLLinksFolder71 = Path.Combine(XMLLinksFolder71, "HTML\XMLLinks\1033")
        Catch ex As Exception
        End Try
        ' Parsing must come before the logger is created, since -l sets logFile.
        parseCmdLine(CmdArgs)

        log = New Logger(logFile)
        If quiet = False Then
            log.WriteLine("ZendaFen - help registration utility.")
            log.WriteLine("Copyright (c) 2003 Zalnolor. All rights reserved. http://www.zalnolor.example")
        End If

        ' The executing assembly's file name is compared with binary string comparison, so any
        ' rename, even a change of case, exits with -10.
        If exeName <> "ZendaFen.exe" Then
            If quiet = False Then log.WriteLine()
            log.WriteLine("ERROR!!!")
            log.WriteLine("This program was renamed and cannot be executed. This is ZendaFen.exe program from Zalnolor.")
            log.close()
            Return -10
        End If

        ' -? takes precedence over every command, including -d and -e.
        If help = True Then
            showHelp()
            log.close()
            Return 0
        End If

        If command IsNot Nothing Then
            Select Case command
                Case "help"
                    ' With only -d or -e there is no usage to show; the dynamic help step runs.
                    If command2 IsNot Nothing Then Exit Select
                    showHelp()
                    log.close()
                    Return 0
                Case "register"
                    Try
                        ' retCode is preset before each check so that Exit Select leaves the
                        ' matching code: -4 for a missing config file, -5 for a missing namespace.
                        ' An exception during the checks also keeps that code and skips
                        ' registration.
                        retCode = -4
                        If File.Exists(configFile) = False Then
                            retMessage = "Cannot open config file " + configFile
                            Exit Select
                        End If
                        retCode = -5
                        If configNamespace Is Nothing Then
                            retMessage = "Namespace not specified"
                            Exit Select
                        End If
                        ' Both -r and -u need a namespace name taken from the config file.
                        If configNamespace.namespaceName = "" Then
                            retMessage = "Namespace not specified"
                            Exit Select
                        End If
                    Catch ex As Exception
                        Exit Select
                    End Try
                    ' register returns 0, or the code of the stage that failed: -1 for the
                    ' namespace list, -2 for titles and filters, -3 for plugins.
                    retCode = register(configNamespace, titles, filters, plugins, helpSystemFolder)
                    If retCode = 0 Then
                        retMessage = "Namespace " + configNamespace.namespaceName + " was successfuly registered."
                    Else
                        retMessage = "Error! Namespace " + configNamespace.namespaceName + " was not registered."
                    End If
                Case "unregister"
                    Try
                        retCode = -4
                        If File.Exists(configFile) = False Then
                            retMessage = "Cannot open config file " + configFile
                            Exit Select
                        End If
                        retCode = -5
                        If configNamespace Is Nothing Then
                            retMessage = "Namespace not specified"
                            Exit Select
                        End If
                        If configNamespace.namespaceName = "" Then
                            retMessage = "Namespace not specified"
                            Exit Select
                        End If

                    Catch ex As Exception
                        Exit Select
                    End Try
                    ' unregister uses the same codes, but runs its stages in reverse order.
                    retCode = unregister(configNamespace, titles, filters, plugins, helpSystemFolder)
                    If retCode = 0 Then
                        retMessage = "Namespace " + configNamespace.namespaceName + " was successfuly unregistered."
                    Else
                        retMessage = "Error! Namespace " + configNamespace.namespaceName + " was not unregistered."
                    End If
                Case "registerCHM"
                    ' -c and -x ignore the config file; chmFile has already been resolved against
                    ' the executable's folder.
                    retCode = registerChm(chmFile)
                    If retCode = 0 Then
                        retMessage = chmFile + " was successfuly registered."
                    Else
                        retMessage = "Error! " + chmFile + " was not registered."
                    End If
                Case "unregisterCHM"
                    retCode = unregisterChm(chmFile)
                    If retCode = 0 Then
                        retMessage = chmFile + " was successfuly unregistered."
                    Else
                        retMessage = "Error! " + chmFile + " was not unregistered."
                    End If
            End Select

            If quiet = False Then
                log.WriteLine(retMessage)
                ' Usage follows only the -4 and -5 argument errors, not failures inside
                ' registration.
                If retCode = -4 Or retCode = -5 Then
                    showHelp()
                End If
            End If
        End If

        ' A failed primary command ends the run before the dynamic help step, and its code becomes
        ' the exit code.
        If retCode < 0 Then
            log.close()
            Return retCode
        End If

        If command2 IsNot Nothing Then
            Select Case command2
                Case "registerDynHelp"
                    ' For -r or -u, chmFile stays Nothing unless -c or -x also appeared;
                    ' registerDynHelp then copies the XML unchanged.
                    retCode = registerDynHelp(dynHelpFile, chmFile)
                    If retCode = 0 Then
                        retMessage = dynHelpFile + " was successfuly registered."
                    Else
                        retMessage = "Error! " + dynHelpFile + " was not registered."
                    End If
                Case "unregisterDynHelp"
                    retCode = unregisterDynHelp(dynHelpFile)
                    If retCode = 0 Then
                        retMessage = dynHelpFile + " was successfuly unregistered."
                    Else
                        retMessage = "Error! " + dynHelpFile + " was not unregistered."
                    End If
            End Select
            If quiet = False Then
                log.WriteLine(retMessage)
            End If
        End If

        log.close()

        ' The exit code is the result of the last step run: the dynamic help code when -d or -e
        ' was given, otherwise the primary code.
        Return retCode

   End Function

    ''' <summary>
    ''' Writes the usage through the logger; with -q only the leading blank line is dropped, so the
    ''' usage itself still appears.
    ''' </summary>
    Private Sub showHelp()
        If quiet = False Then
            log.WriteLine()
        End If
        log.WriteLine("Usage:")
        log.WriteLine("  ZendaFen.exe -r|-u|-cCHM_FILE|-xCHM_FILE [-q] [-fCONFIG_FILE] [-?] [-dDYNAMIC_HELP_FILE] [-lLOG_FILE]")
        log.WriteLine()
        log.WriteLine("  Options:")
        log.WriteLine("   -r Register namespace and its filters, titles and plugins")
        log.WriteLine("      defined in config file")
        log.WriteLine("   -u Unregister namespace and its filters, titles and plugins")
        log.WriteLine("      defined in config file")
        log.WriteLine("   -c Register HTML Help 1.x (.CHM) file.")
        log.WriteLine("      Config file is ignored")
        log.WriteLine("   -x Unregister HTML Help 1.x (.CHM) file.")
        log.WriteLine("      Config file is ignored")
        log.WriteLine("   -d Register VS dynamic help XML file.")
        log.WriteLine("      Not needed with Help 2, only with HTML Help 1.x or HTML.")
        log.WriteLine("   -e Unregister VS dynamic help XML file.")
        log.WriteLine("      Not needed with Help 2, only with HTML Help 1.x or HTML.")
        log.WriteLine("   -q Quiet mode. No messages will be written")
        log.WriteLine("      to the standard output or log.")
        log.WriteLine("   -f Path to the config file. If ommited,")
        log.WriteLine("      default HelpRegCfg.xml will be used.")
        log.WriteLine("   -l Path to the log file. If ommited,")
        log.WriteLine("      no logging will be performed.")
        log.WriteLine("   -? Show this help screen.")
    End Sub

    ''' <summary>
    ''' Fills the globals from the arguments, then from the config file. Each option is recognized
    ''' by its first two characters, and its value follows with no space, e.g. -f"My Cfg.xml" yields
    ''' My Cfg.xml. Relative paths are resolved against the executable's folder, and Path.Combine
    ''' keeps an absolute one unchanged. A later option overrides an earlier one of the same kind.
    ''' </summary>
    Public Sub parseCmdLine(ByVal CmdArgs() As String)
        Dim arg As String
        Dim c As String
        Dim cfg As ConfigFileReader
        Dim plugin As HelpPlugin
        Try
            ' Location holds the full assembly path. It is split into the file name, used by
            ' Main's rename check, and the folder used to resolve every relative path.
            exeFolder = System.Reflection.Assembly.GetExecutingAssembly.Location()
            exeName = Path.GetFileName(exeFolder)
            exeFolder = New FileInfo(exeFolder).Directory.FullName

            For Each arg In CmdArgs
                ' Matching is case-sensitive: only the help switch also accepts the upper-case
                ' forms -H and /H, and other options must be lower case.
                c = Left(arg, 2)
                If c = "-r" Then
                    command = "register"
                ElseIf c = "-u" Then
                    command = "unregister"
                ElseIf c = "-q" Then
                    quiet = True
                ElseIf c = "-?" Or c = "/?" Or c = "\?" Or c = "-h" Or c = "/h" Or c = "-H" Or c = "/H" Then
                    help = True
                ElseIf c = "-f" Then
                    configFile = Mid(arg, 3)
                    ' Surrounding quotes are stripped; Mid with start 2 and length Len - 2 drops
                    ' the first and last character.
                    If Left(configFile, 1) = """" And Right(configFile, 1) = """" Then
                        configFile = Mid(configFile, 2, Len(configFile) - 2)
                    End If
                    configFile = Path.Combine(exeFolder, configFile)
                    ' A missing file becomes Nothing, which the default check below treats as
                    ' empty.
                    If File.Exists(configFile) = False Then
                        configFile = Nothing
                    End If
                ElseIf c = "-l" Then
                    logFile = Mid(arg, 3)
                    If Left(logFile, 1) = """" And Right(logFile, 1) = """" Then
                        logFile = Mid(logFile, 2, Len(logFile) - 2)
                    End If
                    ' The log file need not exist yet; the Logger creates it.
                    logFile = Path.Combine(exeFolder, logFile)
                ElseIf c = "-d" Then
                    dynHelpFile = Mid(arg, 3)
                    If Left(dynHelpFile, 1) = """" And Right(dynHelpFile, 1) = """" Then
                        dynHelpFile = Mid(dynHelpFile, 2, Len(dynHelpFile) - 2)
                    End If
                    dynHelpFile = Path.Combine(exeFolder, dynHelpFile)
                    ' -d and -e both fill dynHelpFile; whichever comes last decides between
                    ' registering and unregistering.
                    command2 = "registerDynHelp"
                ElseIf c = "-e" Then
                    dynHelpFile = Mid(arg, 3)
                    If Left(dynHelpFile, 1) = """" And Right(dynHelpFile, 1) = """" Then
                        dynHelpFile = Mid(dynHelpFile, 2, Len(dynHelpFile) - 2)
                    End If
                    dynHelpFile = Path.Combine(exeFolder, dynHelpFile)
                    command2 = "unregisterDynHelp"
                ElseIf c = "-c" Then
                    chmFile = Mid(arg, 3)
                    If Left(chmFile, 1) = """" And Right(chmFile, 1) = """" Then
                        chmFile = Mid(chmFile, 2, Len(chmFile) - 2)
                    End If
                    chmFile = Path.Combine(exeFolder, chmFile)
                    ' -c and -x replace an earlier -r or -u, and vice versa, since all of them set
                    ' the same command.
                    command = "registerCHM"
                ElseIf c = "-x" Then
                    chmFile = Mid(arg, 3)
                    If Left(chmFile, 1) = """" And Right(chmFile, 1) = """" Then
                        chmFile = Mid(chmFile, 2, Len(chmFile) - 2)
                    End If
                    chmFile = Path.Combine(exeFolder, chmFile)
                    command = "unregisterCHM"
                End If
            Next

            If configFile = "" Then
                configFile = Path.Combine(exeFolder, "HelpRegCfg.xml")
            End If

            ' Titles, filters and plugins are loaded whenever the file exists, even for -c, -x or
            ' help.
            If File.Exists(configFile) Then
                cfg = New ConfigFileReader(configFile)
                configNamespace = cfg.getNamespace
                ' The namespace's .hxc path from the config is resolved against the executable's
                ' folder.
                configNamespace.hxcPath = Path.Combine(exeFolder, configNamespace.hxcPath)
                titles = cfg.getTitles
                filters = cfg.getFilters
                plugins = cfg.getPlugins
                cfg.close()
                ' Each plugin is tagged with the namespace being plugged in. register later passes
                ' the plugin together with its parentNamespace to HXNWriter.addPlugin.
                For Each plugin In plugins
                    plugin.nestedNamespace = configNamespace.namespaceName
                Next
            End If

        Catch ex As Exception
        End Try

    End Sub

    'Windows Registry modification
    Public Function register(ByVal ns As HelpNamespace, ByVal titles As Collection, ByVal filters As Collection, ByVal plugins As Collection, ByVal helpConfigFolder As String) As Integer
        ' Registers in three stages, in this order: add the namespace to nslist.hxl in the help
        ' folder, write its .hxn file of titles and filters, then plug it into each parent
        ' namespace. returnCode is set to the stage's code before the stage starts, so a failed
        ' stage, or any exception inside it, returns -1, -2 or -3. A failed plugin is only logged,
        ' so the result can still be 0.
        Dim returnCode As Integer
        Try
            returnCode = -1

            'add help namespace
            Dim hxlPath As String = Path.Combine(helpConfigFolder, "nslist.hxl")
            ' OpenOrCreate creates nslist.hxl when it is absent, and FileShare.Read lets other
            ' processes read it while it is being written.
            Dim dst As New FileStream(hxlPath, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read)
            Dim hxlWriter As New HXLWriter(dst)
            Dim retCode As Integer = hxlWriter.addNamespace(ns.namespaceName, ns.hxcPath, ns.description)
            If retCode = -1 Then
                If quiet = False Then log.WriteLine("Cannot register namespace " + ns.namespaceName + " in help system.")
                dst.Close()
                Return returnCode
            End If
            dst.Close()

            returnCode = -2
            ' createHXN receives the folder rather than a stream and handles its own file.
            If HXNWriter.createHXN(ns, titles, filters, helpConfigFolder) = -1 Then
                If quiet = False Then log.WriteLine("Cannot register titles and filters of " + ns.namespaceName + " in help system.")
                Return returnCode
            End If

            returnCode = -3
            Dim plugin As HelpPlugin
            For Each plugin In plugins
                If HXNWriter.addPlugin(plugin, plugin.parentNamespace, helpConfigFolder) = -1 Then
                    If quiet = False Then log.WriteLine("Cannot plug " + ns.namespaceName + " in " + plugin.parentNamespace + " in help system.")
                End If
            Next

            returnCode = 0
        Catch ex As security.SecurityException
            If quiet = False Then log.WriteLine("Cannot register namespace " + ns.namespaceName + " to help system.")
            If quiet = False Then log.WriteLine(ex.Message)
        Catch ex As Exception
        End Try
        ' A SecurityException is logged; other exceptions are dropped silently, and the current
        ' stage's code is still returned.
        Return returnCode
    End Function

    Public Function unregister(ByVal ns As HelpNamespace, ByVal titles As Collection, ByVal filters As Collection, ByVal plugins As Collection, ByVal helpConfigFolder As String) As Integer
        ' Undoes register in reverse: unplug from each parent namespace, delete the .hxn file,
        ' remove the entry from nslist.hxl, then delete the generated files. Plugin and .hxn
        ' failures are only logged and do not stop the later steps. The result is -3 if the plugin
        ' loop throws, and -1 if the nslist.hxl step fails or throws.
        Dim returnCode As Integer
        Try
            returnCode = -3

            'remove plugins
            Dim plugin As HelpPlugin

            For Each plugin In plugins
                If HXNWriter.removePlugin(ns.namespaceName, plugin.parentNamespace, helpConfigFolder) = -1 Then
                    If quiet = False Then log.WriteLine("Cannot unplug " + ns.namespaceName + " from " + plugin.parentNamespace + " in help system.")
                End If
            Next

            returnCode = -2
            Try
                ' File.Delete does not throw for a missing file, so a .hxn that is already gone
                ' passes silently.
                File.Delete(Path.Combine(helpConfigFolder, ns.namespaceName + ".hxn"))
            Catch ex As security.SecurityException
                If quiet = False Then log.WriteLine("Cannot unregister titles and filters of " + ns.namespaceName + " from help system.")
                If quiet = False Then log.WriteLine(ex.Message)
            Catch ex As Exception
                If quiet = False Then log.WriteLine("Cannot unregister titles and filters of " + ns.namespaceName + " from help system.")
            End Try

            'remove help namespace
            returnCode = -1
            Dim hxlPath As String = Path.Combine(helpConfigFolder, "nslist.hxl")
            Dim dst As New FileStream(hxlPath, FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read)
            Dim hxlWriter As New HXLWriter(dst)
            Dim retCode As Integer = hxlWriter.removeNamespaceFromHXL(ns.namespaceName)
            If retCode = -1 Then
                If quiet = False Then log.WriteLine("Cannot unregister namespace " + ns.namespaceName + " from help system.")
                dst.Close()
                Return returnCode
            End If
            dst.Close()

            ' Runs only after the namespace entry has been removed from the list.
            deleteGeneratedNamespaceStuff(ns.namespaceName, helpConfigFolder)

            returnCode = 0
        Catch ex As Exception
        End Try
        Return returnCode
    End Function

    ''' <summary>
    ''' Deletes the files matching &lt;namespace&gt;_&lt;LCID&gt;_*.* in the help folder, using the
    ''' current culture's LCID; e.g. namespace MyNs under culture 1033 matches MyNs_1033_*.*. Files
    ''' of other cultures are kept, and any error ends the loop silently.
    ''' </summary>
    Private Sub deleteGeneratedNamespaceStuff(ByVal ns As String, ByVal helpConfigFolder As String)

        Dim fname As String
        Dim fnames() As String
        Dim lcid As Integer

        Try
            lcid = System.Globalization.CultureInfo.CurrentCulture.LCID
            fnames = Directory.GetFiles(helpConfigFolder, ns + "_" + CStr(lcid) + "_*.*")
            For Each fname In fnames
                ' GetFiles returns full paths, and Path.Combine returns a rooted second argument
                ' unchanged, so the matched file itself is deleted.
                File.Delete(Path.Combine(helpConfigFolder, fname))
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copies the dynamic help XML into each Visual Studio XMLLinks folder found at startup,
    ''' overwriting a file of the same name. When the CHM file exists, its relative ms-its links are
    ''' made absolute first: for chmFile C:\App\guide.chm, every ms-its:guide.chm::/ becomes
    ''' ms-its:C:\App\guide.chm::/. Returns 0 even when neither folder exists and nothing is
    ''' written, and -1 if reading or writing throws.
    ''' </summary>
    Public Function registerDynHelp(ByVal dynHelpFile As String, ByVal chmFile As String) As Integer

        Dim targetFile As String
        Dim returnCode As Integer
        Try
            returnCode = -1
            Dim sr As StreamReader = File.OpenText(dynHelpFile)
            Dim data As String = sr.ReadToEnd()
            sr.Close()

            If Not chmFile Is Nothing Then
                If File.Exists(chmFile) Then
                    Dim absoluteToken As String = "ms-its:" + chmFile + "::/"
                    Dim relativeToken As String = Path.GetFileName(chmFile)
                    relativeToken = "ms-its:" + relativeToken + "::/"
                    ' Replace uses binary comparison here, so the link text must match the file
                    ' name's case.
                    data = Replace(data, relativeToken, absoluteToken)
                End If
            End If

            If Not XMLLinksFolder7 Is Nothing Then
                targetFile = Path.Combine(XMLLinksFolder7, Path.GetFileName(dynHelpFile))
                ' FileMode.Create truncates an existing copy, and FileShare.None locks it while it
                ' is written.
                Dim sw As New StreamWriter(New FileStream(targetFile, FileMode.Create, FileAccess.Write, FileShare.None))
                sw.Write(data)
                sw.Close()
            End If

            If Not XMLLinksFolder71 Is Nothing Then
                targetFile = Path.Combine(XMLLinksFolder71, Path.GetFileName(dynHelpFile))
                Dim sw As New StreamWriter(New FileStream(targetFile, FileMode.Create, FileAccess.Write, FileShare.None))
                sw.Write(data)
                sw.Close()
            End If

            returnCode = 0
        Catch ex As Security.SecurityException
            If quiet = False Then log.WriteLine("Cannot register dynamic help file " + dynHelpFile + " to Visual Studio .NET.")
            If quiet = False Then log.WriteLine(ex.Message)
        Catch ex As Exception
        End Try
        Return returnCode
    End Function

    ''' <summary>
    ''' Deletes the copy, found by file name only, from each XMLLinks folder; a missing copy is no
    ''' error, since File.Delete ignores absent files.
    ''' </summary>
    Public Function unregisterDynHelp(ByVal dynHelpFile As String) As Integer

        Dim targetFile As String
        Dim returnCode As Integer
        Try
            returnCode = -1

            If Not XMLLinksFolder7 Is Nothing Then
                targetFile = Path.Combine(XMLLinksFolder7, Path.GetFileName(dynHelpFile))
                File.Delete(targetFile)
            End If

            If Not XMLLinksFolder71 Is Nothing Then
                targetFile = Path.Combine(XMLLinksFolder71, Path.GetFileName(dynHelpFile))
                File.Delete(targetFile)
            End If

            returnCode = 0
        Catch ex As Security.SecurityException
            If quiet = False Then log.WriteLine("Cannot unregister dynamic help file " + dynHelpFile + " from Visual Studio .NET.")
            If quiet = False Then log.WriteLine(ex.Message)
        Catch ex As Exception
        End Try
        Return returnCode
    End Function

    ''' <summary>
    ''' Adds a value to HKLM\Software\Microsoft\Windows\HTML Help named after the CHM file, with its
    ''' folder as data; e.g. C:\App\guide.chm becomes the value guide.chm = C:\App. The key is
    ''' opened writable, which needs rights to HKLM. A missing key makes OpenSubKey return Nothing,
    ''' the SetValue call then throws, and -1 is returned.
    ''' </summary>
    Public Function registerChm(ByVal chmFile As String) As Integer
        Dim returnCode As Integer
        Try
            returnCode = -1
            Dim chmFolder As String = New FileInfo(chmFile).Directory.FullName
            Dim chmName As String = Path.GetFileName(chmFile)
            Dim chmRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\HTML Help", True)
            chmRegKey.SetValue(chmName, chmFolder)
            returnCode = 0
        Catch ex As security.SecurityException
            If quiet = False Then log.WriteLine("Cannot register CHM file " + chmFile + " to help system.")
            If quiet = False Then log.WriteLine(ex.Message)
        Catch ex As Exception
        End Try
        Return returnCode
    End Function

    ''' <summary>
    ''' Deletes the value named after the CHM file. DeleteValue without a second argument throws
    ''' when that value is missing, which gives -1.
    ''' </summary>
    Public Function unregisterChm(ByVal chmFile As String) As Integer
        Dim returnCode As Integer
        Try
            returnCode = -1
            Dim chmFolder As String = New FileInfo(chmFile).Directory.FullName
            Dim chmName As String = Path.GetFileName(chmFile)
            Dim chmRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\Windows\HTML Help", True)
            chmRegKey.DeleteValue(chmName)
            returnCode = 0
        Catch ex As security.SecurityException
            If quiet = False Then log.WriteLine("Cannot unregister CHM file " + chmFile + " from help system.")
            If quiet = False Then log.WriteLine(ex.Message)
        Catch ex As Exception
        End Try
        Return returnCode
    End Function

    ''' <summary>
    ''' Returns the Microsoft Help folder under the all-users application data folder. When that
    ''' folder does not exist or the lookup throws, the function ends without a Return and yields
    ''' Nothing.
    ''' </summary>
    Public Function getHelpSystemFolder() As String
        Try
            Dim helpFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            helpFolder = Path.Combine(helpFolder, "Microsoft Help")
            If Directory.Exists(helpFolder) Then
                Return helpFolder
            End If
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Reads InstallDir from the Visual Studio 7.0 key. When the key is absent, OpenSubKey returns
    ''' Nothing, the call on it throws, and the function yields Nothing.
    ''' </summary>
    Public Function getVS7path() As String
        Try
            Dim VS7Key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.0")
            Return CStr(VS7Key.GetValue("InstallDir", Nothing))
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Same lookup for the 7.1 key.
    ''' </summary>
    Public Function getVS71path() As String
        Try
            Dim VS71Key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.1")
            Return CStr(VS71Key.GetValue("InstallDir", Nothing))
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Picks the language of the 7.0 install: among the value names under Setup\VS\BuildNumber, the
    ''' first one for which InstallDir\html\xmllinks\&lt;name&gt; is a folder. Assigning to the
    ''' function name makes 1033 the result when none matches; an exception before that assignment
    ''' yields Nothing.
    ''' </summary>
    Public Function getLCID7() As String
        Dim VS7path As String
        Dim VS7Key As RegistryKey
        Dim lcidString As String
        Dim subKeys() As String
        Try
            VS7path = getVS7path()
            VS7Key = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.0\Setup\VS\BuildNumber")
            subKeys = VS7Key.GetValueNames()
            getLCID7 = "1033"
            For Each lcidString In subKeys
                If Directory.Exists(Path.Combine(VS7path, "html\xmllinks\" + lcidString)) Then
                    Return lcidString
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same search for the 7.1 install, with the same 1033 fallback.
    ''' </summary>
    Public Function getLCID71() As String
        Dim VS71path As String
        Dim VS71Key As RegistryKey
        Dim lcidString As String
        Dim subKeys() As String
        Try
            VS71path = getVS71path()
            VS71Key = Registry.LocalMachine.OpenSubKey("Software\Microsoft\VisualStudio\7.1\Setup\VS\BuildNumber")
            subKeys = VS71Key.GetValueNames()
            getLCID71 = "1033"
            For Each lcidString In subKeys
                If Directory.Exists(Path.Combine(VS71path, "html\xmllinks\" + lcidString)) Then
                    Return lcidString
                End If
            Next
        Catch ex As Exception
        End Try
    End Function


End Module
