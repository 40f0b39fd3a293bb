Partial Class CommentEditor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents DataGridTextBoxColumn3 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn1 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents DataGridTextBoxColumn2 As System.Windows.Forms.DataGridTextBoxColumn
    Friend WithEvents SettingsStyle As System.Windows.Forms.DataGridTableStyle
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGrid
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SourceView As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents User5Text As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents User4Text As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents User3Text As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents User2Text As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents User1Text As System.Windows.Forms.TextBox
    Friend WithEvents IncludeSourceCode As System.Windows.Forms.CheckBox
    Friend WithEvents RevisionText As System.Windows.Forms.TextBox
    Friend WithEvents VersionText As System.Windows.Forms.TextBox
    Friend WithEvents AuthorText As System.Windows.Forms.TextBox
    Friend WithEvents ExampleText As System.Windows.Forms.TextBox
    Friend WithEvents SameText As System.Windows.Forms.TextBox
    Friend WithEvents SelectSameBtn As System.Windows.Forms.Button
    Friend WithEvents User1Label As System.Windows.Forms.Label
    Friend WithEvents User2Label As System.Windows.Forms.Label
    Friend WithEvents User3Label As System.Windows.Forms.Label
    Friend WithEvents User4Label As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents User5Label As System.Windows.Forms.Label
    Friend WithEvents ExceptionsList As System.Windows.Forms.ListBox
    Friend WithEvents RemoveExBtn As System.Windows.Forms.Button
    Friend WithEvents ExText As System.Windows.Forms.TextBox
    Friend WithEvents SelectExBtn As System.Windows.Forms.Button
    Friend WithEvents ExLabelText As System.Windows.Forms.TextBox
    Friend WithEvents AddExBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents SeeLabelText As System.Windows.Forms.TextBox
    Friend WithEvents AddSeeBtn As System.Windows.Forms.Button
    Friend WithEvents SelectSeeBtn As System.Windows.Forms.Button
    Friend WithEvents OKButton As System.Windows.Forms.Button
    Friend WithEvents ApplyButton As System.Windows.Forms.Button
    Friend WithEvents SeeText As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents RemoveSeeBtn As System.Windows.Forms.Button
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Friend WithEvents FindInterestBtn As System.Windows.Forms.Button
    Friend WithEvents SummaryText As System.Windows.Forms.TextBox
    Friend WithEvents RemarksText As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SeeAlsoList As System.Windows.Forms.ListBox
    Friend WithEvents ParamList As System.Windows.Forms.ListBox
    Friend WithEvents ParamText As System.Windows.Forms.TextBox
    Friend WithEvents RemoveSetBtn As System.Windows.Forms.Button
    Friend WithEvents ReturnsText As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CommentEditor))
        Me.OKButton = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.ApplyButton = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.RemarksText = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SummaryText = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ReturnsText = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGrid()
        Me.SettingsStyle = New System.Windows.Forms.DataGridTableStyle()
        Me.DataGridTextBoxColumn1 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.DataGridTextBoxColumn2 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.DataGridTextBoxColumn3 = New System.Windows.Forms.DataGridTextBoxColumn()
        Me.RemoveSetBtn = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ParamText = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ParamList = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.SelectSameBtn = New System.Windows.Forms.Button()
        Me.SameText = New System.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.AddExBtn = New System.Windows.Forms.Button()
        Me.ExLabelText = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.SelectExBtn = New System.Windows.Forms.Button()
        Me.ExText = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.RemoveExBtn = New System.Windows.Forms.Button()
        Me.ExceptionsList = New System.Windows.Forms.ListBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.AddSeeBtn = New System.Windows.Forms.Button()
        Me.SeeLabelText = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.SelectSeeBtn = New System.Windows.Forms.Button()
        Me.SeeText = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.RemoveSeeBtn = New System.Windows.Forms.Button()
        Me.FindInterestBtn = New System.Windows.Forms.Button()
        Me.SeeAlsoList = New System.Windows.Forms.ListBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.ExampleText = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.IncludeSourceCode = New System.Windows.Forms.CheckBox()
        Me.RevisionText = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.VersionText = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.AuthorText = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.User5Text = New System.Windows.Forms.TextBox()
        Me.User5Label = New System.Windows.Forms.Label()
        Me.User4Text = New System.Windows.Forms.TextBox()
        Me.User4Label = New System.Windows.Forms.Label()
        Me.User3Text = New System.Windows.Forms.TextBox()
        Me.User3Label = New System.Windows.Forms.Label()
        Me.User2Text = New System.Windows.Forms.TextBox()
        Me.User2Label = New System.Windows.Forms.Label()
        Me.User1Text = New System.Windows.Forms.TextBox()
        Me.User1Label = New System.Windows.Forms.Label()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.SourceView = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.SuspendLayout()
        '
        'OKButton
        '
        Me.OKButton.Location = New System.Drawing.Point(288, 420)
        Me.OKButton.Name = "OKButton"
        Me.OKButton.Size = New System.Drawing.Size(80, 24)
        Me.OKButton.TabIndex = 0
        Me.OKButton.Text = "OK"
        Me.ToolTip1.SetToolTip(Me.OKButton, "Update source code and close")
        '
        'CancelBtn
        '
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(376, 420)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(80, 24)
        Me.CancelBtn.TabIndex = 1
        Me.CancelBtn.Text = "Cancel"
        '
        'ApplyButton
        '
        Me.ApplyButton.Location = New System.Drawing.Point(464, 420)
        Me.ApplyButton.Name = "ApplyButton"
        Me.ApplyButton.Size = New System.Drawing.Size(80, 24)
        Me.ApplyButton.TabIndex = 2
        Me.ApplyButton.Text = "Apply"
        Me.ToolTip1.SetToolTip(Me.ApplyButton, "Apply changes and update source code")
        '
        'TabControl1
        '
        Me.TabControl1.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabPage1, Me.TabPage2, Me.TabPage3, Me.TabPage4, Me.TabPage5, Me.TabPage6, Me.TabPage7})
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(536, 404)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.AddRange(New System.Windows.Forms.Control() {Me.RemarksText, Me.Label2, Me.SummaryText, Me.Label1})
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage1, "comEditorBasic.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage1, System.Windows.Forms.HelpNavigator.Topic)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.HelpProvider1.SetShowHelp(Me.TabPage1, True)
        Me.TabPage1.Size = New System.Drawing.Size(528, 378)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.ToolTip1.SetToolTip(Me.TabPage1, "Edit basic fields")
        Me.TabPage1.ToolTipText = "Edit basic fields"
        '
        'RemarksText
        '
        Me.RemarksText.AcceptsReturn = True
        Me.RemarksText.Location = New System.Drawing.Point(8, 212)
        Me.RemarksText.Multiline = True
        Me.RemarksText.Name = "RemarksText"
        Me.RemarksText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.RemarksText.Size = New System.Drawing.Size(516, 156)
        Me.RemarksText.TabIndex = 1
        Me.RemarksText.Text = ""
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 196)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(148, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Remarks"
        '
        'SummaryText
        '
        Me.SummaryText.AcceptsReturn = True
        Me.SummaryText.Location = New System.Drawing.Point(8, 24)
        Me.SummaryText.Multiline = True
        Me.SummaryText.Name = "SummaryText"
        Me.SummaryText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.SummaryText.Size = New System.Drawing.Size(516, 144)
        Me.SummaryText.TabIndex = 0
        Me.SummaryText.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(148, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Summary"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox2, Me.GroupBox1})
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage2, "comEditorParams.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage2, System.Windows.Forms.HelpNavigator.Topic)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.HelpProvider1.SetShowHelp(Me.TabPage2, True)
        Me.TabPage2.Size = New System.Drawing.Size(528, 378)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Parameters"
        Me.ToolTip1.SetToolTip(Me.TabPage2, "Edit parameters")
        Me.TabPage2.ToolTipText = "Edit parameters"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.AddRange(New System.Windows.Forms.Control() {Me.ReturnsText})
        Me.GroupBox2.Location = New System.Drawing.Point(4, 292)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(516, 80)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Returns"
        '
        'ReturnsText
        '
        Me.ReturnsText.AcceptsReturn = True
        Me.ReturnsText.Location = New System.Drawing.Point(8, 20)
        Me.ReturnsText.Multiline = True
        Me.ReturnsText.Name = "ReturnsText"
        Me.ReturnsText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ReturnsText.Size = New System.Drawing.Size(500, 52)
        Me.ReturnsText.TabIndex = 4
        Me.ReturnsText.Text = ""
        Me.ToolTip1.SetToolTip(Me.ReturnsText, "Description of return value if any")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.AddRange(New System.Windows.Forms.Control() {Me.DataGrid1, Me.RemoveSetBtn, Me.Label5, Me.ParamText, Me.Label4, Me.ParamList, Me.Label3})
        Me.GroupBox1.Location = New System.Drawing.Point(4, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(516, 268)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parameters"
        '
        'DataGrid1
        '
        Me.DataGrid1.CaptionVisible = False
        Me.DataGrid1.DataMember = ""
        Me.DataGrid1.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid1.Location = New System.Drawing.Point(8, 160)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.RowHeaderWidth = 10
        Me.DataGrid1.Size = New System.Drawing.Size(412, 100)
        Me.DataGrid1.TabIndex = 2
        Me.DataGrid1.TableStyles.AddRange(New System.Windows.Forms.DataGridTableStyle() {Me.SettingsStyle})
        Me.ToolTip1.SetToolTip(Me.DataGrid1, "Settings for selected parameter")
        '
        'SettingsStyle
        '
        Me.SettingsStyle.DataGrid = Me.DataGrid1
        Me.SettingsStyle.GridColumnStyles.AddRange(New System.Windows.Forms.DataGridColumnStyle() {Me.DataGridTextBoxColumn1, Me.DataGridTextBoxColumn2, Me.DataGridTextBoxColumn3})
        Me.SettingsStyle.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.SettingsStyle.MappingName = "SettingsDataTable"
        Me.SettingsStyle.PreferredRowHeight = 32
        Me.SettingsStyle.RowHeaderWidth = 10
        '
        'DataGridTextBoxColumn1
        '
        Me.DataGridTextBoxColumn1.Format = ""
        Me.DataGridTextBoxColumn1.FormatInfo = Nothing
        Me.DataGridTextBoxColumn1.HeaderText = "Constant Name"
        Me.DataGridTextBoxColumn1.MappingName = "Constant Name"
        Me.DataGridTextBoxColumn1.NullText = ""
        Me.DataGridTextBoxColumn1.Width = 75
        '
        'DataGridTextBoxColumn2
        '
        Me.DataGridTextBoxColumn2.Format = ""
        Me.DataGridTextBoxColumn2.FormatInfo = Nothing
        Me.DataGridTextBoxColumn2.HeaderText = "Value"
        Me.DataGridTextBoxColumn2.MappingName = "Value"
        Me.DataGridTextBoxColumn2.NullText = ""
        Me.DataGridTextBoxColumn2.Width = 75
        '
        'DataGridTextBoxColumn3
        '
        Me.DataGridTextBoxColumn3.Format = ""
        Me.DataGridTextBoxColumn3.FormatInfo = Nothing
        Me.DataGridTextBoxColumn3.HeaderText = "Description"
        Me.DataGridTextBoxColumn3.MappingName = "Description"
        Me.DataGridTextBoxColumn3.NullText = ""
        Me.DataGridTextBoxColumn3.Width = 200
        '
        'RemoveSetBtn
        '
        Me.RemoveSetBtn.Location = New System.Drawing.Point(428, 160)
        Me.RemoveSetBtn.Name = "RemoveSetBtn"
        Me.RemoveSetBtn.Size = New System.Drawing.Size(80, 24)
        Me.RemoveSetBtn.TabIndex = 3
        Me.RemoveSetBtn.Text = "Remove"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 144)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(412, 20)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Settings"
        '
        'ParamText
        '
        Me.ParamText.AcceptsReturn = True
        Me.ParamText.Location = New System.Drawing.Point(188, 36)
        Me.ParamText.Multiline = True
        Me.ParamText.Name = "ParamText"
        Me.ParamText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ParamText.Size = New System.Drawing.Size(320, 96)
        Me.ParamText.TabIndex = 1
        Me.ParamText.Text = ""
        Me.ToolTip1.SetToolTip(Me.ParamText, "Description of selected parameter")
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(188, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 20)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Description"
        '
        'ParamList
        '
        Me.ParamList.Location = New System.Drawing.Point(8, 36)
        Me.ParamList.Name = "ParamList"
        Me.ParamList.Size = New System.Drawing.Size(160, 95)
        Me.ParamList.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.ParamList, "List of all parameters")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Parameter name"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox5, Me.GroupBox4, Me.GroupBox3})
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage3, "comEditorRefs.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage3, System.Windows.Forms.HelpNavigator.Topic)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.HelpProvider1.SetShowHelp(Me.TabPage3, True)
        Me.TabPage3.Size = New System.Drawing.Size(528, 378)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "References"
        Me.ToolTip1.SetToolTip(Me.TabPage3, "Edit references to other members or files")
        Me.TabPage3.ToolTipText = "Edit references to other members or files"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.AddRange(New System.Windows.Forms.Control() {Me.SelectSameBtn, Me.SameText})
        Me.GroupBox5.Location = New System.Drawing.Point(4, 320)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(244, 52)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "The same documentation as"
        '
        'SelectSameBtn
        '
        Me.SelectSameBtn.Location = New System.Drawing.Point(212, 24)
        Me.SelectSameBtn.Name = "SelectSameBtn"
        Me.SelectSameBtn.Size = New System.Drawing.Size(24, 20)
        Me.SelectSameBtn.TabIndex = 5
        Me.SelectSameBtn.Text = "..."
        Me.ToolTip1.SetToolTip(Me.SelectSameBtn, "Reference browser")
        '
        'SameText
        '
        Me.SameText.Location = New System.Drawing.Point(8, 24)
        Me.SameText.Name = "SameText"
        Me.SameText.Size = New System.Drawing.Size(204, 20)
        Me.SameText.TabIndex = 3
        Me.SameText.Text = ""
        Me.ToolTip1.SetToolTip(Me.SameText, "Documentation will be the same as documentation of specified member. All other do" & _
        "cumentation tags will be ignored.")
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.AddRange(New System.Windows.Forms.Control() {Me.AddExBtn, Me.ExLabelText, Me.Label8, Me.SelectExBtn, Me.ExText, Me.Label9, Me.RemoveExBtn, Me.ExceptionsList})
        Me.GroupBox4.Location = New System.Drawing.Point(4, 164)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(520, 140)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Exceptions"
        '
        'AddExBtn
        '
        Me.AddExBtn.Location = New System.Drawing.Point(440, 84)
        Me.AddExBtn.Name = "AddExBtn"
        Me.AddExBtn.Size = New System.Drawing.Size(72, 20)
        Me.AddExBtn.TabIndex = 8
        Me.AddExBtn.Text = "Add"
        Me.ToolTip1.SetToolTip(Me.AddExBtn, "Add this link to the Exceptions list")
        '
        'ExLabelText
        '
        Me.ExLabelText.Location = New System.Drawing.Point(336, 56)
        Me.ExLabelText.Name = "ExLabelText"
        Me.ExLabelText.Size = New System.Drawing.Size(176, 20)
        Me.ExLabelText.TabIndex = 6
        Me.ExLabelText.Text = ""
        Me.ToolTip1.SetToolTip(Me.ExLabelText, "Description of this exception")
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(256, 60)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(80, 20)
        Me.Label8.TabIndex = 7
        Me.Label8.Text = "Description:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SelectExBtn
        '
        Me.SelectExBtn.Location = New System.Drawing.Point(488, 24)
        Me.SelectExBtn.Name = "SelectExBtn"
        Me.SelectExBtn.Size = New System.Drawing.Size(24, 20)
        Me.SelectExBtn.TabIndex = 5
        Me.SelectExBtn.Text = "..."
        Me.ToolTip1.SetToolTip(Me.SelectExBtn, "Reference browser")
        '
        'ExText
        '
        Me.ExText.Location = New System.Drawing.Point(336, 24)
        Me.ExText.Name = "ExText"
        Me.ExText.Size = New System.Drawing.Size(152, 20)
        Me.ExText.TabIndex = 3
        Me.ExText.Text = ""
        Me.ToolTip1.SetToolTip(Me.ExText, "Current or new link")
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(300, 28)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(36, 20)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Link:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'RemoveExBtn
        '
        Me.RemoveExBtn.Location = New System.Drawing.Point(216, 24)
        Me.RemoveExBtn.Name = "RemoveExBtn"
        Me.RemoveExBtn.Size = New System.Drawing.Size(72, 20)
        Me.RemoveExBtn.TabIndex = 1
        Me.RemoveExBtn.Text = "Remove"
        '
        'ExceptionsList
        '
        Me.ExceptionsList.Location = New System.Drawing.Point(8, 24)
        Me.ExceptionsList.Name = "ExceptionsList"
        Me.ExceptionsList.Size = New System.Drawing.Size(204, 108)
        Me.ExceptionsList.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.ExceptionsList, "Links in Exceptions section")
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.AddRange(New System.Windows.Forms.Control() {Me.AddSeeBtn, Me.SeeLabelText, Me.Label7, Me.SelectSeeBtn, Me.SeeText, Me.Label6, Me.RemoveSeeBtn, Me.FindInterestBtn, Me.SeeAlsoList})
        Me.GroupBox3.Location = New System.Drawing.Point(4, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(520, 140)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "See Also"
        '
        'AddSeeBtn
        '
        Me.AddSeeBtn.Location = New System.Drawing.Point(440, 84)
        Me.AddSeeBtn.Name = "AddSeeBtn"
        Me.AddSeeBtn.Size = New System.Drawing.Size(72, 20)
        Me.AddSeeBtn.TabIndex = 6
        Me.AddSeeBtn.Text = "Add"
        Me.ToolTip1.SetToolTip(Me.AddSeeBtn, "Add this link to the See Also list")
        '
        'SeeLabelText
        '
        Me.SeeLabelText.Location = New System.Drawing.Point(336, 56)
        Me.SeeLabelText.Name = "SeeLabelText"
        Me.SeeLabelText.Size = New System.Drawing.Size(176, 20)
        Me.SeeLabelText.TabIndex = 5
        Me.SeeLabelText.Text = ""
        Me.ToolTip1.SetToolTip(Me.SeeLabelText, "Label text of this link")
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(300, 60)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(36, 20)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Label:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SelectSeeBtn
        '
        Me.SelectSeeBtn.Location = New System.Drawing.Point(488, 24)
        Me.SelectSeeBtn.Name = "SelectSeeBtn"
        Me.SelectSeeBtn.Size = New System.Drawing.Size(24, 20)
        Me.SelectSeeBtn.TabIndex = 4
        Me.SelectSeeBtn.Text = "..."
        Me.ToolTip1.SetToolTip(Me.SelectSeeBtn, "Reference browser")
        '
        'SeeText
        '
        Me.SeeText.Location = New System.Drawing.Point(336, 24)
        Me.SeeText.Name = "SeeText"
        Me.SeeText.Size = New System.Drawing.Size(152, 20)
        Me.SeeText.TabIndex = 3
        Me.SeeText.Text = ""
        Me.ToolTip1.SetToolTip(Me.SeeText, "Current or new link")
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(300, 28)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 20)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Link:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'RemoveSeeBtn
        '
        Me.RemoveSeeBtn.Location = New System.Drawing.Point(216, 24)
        Me.RemoveSeeBtn.Name = "RemoveSeeBtn"
        Me.RemoveSeeBtn.Size = New System.Drawing.Size(72, 20)
        Me.RemoveSeeBtn.TabIndex = 1
        Me.RemoveSeeBtn.Text = "Remove"
        '
        'FindInterestBtn
        '
        Me.FindInterestBtn.Location = New System.Drawing.Point(216, 56)
        Me.FindInterestBtn.Name = "FindInterestBtn"
        Me.FindInterestBtn.Size = New System.Drawing.Size(72, 48)
        Me.FindInterestBtn.TabIndex = 2
        Me.FindInterestBtn.Text = "Find interesting references"
        Me.ToolTip1.SetToolTip(Me.FindInterestBtn, "Autmatically add used, implemented and other objects")
        '
        'SeeAlsoList
        '
        Me.SeeAlsoList.Location = New System.Drawing.Point(8, 24)
        Me.SeeAlsoList.Name = "SeeAlsoList"
        Me.SeeAlsoList.Size = New System.Drawing.Size(204, 108)
        Me.SeeAlsoList.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.SeeAlsoList, "Links in See Also section")
        '
        'TabPage4
        '
        Me.TabPage4.Controls.AddRange(New System.Windows.Forms.Control() {Me.ExampleText, Me.Label10})
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage4, "comEditorExample.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage4, System.Windows.Forms.HelpNavigator.Topic)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.HelpProvider1.SetShowHelp(Me.TabPage4, True)
        Me.TabPage4.Size = New System.Drawing.Size(528, 378)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Example"
        Me.ToolTip1.SetToolTip(Me.TabPage4, "Edit example")
        Me.TabPage4.ToolTipText = "Edit example"
        '
        'ExampleText
        '
        Me.ExampleText.AcceptsReturn = True
        Me.ExampleText.Location = New System.Drawing.Point(8, 28)
        Me.ExampleText.Multiline = True
        Me.ExampleText.Name = "ExampleText"
        Me.ExampleText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.ExampleText.Size = New System.Drawing.Size(516, 344)
        Me.ExampleText.TabIndex = 3
        Me.ExampleText.Text = ""
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 12)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(148, 16)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "Example"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.AddRange(New System.Windows.Forms.Control() {Me.IncludeSourceCode, Me.RevisionText, Me.Label13, Me.VersionText, Me.Label12, Me.AuthorText, Me.Label11})
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage5, "comEditorMisc.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage5, System.Windows.Forms.HelpNavigator.Topic)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.HelpProvider1.SetShowHelp(Me.TabPage5, True)
        Me.TabPage5.Size = New System.Drawing.Size(528, 378)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Misc"
        Me.ToolTip1.SetToolTip(Me.TabPage5, "Author, revision, version")
        Me.TabPage5.ToolTipText = "Author, revision, version"
        '
        'IncludeSourceCode
        '
        Me.IncludeSourceCode.Location = New System.Drawing.Point(8, 276)
        Me.IncludeSourceCode.Name = "IncludeSourceCode"
        Me.IncludeSourceCode.Size = New System.Drawing.Size(320, 20)
        Me.IncludeSourceCode.TabIndex = 8
        Me.IncludeSourceCode.Text = "Include source code"
        Me.ToolTip1.SetToolTip(Me.IncludeSourceCode, "If checked, source code will be included in documentation")
        '
        'RevisionText
        '
        Me.RevisionText.AcceptsReturn = True
        Me.RevisionText.Location = New System.Drawing.Point(6, 204)
        Me.RevisionText.Multiline = True
        Me.RevisionText.Name = "RevisionText"
        Me.RevisionText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.RevisionText.Size = New System.Drawing.Size(516, 52)
        Me.RevisionText.TabIndex = 7
        Me.RevisionText.Text = ""
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(6, 188)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(148, 16)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Revision"
        '
        'VersionText
        '
        Me.VersionText.AcceptsReturn = True
        Me.VersionText.Location = New System.Drawing.Point(8, 116)
        Me.VersionText.Multiline = True
        Me.VersionText.Name = "VersionText"
        Me.VersionText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.VersionText.Size = New System.Drawing.Size(516, 52)
        Me.VersionText.TabIndex = 5
        Me.VersionText.Text = ""
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(8, 100)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(148, 16)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Version"
        '
        'AuthorText
        '
        Me.AuthorText.AcceptsReturn = True
        Me.AuthorText.Location = New System.Drawing.Point(6, 28)
        Me.AuthorText.Multiline = True
        Me.AuthorText.Name = "AuthorText"
        Me.AuthorText.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.AuthorText.Size = New System.Drawing.Size(516, 52)
        Me.AuthorText.TabIndex = 3
        Me.AuthorText.Text = ""
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(6, 12)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(148, 16)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Author"
        '
        'TabPage6
        '
        Me.TabPage6.Controls.AddRange(New System.Windows.Forms.Control() {Me.User5Text, Me.User5Label, Me.User4Text, Me.User4Label, Me.User3Text, Me.User3Label, Me.User2Text, Me.User2Label, Me.User1Text, Me.User1Label})
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage6, "comEditorUser.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage6, System.Windows.Forms.HelpNavigator.Topic)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.HelpProvider1.SetShowHelp(Me.TabPage6, True)
        Me.TabPage6.Size = New System.Drawing.Size(528, 378)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "User-defined fields"
        Me.ToolTip1.SetToolTip(Me.TabPage6, "Edit user-defined fields")
        Me.TabPage6.ToolTipText = "Edit user-defined fields"
        '
        'User5Text
        '
        Me.User5Text.AcceptsReturn = True
        Me.User5Text.Location = New System.Drawing.Point(8, 316)
        Me.User5Text.Multiline = True
        Me.User5Text.Name = "User5Text"
        Me.User5Text.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.User5Text.Size = New System.Drawing.Size(516, 44)
        Me.User5Text.TabIndex = 13
        Me.User5Text.Text = ""
        '
        'User5Label
        '
        Me.User5Label.Location = New System.Drawing.Point(8, 300)
        Me.User5Label.Name = "User5Label"
        Me.User5Label.Size = New System.Drawing.Size(148, 16)
        Me.User5Label.TabIndex = 12
        Me.User5Label.Text = "u5"
        '
        'User4Text
        '
        Me.User4Text.AcceptsReturn = True
        Me.User4Text.Location = New System.Drawing.Point(6, 244)
        Me.User4Text.Multiline = True
        Me.User4Text.Name = "User4Text"
        Me.User4Text.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.User4Text.Size = New System.Drawing.Size(516, 44)
        Me.User4Text.TabIndex = 11
        Me.User4Text.Text = ""
        '
        'User4Label
        '
        Me.User4Label.Location = New System.Drawing.Point(6, 228)
        Me.User4Label.Name = "User4Label"
        Me.User4Label.Size = New System.Drawing.Size(148, 16)
        Me.User4Label.TabIndex = 10
        Me.User4Label.Text = "u4"
        '
        'User3Text
        '
        Me.User3Text.AcceptsReturn = True
        Me.User3Text.Location = New System.Drawing.Point(6, 172)
        Me.User3Text.Multiline = True
        Me.User3Text.Name = "User3Text"
        Me.User3Text.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.User3Text.Size = New System.Drawing.Size(516, 44)
        Me.User3Text.TabIndex = 9
        Me.User3Text.Text = ""
        '
        'User3Label
        '
        Me.User3Label.Location = New System.Drawing.Point(6, 156)
        Me.User3Label.Name = "User3Label"
        Me.User3Label.Size = New System.Drawing.Size(148, 16)
        Me.User3Label.TabIndex = 8
        Me.User3Label.Text = "u3"
        '
        'User2Text
        '
        Me.User2Text.AcceptsReturn = True
        Me.User2Text.Location = New System.Drawing.Point(6, 100)
        Me.User2Text.Multiline = True
        Me.User2Text.Name = "User2Text"
        Me.User2Text.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.User2Text.Size = New System.Drawing.Size(516, 44)
        Me.User2Text.TabIndex = 7
        Me.User2Text.Text = ""
        '
        'User2Label
        '
        Me.User2Label.Location = New System.Drawing.Point(6, 84)
        Me.User2Label.Name = "User2Label"
        Me.User2Label.Size = New System.Drawing.Size(148, 16)
        Me.User2Label.TabIndex = 6
        Me.User2Label.Text = "u2"
        '
        'User1Text
        '
        Me.User1Text.AcceptsReturn = True
        Me.User1Text.Location = New System.Drawing.Point(6, 28)
        Me.User1Text.Multiline = True
        Me.User1Text.Name = "User1Text"
        Me.User1Text.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.User1Text.Size = New System.Drawing.Size(516, 44)
        Me.User1Text.TabIndex = 5
        Me.User1Text.Text = ""
        '
        'User1Label
        '
        Me.User1Label.Location = New System.Drawing.Point(6, 12)
        Me.User1Label.Name = "User1Label"
        Me.User1Label.Size = New System.Drawing.Size(148, 16)
        Me.User1Label.TabIndex = 4
        Me.User1Label.Text = "u1"
        '
        'TabPage7
        '
        Me.TabPage7.Controls.AddRange(New System.Windows.Forms.Control() {Me.SourceView})
        Me.HelpProvider1.SetHelpKeyword(Me.TabPage7, "comEditorSource.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.TabPage7, System.Windows.Forms.HelpNavigator.Topic)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.HelpProvider1.SetShowHelp(Me.TabPage7, True)
        Me.TabPage7.Size = New System.Drawing.Size(528, 378)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Source code view"
        Me.ToolTip1.SetToolTip(Me.TabPage7, "View how the source code comment will look like")
        Me.TabPage7.ToolTipText = "View how the source code comment will look like"
        '
        'SourceView
        '
        Me.SourceView.BackColor = System.Drawing.SystemColors.Info
        Me.SourceView.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SourceView.Location = New System.Drawing.Point(6, 12)
        Me.SourceView.Multiline = True
        Me.SourceView.Name = "SourceView"
        Me.SourceView.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.SourceView.Size = New System.Drawing.Size(516, 360)
        Me.SourceView.TabIndex = 6
        Me.SourceView.Text = ""
        Me.SourceView.WordWrap = False
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "vbdocmanNET.chm"
        '
        'CommentEditor
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(552, 451)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.TabControl1, Me.ApplyButton, Me.CancelBtn, Me.OKButton})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "commentEditor.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CommentEditor"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.Text = "CommentEditor"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage7.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
