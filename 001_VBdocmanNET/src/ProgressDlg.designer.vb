Partial Class ProgressDlg
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

    Friend WithEvents Text1 As System.Windows.Forms.TextBox
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ShowButton As System.Windows.Forms.Button
	Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents CancelButtn As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
	'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(ProgressDlg))
        Me.OKButton = New System.Windows.Forms.Button
        Me.CancelButtn = New System.Windows.Forms.Button
        Me.ShowButton = New System.Windows.Forms.Button
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.StatusBar1 = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(352, 8)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(76, 24)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "Close"
        '
        'CancelButtn
        '
        Me.CancelButtn.Location = New System.Drawing.Point(352, 44)
        Me.CancelButtn.Name = "CancelButtn"
        Me.CancelButtn.Size = New System.Drawing.Size(76, 24)
        Me.CancelButtn.TabIndex = 1
        Me.CancelButtn.Text = "Cancel"
        Me.ToolTip1.SetToolTip(Me.CancelButtn, "Stop compilation")
        '
        'ShowButton
        '
        Me.ShowButton.Location = New System.Drawing.Point(324, 224)
        Me.ShowButton.Name = "ShowButton"
        Me.ShowButton.Size = New System.Drawing.Size(104, 36)
        Me.ShowButton.TabIndex = 2
        Me.ShowButton.Text = "Show Documentation"
        Me.ToolTip1.SetToolTip(Me.ShowButton, "Show generated documentation in associated viewer")
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(364, 116)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(52, 40)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'Text1
        '
        Me.Text1.BackColor = System.Drawing.SystemColors.Info
        Me.Text1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Text1.Location = New System.Drawing.Point(8, 8)
        Me.Text1.Multiline = True
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.Text1.Size = New System.Drawing.Size(304, 252)
        Me.Text1.TabIndex = 4
        Me.Text1.TabStop = False
        Me.Text1.Text = ""
        Me.ToolTip1.SetToolTip(Me.Text1, "Compilation logs")
        Me.Text1.WordWrap = False
        '
        'StatusBar1
        '
        Me.StatusBar1.Location = New System.Drawing.Point(0, 271)
        Me.StatusBar1.Name = "StatusBar1"
        Me.StatusBar1.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1})
        Me.StatusBar1.ShowPanels = True
        Me.StatusBar1.Size = New System.Drawing.Size(442, 20)
        Me.StatusBar1.SizingGrip = False
        Me.StatusBar1.TabIndex = 5
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Width = 442
        '
        'ProgressDlg
        '
        Me.AcceptButton = Me.OKButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 291)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.StatusBar1, Me.Text1, Me.PictureBox1, Me.ShowButton, Me.CancelButtn, Me.OKButton})
        Me.HelpProvider1.SetHelpKeyword(Me, "compiling.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(448, 323)
        Me.Name = "ProgressDlg"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ProgressDlg"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
