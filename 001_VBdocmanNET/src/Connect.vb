' Connects the add-in to the Visual Studio host through IDTExtensibility2. On connection it stores
' the host objects, finds the folder of the running assembly and loads settings. Unless it is
' started externally, it also adds buttons to the Tools menu, the code window menu and the
' standard toolbar, and subscribes to host events. Each button's CommandBarEvents object is kept
' in a WithEvents field so that its Click handler runs: the two main buttons open the
' configuration form through show, and the code window buttons run comment actions after licence
' checks. OnDisconnection deletes the buttons again, and exceptions at almost every step are
' caught and discarded.
Imports System.Runtime.InteropServices
Imports Extensibility

''' <summary>
''' The fixed Guid and ProgId register the class for COM so the host can create it by name, and
''' changing them breaks existing registrations.
''' </summary>
<GuidAttribute("BF40FD84-5AC5-4527-9E96-B906FCE22F66"), ProgIdAttribute("VBdocmanNET.Connect")> _
Public Class Connect
    Implements Extensibility.IDTExtensibility2
    ''' <summary>
    ''' Set in OnConnection; every other method reads it, so none of them works before OnConnection
    ''' has run.
    ''' </summary>
    Private VBInstance As EnvDTE.DTE
    Private addInInstance As EnvDTE.AddIn
    ''' <summary>
    ''' Each button field stays Nothing if its bar was not found or creation threw, and
    ''' OnDisconnection skips such fields.
    ''' </summary>
    Public mcbMenuCommandButton As Microsoft.Office.Core.CommandBarControl
    Public mcbToolCommandButton As Microsoft.Office.Core.CommandBarControl
    Public mcbCodeWindowCommandButton As Microsoft.Office.Core.CommandBarControl
    Public mcbCodeWindowCopyCommandButton As Microsoft.Office.Core.CommandBarControl
    Public mcbCodeWindowEditorCommandButton As Microsoft.Office.Core.CommandBarControl
    ''' <summary>
    ''' Set True just before the form is filled and shown, and False in Hide.
    ''' </summary>
    Public FormDisplayed As Boolean
    ''' <summary>
    ''' show resets this to False before the modal form opens and starts the progress dialog only if
    ''' it is True when the form closes; the form can reach it through the connect reference it is
    ''' given.
    ''' </summary>
    Public startCompile As Boolean
    ''' <summary>
    ''' Assigning a CommandBarEvents object to one of these WithEvents fields wires the matching
    ''' Handles method, and keeping the object in the field keeps its Click handler active.
    ''' </summary>
    Public WithEvents MenuHandler As EnvDTE.CommandBarEvents

    ''' <summary>
    ''' COM creation needs a public parameterless constructor; all setup happens in OnConnection
    ''' instead.
    ''' </summary>
    Public Sub New()

    End Sub

    Public WithEvents ToolbarHandler As EnvDTE.CommandBarEvents

    Public WithEvents CodeMenuHandler As EnvDTE.CommandBarEvents

    Public WithEvents WindowsHandler As EnvDTE.WindowEvents

    Public WithEvents CodeMenuHandlerCopy As EnvDTE.CommandBarEvents

    Public WithEvents CodeMenuHandlerEditor As EnvDTE.CommandBarEvents

    Public WithEvents SolutionHandler As EnvDTE.SolutionEvents

    Public WithEvents SelectionHandler As EnvDTE.SelectionEvents

    Public WithEvents ProjectHandler As VSLangProj.ReferencesEvents

    ''' <summary>
    ''' If the shared form was never created, the Hide call throws and the exception is ignored, but
    ''' the flag is already False.
    ''' </summary>
    Public Sub Hide()
        Dim ex As Exception
        Try
            FormDisplayed = False
            Globals.mfrmAddIn.Hide()
        Catch ex
        End Try
    End Sub
    Public Sub show()
        Dim ex As Exception
        Try

            ' Licence data is loaded before warnExpiredBeta is checked below.
            loadAllLicenceInfo()

            ' The form is created once and reused on later calls.
            If Globals.mfrmAddIn Is Nothing Then
                Globals.mfrmAddIn = New frmAddIn
            End If


            ' When this returns True the form is not shown, though it has already been created
            ' above.
            If warnExpiredBeta() Then
                Exit Sub
            End If
            ' The host object and a back reference are handed over before fillValues and
            ' ShowDialog so the form can use both.
            Globals.mfrmAddIn.VBInstance = Me.VBInstance
            Globals.mfrmAddIn.connect = Me
            FormDisplayed = True
            Globals.mfrmAddIn.fillValues()

            Me.startCompile = False

            ' Blocks until the user closes the form.
            Globals.mfrmAddIn.ShowDialog()

            If Me.startCompile Then
                'end config dialog and start compiler
                'reset groupLog
                Globals.groupLog = ""
                ' Shown modally, then disposed and replaced with a new instance, because a
                ' disposed form cannot be shown again, so the next run needs a fresh one.
                Globals.mProgressDlg.ShowDialog()
                Globals.mProgressDlg.Dispose()
                Globals.mProgressDlg = New ProgressDlg
            End If
        Catch ex
            ' Any failure in the sequence silently ends show.
            ex = Nothing
        End Try
    End Sub
    ''' <summary>
    ''' The empty interface members are required by IDTExtensibility2 but need no work here.
    ''' </summary>
    Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown

    End Sub

    Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub

    Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete

    End Sub

    ''' <summary>
    ''' Removes the buttons that OnConnection added, so they do not stay behind on the host's bars.
    ''' </summary>
    Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        Dim ex As Exception

        ' All deletes share one Try, so if one Delete fails, the buttons after it stay on their
        ' bars. A button that was never created is passed over.
        Try
            'time to remove the buttons now

            If Not Me.mcbMenuCommandButton Is Nothing Then Me.mcbMenuCommandButton.Delete()
            If Not Me.mcbCodeWindowCommandButton Is Nothing Then Me.mcbCodeWindowCommandButton.Delete()
            If Not Me.mcbCodeWindowEditorCommandButton Is Nothing Then Me.mcbCodeWindowEditorCommandButton.Delete()
            If Not Me.mcbCodeWindowCopyCommandButton Is Nothing Then Me.mcbCodeWindowCopyCommandButton.Delete()
            If Not Me.mcbToolCommandButton Is Nothing Then Me.mcbToolCommandButton.Delete()
        Catch ex
            ex = Nothing
        End Try

    End Sub

    Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        Dim inner As Exception
        Dim pos As Integer
        Dim ex As Exception

        Try
            'to get the application
            VBInstance = CType(application, EnvDTE.DTE)
            ' The host passes itself and the add-in as Object, and they are cast to their EnvDTE
            ' types here.
            Me.addInInstance = CType(addInInst, EnvDTE.AddIn)
            ' A new CodeStore is created on each connection.
            store = New CodeStore
            ' Kept in its own Try so that failing to read the assembly location still lets
            ' settings and the help path be set up.
            Try
                appPath = System.Reflection.Assembly.GetExecutingAssembly.Location
                ' Keeps only the folder. For example "C:\AddIns\Tool.dll" becomes "C:\AddIns".
                ' When there is no directory separator, pos is 0 and the whole path is kept.
                pos = InStrRev(appPath, IO.Path.DirectorySeparatorChar)
                ' A nonzero Integer converts to True, so the trim runs only when a separator was
                ' found.
                If pos Then
                    appPath = Microsoft.VisualBasic.Left(appPath, pos - 1)
                End If
            Catch inner
                inner = Nothing
            End Try

            ' Settings are loaded before the external-mode exit, so they are present even when no
            ' UI is added, and SelectionHandler_OnChange reloads them later.
            getSettings(VBInstance)
            helpFile = IO.Path.Combine(appPath, "vbdocmanNET.chm")

            ' In external mode the method returns here, so no buttons are added and no event
            ' fields are set.
            If connectMode = Extensibility.ext_ConnectMode.ext_cm_External Then
                Exit Sub
            End If
            ' The three AddTo functions catch their own errors, but if an event lookup throws, the
            ' event fields after it are left unset.
            Try
                Me.AddToToolsCommandBar()
                Me.AddToCodeWindowCommandBar()
                Me.AddToStandardToolbar()
                Me.ProjectHandler = VBInstance.Events.GetObject("VBReferencesEvents")
                Me.SelectionHandler = Me.VBInstance.Events.SelectionEvents
                Me.SolutionHandler = Me.VBInstance.Events.SolutionEvents
                ' Passing Nothing requests events for all windows instead of a single one.
                Me.WindowsHandler = Me.VBInstance.Events.WindowEvents(Nothing)

            Catch inner
                inner = Nothing
            End Try

        Catch ex
            'yes I know not a very user friendly way to handle exceptions and/or sucessfull startup,
            'but hey i have no idea what else should happen at this point.
            ex = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Returns the first bar in the host's collection whose Id matches; gives Nothing if none
    ''' matches or the enumeration throws.
    ''' </summary>
    Public Function getCommandBarById(ByVal id As Integer) As Microsoft.Office.Core.CommandBar
        Dim c As Microsoft.Office.Core.CommandBar
        Dim ex As Exception
        Try
            For Each c In VBInstance.CommandBars
                If c.Id = id Then
                    Return c
                End If
            Next
        Catch ex
            ex = Nothing
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Same linear search as the other overload, but over the given collection.
    ''' </summary>
    Public Function getCommandBarById(ByVal id As Integer, ByVal parent As Microsoft.Office.Core.CommandBars) As Microsoft.Office.Core.CommandBar
        Dim c As Microsoft.Office.Core.CommandBar
        Dim ex As Exception
        Try
            For Each c In parent
                If c.Id = id Then
                    Return c
                End If
            Next
        Catch ex
            ex = Nothing
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Has no declared return type and returns nothing useful; its effect is the button field and
    ''' handler it sets.
    ''' </summary>
    Public Function AddToToolsCommandBar()
        Dim toolsBar As Microsoft.Office.Core.CommandBar
        Dim toolsPopup As Microsoft.Office.Core.CommandBarPopup
        Dim ex As Exception
        Try
            Try
                ' Item throws when no bar has this name, and the Catch leaves toolsBar as Nothing
                ' so the numeric lookup is tried.
                toolsBar = VBInstance.CommandBars.Item("Tools")
            Catch ex
                ex = Nothing
            End Try
            If toolsBar Is Nothing Then
                ' The fallback looks up a control with the given id inside the bar found by id.
                toolsPopup = getCommandBarById(32769).FindControl(, 32989, , , )
            End If
            If Not toolsBar Is Nothing Then
                Me.mcbMenuCommandButton = toolsBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            ElseIf Not toolsPopup Is Nothing Then
                Me.mcbMenuCommandButton = toolsPopup.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            Else
                ' With neither target found, mcbMenuCommandButton stays Nothing and MenuHandler is
                ' not wired.
                Exit Function
            End If
            With Me.mcbMenuCommandButton
                ' Caption and icon failures are caught separately, so the button still exists and
                ' its handler is still wired.
                Try
                    .Caption = "VBdocman .NET"
                    .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
                    .TooltipText = "VBdocman .NET"
                    ButtonBitmap.copyButtonTransBitmap("VBdocmanNET.vbdocman", "ButtonFace", "ButtonMask", Me.mcbMenuCommandButton)
                Catch ex
                    ex = Nothing
                End Try
            End With
            ' The handler is bound to this specific button, so clicks on it reach
            ' MenuHandler_Click.
            Me.MenuHandler = Me.VBInstance.Events.CommandBarEvents(Me.mcbMenuCommandButton)
        Catch ex
            ex = Nothing
        End Try
    End Function

    Public Function AddToCodeWindowCommandBar()
        Dim codeBar As Microsoft.Office.Core.CommandBar
        Dim ex As Exception
        Try

            Try
                ' Lookup by name first; as with the Tools bar, a throw leaves codeBar as Nothing.
                codeBar = VBInstance.CommandBars.Item("Code Window")
            Catch ex
                ex = Nothing
            End Try
            If codeBar Is Nothing Then
                'this wasn't nice, but it seems that disconnect brings this still true for codeBar
                codeBar = getCommandBarById(32776)
            End If
            If codeBar Is Nothing Then
                Exit Function
            End If
            ' Three buttons go onto the same bar, each followed by its own CommandBarEvents
            ' binding; a throw while adding one skips the buttons after it.
            Me.mcbCodeWindowCommandButton = codeBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            With Me.mcbCodeWindowCommandButton
                Try
                    .Caption = "Add VBdocman Comment"
                    .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
                    .TooltipText = "Add VBdocman comment for selected member"
                    ButtonBitmap.copyButtonTransBitmap("VBdocmanNET.vbdocman", "vbdocAdd", "vbdocAddMask", Me.mcbCodeWindowCommandButton)
                Catch ex
                    ex = Nothing
                End Try
            End With
            Me.CodeMenuHandler = Me.VBInstance.Events.CommandBarEvents(Me.mcbCodeWindowCommandButton)

            Me.mcbCodeWindowEditorCommandButton = codeBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            With Me.mcbCodeWindowEditorCommandButton
                Try
                    .Caption = "Comment Editor"
                    .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
                    .TooltipText = "Open Comment editor for selected member"
                    ButtonBitmap.copyButtonTransBitmap("VBdocmanNET.vbdocman", "vbdocEditor", "vbdocEditorMask", Me.mcbCodeWindowEditorCommandButton)
                Catch ex
                    ex = Nothing
                End Try
            End With
            Me.CodeMenuHandlerEditor = Me.VBInstance.Events.CommandBarEvents(Me.mcbCodeWindowEditorCommandButton)

            Me.mcbCodeWindowCopyCommandButton = codeBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            With Me.mcbCodeWindowCopyCommandButton
                Try
                    .Caption = "Copy Selection as Code"
                    .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
                    .TooltipText = "Copy selected text to clipboard for pasting as code"
                    ButtonBitmap.copyButtonTransBitmap("VBdocmanNET.vbdocman", "vbdocCopy", "vbdocCopyMask", Me.mcbCodeWindowCopyCommandButton)
                Catch ex
                    ex = Nothing
                End Try
            End With
            Me.CodeMenuHandlerCopy = Me.VBInstance.Events.CommandBarEvents(Me.mcbCodeWindowCopyCommandButton)
        Catch ex
            ex = Nothing
        End Try

    End Function

    Public Function AddToStandardToolbar()
        Dim standardBar As Microsoft.Office.Core.CommandBar
        Dim ex As Exception
        Try
            Try
                standardBar = VBInstance.CommandBars.Item("Standard")
            Catch ex
                ex = Nothing
            End Try
            If standardBar Is Nothing Then
                standardBar = getCommandBarById(32948)
            End If
            If standardBar Is Nothing Then
                Exit Function
            End If
            ' Passing Count as the Before position puts the new button just ahead of the last
            ' existing control. For example, with 10 controls, Before = 10 makes it the tenth
            ' control and moves the old tenth to eleventh.
            Me.mcbToolCommandButton = standardBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, , , standardBar.Controls.Count)
            With Me.mcbToolCommandButton
                Try
                    .Caption = "VBdocman .NET"
                    .TooltipText = "VBdocman .NET"
                    ButtonBitmap.copyButtonTransBitmap("VBdocmanNET.vbdocman", "ButtonFace", "ButtonMask", Me.mcbToolCommandButton)
                Catch ex
                    ex = Nothing
                End Try
            End With
            Me.ToolbarHandler = Me.VBInstance.Events.CommandBarEvents(Me.mcbToolCommandButton)
        Catch ex
            ex = Nothing
        End Try
    End Function

    'this is the part for the click on any of the buttons that i have created
    Private Sub MenuHandler_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles MenuHandler.Click
        'used for mcbMenuCommandButton
        Try

            ' The menu button and the toolbar button both open the same configuration dialog.
            show()
        Catch ex As Exception

        End Try
    End Sub
    Private Sub ToolbarHandler_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles ToolbarHandler.Click
        'used for mcbToolCommandButton
        Try
            show()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CodeMenuHandler_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles CodeMenuHandler.Click
        'used for mcbCodeWindowCommandButton
        Try
            ' Each code window action reloads licence data and stops if warnExpiredBeta returns
            ' True.
            loadAllLicenceInfo()
            If warnExpiredBeta() Then
                Exit Sub
            End If
            warnTrial(False)
            ' Runs only after the trial warning has been passed.
            Wrapper.addComment(VBInstance)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub CodeMenuHandlerEditor_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles CodeMenuHandlerEditor.Click
        Try
            loadAllLicenceInfo()
            If warnExpiredBeta() Then
                Exit Sub
            End If
            warnTrial(False)
            ' A new editor is created for each click and given the host object before it opens
            ' modally.
            Dim dlgCommentEditor As New CommentEditor
            dlgCommentEditor.VBInstance = Me.VBInstance
            dlgCommentEditor.ShowDialog()
        Catch ex As Exception
        End Try

    End Sub
    Private Sub CodeMenuHandlerCopy_Click(ByVal CommandBarControl As Object, ByRef handled As Boolean, ByRef CancelDefault As Boolean) Handles CodeMenuHandlerCopy.Click
        Try
            loadAllLicenceInfo()
            If warnExpiredBeta() Then
                Exit Sub
            End If
            ' Unlike the other two code window actions, this one makes no warnTrial call.
            Comment.copyAsCode(VBInstance)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The subscription exists but the handler does nothing.
    ''' </summary>
    Private Sub ProjectHandler_ReferenceAdded(ByVal pReference As VSLangProj.Reference) Handles ProjectHandler.ReferenceAdded

    End Sub

    Private Sub SelectionHandler_OnChange() Handles SelectionHandler.OnChange
        Try
            ' Settings are read again from the host on every selection change, and errors are
            ' ignored.
            getSettings(VBInstance)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Subscribed through SolutionHandler in OnConnection but left empty.
    ''' </summary>
    Private Sub SolutionHandler_ProjectAdded(ByVal Project As EnvDTE.Project) Handles SolutionHandler.ProjectAdded

    End Sub
End Class
