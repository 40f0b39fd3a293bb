' Runs documentation compilation for each project in a collection while showing progress, and lets
' the user cancel, open the generated help, or close. Load records how far each control sits from
' the form's right and bottom edges, then queues startCompile with BeginInvoke. Resize uses those
' distances to keep the controls in place. startCompile gives each project a new CodeStore in
' Globals.store and clears Globals.stopped. The Cancel button sets that flag, and the loop checks
' it after each project's compile returns. VBInstance and projectsToCompile must be set before the
' form loads.
Imports System.Runtime.InteropServices

Public Class ProgressDlg
    Inherits System.Windows.Forms.Form

    Public VBInstance As EnvDTE.DTE
    ''' <summary>
    ''' Holds EnvDTE.Project items. Each one is compiled in turn, and the whole collection is passed
    ''' to every store as solutionProjects.
    ''' </summary>
    Public projectsToCompile As Collection

    Private Delegate Sub startCompileDelegate()

    Dim closedByButton As Boolean = False
    ''' <summary>
    ''' Stays -1 until Load measures the layout, so Resize events raised before then, during
    ''' InitializeComponent and the form's scaling, move nothing.
    ''' </summary>
    Dim closeBtnXOffset As Integer = -1
    ''' <summary>
    ''' Each X offset is the form width minus the control's Left, and each Y offset is the form
    ''' height minus its Top. The text offsets are instead the width or height minus the text box's
    ''' own size, so the text box grows with the form.
    ''' </summary>
    Dim cancelBtnXOffset As Integer
    Dim showBtnXOffset As Integer
    Dim showBtnYOffset As Integer
    Dim animationXOffset As Integer
    Dim textXOffset As Integer
    Dim textYOffset As Integer

    Dim justLoaded As Boolean = True

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Settings are saved once before the loop. getSettings is called on every exit path: normal
    ''' finish, user abort and exception. An empty collection skips the loop and goes straight to
    ''' getSettings.
    ''' </summary>
    Public Sub startCompile()
        Try
            '
            ' Clear textbox used to show compilation progress
            '
            Text1.Text = ""

            '
            ' Save current settings
            '
            Settings.saveSettings(VBInstance)

            For Each project As EnvDTE.Project In projectsToCompile
                ' A fresh store and log for each project keeps results from one project out of the
                ' next.
                Globals.store = New CodeStore()
                Globals.log = ""
                Me.Text = "Compiling, please wait..."
                Me.StatusBar1.Text = "Analysing the project..."
                Me.OKButton.Enabled = False
                Me.ShowButton.Enabled = False
                Me.CancelButtn.Enabled = True
                Globals.stopped = False
                Me.PictureBox1.Visible = True
                Globals.store.compiledProject = project
                Globals.store.solutionProjects = projectsToCompile
                ' For example, three projects give compileGroup = True for each of them, and a
                ' single project gives False.
                If projectsToCompile.Count > 1 Then
                    Globals.store.compileGroup = True
                Else
                    Globals.store.compileGroup = False
                End If
                
                ' Blocks until this project is done. The buttons and the animation are restored
                ' only afterwards.
                Globals.store.compile(VBInstance)

                Me.PictureBox1.Visible = False
                Me.OKButton.Enabled = True
                Me.ShowButton.Enabled = True
                Me.CancelButtn.Enabled = False
                Me.ShowProgress("")

                ' Cancelling abandons the remaining projects and leaves Show disabled.
                If Globals.stopped Then
                    Me.Text = "Compilation aborted by user"
                    Me.ShowButton.Enabled = False
                    Settings.getSettings(VBInstance)
                    Return
                End If
                Me.Text = "Compilation status:"
            Next
            Settings.getSettings(VBInstance)
        Catch ex As Exception
            Me.Text = "Unspecified error..."
            Me.PictureBox1.Visible = False
            Me.OKButton.Enabled = True
            Me.ShowButton.Enabled = False
            Me.CancelButtn.Enabled = False
            Me.StatusBar1.Text = ""
            Beep()
            MsgBox(ex.Message, vbOKOnly Or vbExclamation, "Error while compiling")
            Settings.getSettings(VBInstance)
            Me.Close()
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKButton.Click
        Try
            Me.Close()
        Catch e2 As Exception

        End Try
    End Sub


    Public Sub addMessage(ByVal Msg As String)
        Text1.AppendText(Msg & vbCrLf)
    End Sub

    ''' <summary>
    ''' An empty message clears status panel 0 instead of showing "Compiling: " with nothing after
    ''' it.
    ''' </summary>
    Public Sub ShowProgress(ByVal msg As String)
        If msg <> "" Then
            Me.StatusBar1.Panels(0).Text = "Compiling: " & msg
        Else
            Me.StatusBar1.Panels(0).Text = ""
        End If
    End Sub

    ''' <summary>
    ''' The file name comes from the "vbdoc-help-file" macro of the most recent project's store.
    ''' </summary>
    Private Sub ShowButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowButton.Click
        Dim rVal As Long
        Dim hWnd As Long
        Dim ext As String

        Try
            Dim strFileName As String = Globals.store.template.evaluateMacro("vbdoc-help-file", False)
            ext = System.IO.Path.GetExtension(strFileName)
            ext = ext.ToLower()
            Select Case ext
                ' Help 2 collections are not opened directly; only instructions are shown.
                Case ".hxs", ".hxc", ".hxt", ".hxk"
                    showHelp2()
                    Return
            End Select

            hWnd = exec.GetDesktopWindow()
            ' Opens the file with its associated program, using the desktop window as owner and
            ' C:\ as the working directory.
            rVal = exec.ShellExecute(CInt(hWnd), "Open", strFileName, "", "C:\", exec.SW_SHOWNORMAL)

            ' ShellExecute returns 32 or less on failure. The raised error is caught below and
            ' shown in a message box.
            If rVal <= 32 Then
                Err.Raise(vbObjectError + 513, , "Cannot show the """ & strFileName & """ file")
            End If
        Catch exception As Exception
            MsgBox(exception.Message, vbOKOnly Or vbExclamation, "Error while showing documentation")
        End Try
    End Sub

    Private Sub showHelp2()
        Dim msg As String

        msg = "To view the documentation with all features you need to restart"
        msg &= " Visual Studio .NET. The first time it may take several minutes"
        msg &= " to update changes. After that you should see your documentation"
        msg &= " in Visual Studio .NET in Filters, Contents, Index and Search. Context sensitive"
        msg &= " help should work as well. If you don't see your documentation in Contents,"
        msg &= " make sure you use correct filter. Sometimes help system doesn't"
        msg &= " reflect changes in existing documentation. You need to manually"
        msg &= " unregister documentation (using generated BAT file), start and close Visual Studio, manually"
        msg &= " register documentation (using generated BAT file) and start Visual Studio."
        msg &= " See help for more details."
        MsgBox(msg, vbOKOnly Or vbInformation, "View Microsoft Help 2 documentation")
    End Sub
    

    ''' <summary>
    ''' Only sets the flag. startCompile reads it after the current compile returns.
    ''' </summary>
    Private Sub CancelButtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtn.Click
        Try
            Globals.stopped = True
        Catch exception As Exception

        End Try
    End Sub

  
    ''' <summary>
    ''' The offsets are measured here, after InitializeComponent has laid out and scaled the
    ''' controls. BeginInvoke posts startCompile to the message queue so Load can return and the
    ''' form can appear before the blocking compile starts.
    ''' </summary>
    Private Sub ProgressDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.HelpProvider1.HelpNamespace = Globals.helpFile
            closeBtnXOffset = Me.Width - OKButton.Left
            cancelBtnXOffset = Me.Width - CancelButtn.Left
            animationXOffset = Me.Width - PictureBox1.Left
            showBtnXOffset = Me.Width - ShowButton.Left
            showBtnYOffset = Me.Height - ShowButton.Top
            textXOffset = Me.Width - Text1.Width
            textYOffset = Me.Height - Text1.Height
            BeginInvoke(New startCompileDelegate(AddressOf startCompile))
        Catch exception As Exception

        End Try
    End Sub

    Private Sub ProgressDlg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            If justLoaded Then
                justLoaded = False
            End If
        Catch exception As Exception

        End Try
    End Sub

    Private Sub ProgressDlg_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Try
            If closeBtnXOffset > 0 Then
                ' Example: with width 500 and OKButton.Left 400 at load, the offset is 100.
                ' Widening the form to 700 moves the button to 600.
                OKButton.Left = Width - closeBtnXOffset
                CancelButtn.Left = Width - cancelBtnXOffset
                PictureBox1.Left = Width - animationXOffset
                ShowButton.Left = Width - showBtnXOffset
                ShowButton.Top = Height - showBtnYOffset
                Text1.Width = Width - textXOffset
                Text1.Height = Height - textYOffset
            End If
        Catch exception As Exception

        End Try
    End Sub
End Class
