#Region " Imports "

Imports System
Imports System.IO
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports Extensibility
Imports EnvDTE
Imports VSLangProj
Imports System.Configuration
Imports System.Runtime.InteropServices.Marshal

#End Region


Partial Public Class frmAddIn
   Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Builds every control through InitializeComponent; all settings panels share location 188,12
    ''' and size 396x316, so they overlap beside NavTree.
    ''' </summary>
    Public Sub New()
        ' The base Form is built first, because InitializeComponent then sets its properties and
        ' adds controls.
        MyBase.New()
        InitializeComponent()
    End Sub

   <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmAddIn))
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.NavTree = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.CompileButton = New System.Windows.Forms.Button
        Me.CompileSoluButton = New System.Windows.Forms.Button
        Me.Panel_compile1 = New System.Windows.Forms.Panel
        Me.CheckBox43 = New System.Windows.Forms.CheckBox
        Me.GroupBox16 = New System.Windows.Forms.GroupBox
        Me.CheckBox42 = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.GroupBox6 = New System.Windows.Forms.GroupBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.CheckBox15 = New System.Windows.Forms.CheckBox
        Me.CheckBox16 = New System.Windows.Forms.CheckBox
        Me.CheckBox17 = New System.Windows.Forms.CheckBox
        Me.CheckBox18 = New System.Windows.Forms.CheckBox
        Me.CheckBox19 = New System.Windows.Forms.CheckBox
        Me.CheckBox22 = New System.Windows.Forms.CheckBox
        Me.CheckBox14 = New System.Windows.Forms.CheckBox
        Me.CheckBox13 = New System.Windows.Forms.CheckBox
        Me.CheckBox12 = New System.Windows.Forms.CheckBox
        Me.CheckBox11 = New System.Windows.Forms.CheckBox
        Me.CheckBox10 = New System.Windows.Forms.CheckBox
        Me.CheckBox9 = New System.Windows.Forms.CheckBox
        Me.CheckBox8 = New System.Windows.Forms.CheckBox
        Me.CheckBox7 = New System.Windows.Forms.CheckBox
        Me.CheckBox6 = New System.Windows.Forms.CheckBox
        Me.CheckBox5 = New System.Windows.Forms.CheckBox
        Me.CheckBox4 = New System.Windows.Forms.CheckBox
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Panel_compile2 = New System.Windows.Forms.Panel
        Me.DeselectAllBtn = New System.Windows.Forms.Button
        Me.SelectAllBtn = New System.Windows.Forms.Button
        Me.ModulesList = New System.Windows.Forms.ListView
        Me.PrjNameLabel = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Panel_output1 = New System.Windows.Forms.Panel
        Me.BrowseTemplBtn = New System.Windows.Forms.Button
        Me.TemplatesFolderBox = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TemplateDescriptionBox = New System.Windows.Forms.TextBox
        Me.Templateslist = New System.Windows.Forms.ListBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.BrowseOutputBtn = New System.Windows.Forms.Button
        Me.OutputFolderBox = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Panel_compile3 = New System.Windows.Forms.Panel
        Me.CheckBox21 = New System.Windows.Forms.CheckBox
        Me.CheckBox20 = New System.Windows.Forms.CheckBox
        Me.Panel_editor1 = New System.Windows.Forms.Panel
        Me.CheckBox39 = New System.Windows.Forms.CheckBox
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown
        Me.Label30 = New System.Windows.Forms.Label
        Me.CheckBox38 = New System.Windows.Forms.CheckBox
        Me.Panel_comment1 = New System.Windows.Forms.Panel
        Me.XMLprefixBox = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.RadioButton5 = New System.Windows.Forms.RadioButton
        Me.RadioButton6 = New System.Windows.Forms.RadioButton
        Me.Label12 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.RadioButton4 = New System.Windows.Forms.RadioButton
        Me.RadioButton3 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.GroupBox7 = New System.Windows.Forms.GroupBox
        Me.Panel_comment2 = New System.Windows.Forms.Panel
        Me.CheckBox41 = New System.Windows.Forms.CheckBox
        Me.CheckBox40 = New System.Windows.Forms.CheckBox
        Me.CheckBox32 = New System.Windows.Forms.CheckBox
        Me.CheckBox31 = New System.Windows.Forms.CheckBox
        Me.CheckBox30 = New System.Windows.Forms.CheckBox
        Me.CheckBox29 = New System.Windows.Forms.CheckBox
        Me.CheckBox28 = New System.Windows.Forms.CheckBox
        Me.CheckBox27 = New System.Windows.Forms.CheckBox
        Me.CheckBox26 = New System.Windows.Forms.CheckBox
        Me.CheckBox25 = New System.Windows.Forms.CheckBox
        Me.CheckBox24 = New System.Windows.Forms.CheckBox
        Me.CheckBox23 = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Panel_comment3 = New System.Windows.Forms.Panel
        Me.GroupBox12 = New System.Windows.Forms.GroupBox
        Me.GroupBox11 = New System.Windows.Forms.GroupBox
        Me.GroupBox10 = New System.Windows.Forms.GroupBox
        Me.GroupBox9 = New System.Windows.Forms.GroupBox
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.CheckBox37 = New System.Windows.Forms.CheckBox
        Me.TextBox10 = New System.Windows.Forms.TextBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.TextBox12 = New System.Windows.Forms.TextBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.CheckBox36 = New System.Windows.Forms.CheckBox
        Me.TextBox7 = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.TextBox8 = New System.Windows.Forms.TextBox
        Me.Label25 = New System.Windows.Forms.Label
        Me.TextBox9 = New System.Windows.Forms.TextBox
        Me.Label26 = New System.Windows.Forms.Label
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.CheckBox35 = New System.Windows.Forms.CheckBox
        Me.TextBox4 = New System.Windows.Forms.TextBox
        Me.Label21 = New System.Windows.Forms.Label
        Me.TextBox5 = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.TextBox6 = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.CheckBox34 = New System.Windows.Forms.CheckBox
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Label18 = New System.Windows.Forms.Label
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.CheckBox33 = New System.Windows.Forms.CheckBox
        Me.User1textBox = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.User1LabelBox = New System.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.User1NameBox = New System.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.Panel_misc1 = New System.Windows.Forms.Panel
        Me.FooterBox = New System.Windows.Forms.TextBox
        Me.Label47 = New System.Windows.Forms.Label
        Me.TitlePageBox = New System.Windows.Forms.TextBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.Panel_misc2 = New System.Windows.Forms.Panel
        Me.Label42 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label44 = New System.Windows.Forms.Label
        Me.Label45 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.GroupBox14 = New System.Windows.Forms.GroupBox
        Me.RadioButton8 = New System.Windows.Forms.RadioButton
        Me.RadioButton7 = New System.Windows.Forms.RadioButton
        Me.Label32 = New System.Windows.Forms.Label
        Me.GroupBox13 = New System.Windows.Forms.GroupBox
        Me.Panel_misc3 = New System.Windows.Forms.Panel
        Me.RadioButton11 = New System.Windows.Forms.RadioButton
        Me.RadioButton10 = New System.Windows.Forms.RadioButton
        Me.RadioButton9 = New System.Windows.Forms.RadioButton
        Me.Label46 = New System.Windows.Forms.Label
        Me.GroupBox15 = New System.Windows.Forms.GroupBox
        Me.SaveDefaultsBtn = New System.Windows.Forms.Button
        Me.LoadDefaultsBtn = New System.Windows.Forms.Button
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider
        Me.Panel_misc4 = New System.Windows.Forms.Panel
        Me.CustVar3Box = New System.Windows.Forms.TextBox
        Me.Label53 = New System.Windows.Forms.Label
        Me.CustVar2Box = New System.Windows.Forms.TextBox
        Me.Label52 = New System.Windows.Forms.Label
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel
        Me.Label51 = New System.Windows.Forms.Label
        Me.CustVar1Box = New System.Windows.Forms.TextBox
        Me.Label50 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.HxCompBox = New System.Windows.Forms.TextBox
        Me.Label49 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.GroupBox17 = New System.Windows.Forms.GroupBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RegisterBtn = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.CheckBox44 = New System.Windows.Forms.CheckBox
        Me.Panel_compile1.SuspendLayout()
        Me.Panel_compile2.SuspendLayout()
        Me.Panel_output1.SuspendLayout()
        Me.Panel_compile3.SuspendLayout()
        Me.Panel_editor1.SuspendLayout()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_comment1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel_comment2.SuspendLayout()
        Me.Panel_comment3.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel_misc1.SuspendLayout()
        Me.Panel_misc2.SuspendLayout()
        Me.Panel_misc3.SuspendLayout()
        Me.Panel_misc4.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdOK.Location = New System.Drawing.Point(352, 424)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(72, 24)
        Me.cmdOK.TabIndex = 2
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdCancel.Location = New System.Drawing.Point(432, 424)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(72, 24)
        Me.cmdCancel.TabIndex = 3
        Me.cmdCancel.Text = "Cancel"
        '
        'cmdHelp
        '
        Me.cmdHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmdHelp.Location = New System.Drawing.Point(512, 424)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(72, 24)
        Me.cmdHelp.TabIndex = 4
        Me.cmdHelp.Text = "Help"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(184, 328)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(404, 4)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(584, 324)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(8, 12)
        Me.Label1.TabIndex = 4
        '
        'NavTree
        '
        Me.HelpProvider1.SetHelpNavigator(Me.NavTree, System.Windows.Forms.HelpNavigator.Topic)
        Me.NavTree.HideSelection = False
        Me.NavTree.ImageList = Me.ImageList1
        Me.NavTree.Location = New System.Drawing.Point(8, 12)
        Me.NavTree.Name = "NavTree"
        Me.NavTree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Compile", New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Members"), New System.Windows.Forms.TreeNode("Files"), New System.Windows.Forms.TreeNode("Context Help")}), New System.Windows.Forms.TreeNode("Comments", New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("General"), New System.Windows.Forms.TreeNode("Built-in Tags"), New System.Windows.Forms.TreeNode("User-defined Tags")}), New System.Windows.Forms.TreeNode("Output", New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("General")}), New System.Windows.Forms.TreeNode("Comment Editor", New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("General")}), New System.Windows.Forms.TreeNode("Miscellanous", New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Page Setup"), New System.Windows.Forms.TreeNode("Indentation"), New System.Windows.Forms.TreeNode("Source Code"), New System.Windows.Forms.TreeNode("Environment")})})
        Me.NavTree.SelectedImageIndex = 2
        Me.HelpProvider1.SetShowHelp(Me.NavTree, True)
        Me.NavTree.ShowLines = False
        Me.NavTree.ShowPlusMinus = False
        Me.NavTree.ShowRootLines = False
        Me.NavTree.Size = New System.Drawing.Size(164, 320)
        Me.NavTree.TabIndex = 7
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'CompileButton
        '
        Me.HelpProvider1.SetHelpKeyword(Me.CompileButton, "compiling.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.CompileButton, System.Windows.Forms.HelpNavigator.Topic)
        Me.CompileButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CompileButton.Location = New System.Drawing.Point(8, 424)
        Me.CompileButton.Name = "CompileButton"
        Me.HelpProvider1.SetShowHelp(Me.CompileButton, True)
        Me.CompileButton.Size = New System.Drawing.Size(124, 24)
        Me.CompileButton.TabIndex = 0
        Me.CompileButton.Text = "Compile Project"
        Me.ToolTip1.SetToolTip(Me.CompileButton, "Compile current project")
        '
        'CompileSoluButton
        '
        Me.HelpProvider1.SetHelpKeyword(Me.CompileSoluButton, "compilingGroup.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.CompileSoluButton, System.Windows.Forms.HelpNavigator.Topic)
        Me.CompileSoluButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CompileSoluButton.Location = New System.Drawing.Point(140, 424)
        Me.CompileSoluButton.Name = "CompileSoluButton"
        Me.HelpProvider1.SetShowHelp(Me.CompileSoluButton, True)
        Me.CompileSoluButton.Size = New System.Drawing.Size(124, 24)
        Me.CompileSoluButton.TabIndex = 1
        Me.CompileSoluButton.Text = "Compile Solution"
        Me.ToolTip1.SetToolTip(Me.CompileSoluButton, "Compile all projects in the current solution")
        '
        'Panel_compile1
        '
        Me.Panel_compile1.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox43, Me.GroupBox16, Me.CheckBox42, Me.Label8, Me.GroupBox6, Me.Label7, Me.GroupBox5, Me.CheckBox15, Me.CheckBox16, Me.CheckBox17, Me.CheckBox18, Me.CheckBox19, Me.CheckBox22, Me.CheckBox14, Me.CheckBox13, Me.CheckBox12, Me.CheckBox11, Me.CheckBox10, Me.CheckBox9, Me.CheckBox8, Me.CheckBox7, Me.CheckBox6, Me.CheckBox5, Me.CheckBox4, Me.CheckBox3, Me.CheckBox2, Me.CheckBox1, Me.Label4, Me.GroupBox3})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_compile1, "compile opt_1.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_compile1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_compile1.Location = New System.Drawing.Point(188, 12)
        Me.Panel_compile1.Name = "Panel_compile1"
        Me.HelpProvider1.SetShowHelp(Me.Panel_compile1, True)
        Me.Panel_compile1.Size = New System.Drawing.Size(396, 316)
        Me.Panel_compile1.TabIndex = 8
        '
        'CheckBox43
        '
        Me.CheckBox43.Location = New System.Drawing.Point(24, 288)
        Me.CheckBox43.Name = "CheckBox43"
        Me.CheckBox43.Size = New System.Drawing.Size(352, 16)
        Me.CheckBox43.TabIndex = 21
        Me.CheckBox43.Text = "List inherited members in ""class members"" topic"
        Me.ToolTip1.SetToolTip(Me.CheckBox43, "List also inherited members (methods, properties and events) in class members topi" & _
                "c.")
        '
        'GroupBox16
        '
        Me.GroupBox16.Location = New System.Drawing.Point(24, 256)
        Me.GroupBox16.Name = "GroupBox16"
        Me.GroupBox16.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox16.TabIndex = 38
        Me.GroupBox16.TabStop = False
        '
        'CheckBox42
        '
        Me.CheckBox42.Location = New System.Drawing.Point(24, 272)
        Me.CheckBox42.Name = "CheckBox42"
        Me.CheckBox42.Size = New System.Drawing.Size(352, 16)
        Me.CheckBox42.TabIndex = 20
        Me.CheckBox42.Text = "List forms under separate ""Forms"" instead of ""Classes"" category"
        Me.ToolTip1.SetToolTip(Me.CheckBox42, "Create separate ""Forms"" category in resulting documentation if checked. Otherwise" & _
                " the forms will be listed under ""Classes"" category.")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(24, 44)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(66, 13)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "Accessibility"
        '
        'GroupBox6
        '
        Me.GroupBox6.Location = New System.Drawing.Point(56, 48)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox6.TabIndex = 35
        Me.GroupBox6.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 116)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(51, 13)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "Members"
        '
        'GroupBox5
        '
        Me.GroupBox5.Location = New System.Drawing.Point(52, 120)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox5.TabIndex = 33
        Me.GroupBox5.TabStop = False
        '
        'CheckBox15
        '
        Me.CheckBox15.Location = New System.Drawing.Point(200, 152)
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox15.TabIndex = 14
        Me.CheckBox15.Text = "Structures"
        Me.ToolTip1.SetToolTip(Me.CheckBox15, "Compile topics for structures")
        '
        'CheckBox16
        '
        Me.CheckBox16.Location = New System.Drawing.Point(200, 168)
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox16.TabIndex = 15
        Me.CheckBox16.Text = "Enumerations"
        Me.ToolTip1.SetToolTip(Me.CheckBox16, "Compile topics for enumerations")
        '
        'CheckBox17
        '
        Me.CheckBox17.Location = New System.Drawing.Point(200, 184)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox17.TabIndex = 16
        Me.CheckBox17.Text = "Declares"
        Me.ToolTip1.SetToolTip(Me.CheckBox17, "Compile topics for declares")
        '
        'CheckBox18
        '
        Me.CheckBox18.Location = New System.Drawing.Point(200, 200)
        Me.CheckBox18.Name = "CheckBox18"
        Me.CheckBox18.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox18.TabIndex = 17
        Me.CheckBox18.Text = "Delegates"
        Me.ToolTip1.SetToolTip(Me.CheckBox18, "Compile topics for delegates")
        '
        'CheckBox19
        '
        Me.CheckBox19.Location = New System.Drawing.Point(200, 232)
        Me.CheckBox19.Name = "CheckBox19"
        Me.CheckBox19.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox19.TabIndex = 19
        Me.CheckBox19.Text = "Attributes"
        Me.CheckBox19.Visible = False
        '
        'CheckBox22
        '
        Me.CheckBox22.Location = New System.Drawing.Point(200, 136)
        Me.CheckBox22.Name = "CheckBox22"
        Me.CheckBox22.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox22.TabIndex = 13
        Me.CheckBox22.Text = "Interfaces"
        Me.ToolTip1.SetToolTip(Me.CheckBox22, "Compile topics for interfaces")
        '
        'CheckBox14
        '
        Me.CheckBox14.Location = New System.Drawing.Point(24, 152)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox14.TabIndex = 7
        Me.CheckBox14.Text = "Forms"
        Me.ToolTip1.SetToolTip(Me.CheckBox14, "Compile topics for forms")
        '
        'CheckBox13
        '
        Me.CheckBox13.Location = New System.Drawing.Point(24, 168)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox13.TabIndex = 8
        Me.CheckBox13.Text = "Modules"
        Me.ToolTip1.SetToolTip(Me.CheckBox13, "Compile topics for modules")
        '
        'CheckBox12
        '
        Me.CheckBox12.Location = New System.Drawing.Point(24, 184)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox12.TabIndex = 9
        Me.CheckBox12.Text = "Methods/Functions"
        Me.ToolTip1.SetToolTip(Me.CheckBox12, "Compile topics for methods and functions")
        '
        'CheckBox11
        '
        Me.CheckBox11.Location = New System.Drawing.Point(24, 200)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox11.TabIndex = 10
        Me.CheckBox11.Text = "Properties"
        Me.ToolTip1.SetToolTip(Me.CheckBox11, "Compile topics for properties")
        '
        'CheckBox10
        '
        Me.CheckBox10.Location = New System.Drawing.Point(24, 216)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox10.TabIndex = 11
        Me.CheckBox10.Text = "Events"
        Me.ToolTip1.SetToolTip(Me.CheckBox10, "Compile topics for events")
        '
        'CheckBox9
        '
        Me.CheckBox9.Location = New System.Drawing.Point(24, 232)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox9.TabIndex = 12
        Me.CheckBox9.Text = "Variables"
        Me.ToolTip1.SetToolTip(Me.CheckBox9, "Compile topics for variables")
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(200, 216)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox8.TabIndex = 18
        Me.CheckBox8.Text = "Constants"
        Me.ToolTip1.SetToolTip(Me.CheckBox8, "Compile topics for constants")
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(24, 24)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(264, 16)
        Me.CheckBox7.TabIndex = 0
        Me.CheckBox7.Text = "Compile also non-commented members"
        Me.ToolTip1.SetToolTip(Me.CheckBox7, "Compile also members that are not commented using special VBdocman or XML comment" & _
                "s")
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(24, 136)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox6.TabIndex = 6
        Me.CheckBox6.Text = "Classes"
        Me.ToolTip1.SetToolTip(Me.CheckBox6, "Compile topics for classes")
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(200, 80)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox5.TabIndex = 5
        Me.CheckBox5.Text = "Protected Friend"
        Me.ToolTip1.SetToolTip(Me.CheckBox5, "Compile protected friend members")
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(200, 64)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(172, 16)
        Me.CheckBox4.TabIndex = 4
        Me.CheckBox4.Text = "Protected"
        Me.ToolTip1.SetToolTip(Me.CheckBox4, "Compile protected members")
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(24, 96)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(176, 16)
        Me.CheckBox3.TabIndex = 3
        Me.CheckBox3.Text = "Friend"
        Me.ToolTip1.SetToolTip(Me.CheckBox3, "Compile friend members")
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(24, 80)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(264, 16)
        Me.CheckBox2.TabIndex = 2
        Me.CheckBox2.Text = "Private"
        Me.ToolTip1.SetToolTip(Me.CheckBox2, "Compile private members")
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(24, 64)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(264, 16)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "Public"
        Me.ToolTip1.SetToolTip(Me.CheckBox1, "Compile public members")
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 4)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 13)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "What to Compile"
        '
        'GroupBox3
        '
        Me.GroupBox3.Location = New System.Drawing.Point(40, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        '
        'Panel_compile2
        '
        Me.Panel_compile2.Controls.AddRange(New System.Windows.Forms.Control() {Me.DeselectAllBtn, Me.SelectAllBtn, Me.ModulesList, Me.PrjNameLabel, Me.Label2, Me.GroupBox4})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_compile2, "compile opt_2.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_compile2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_compile2.Location = New System.Drawing.Point(188, 12)
        Me.Panel_compile2.Name = "Panel_compile2"
        Me.HelpProvider1.SetShowHelp(Me.Panel_compile2, True)
        Me.Panel_compile2.Size = New System.Drawing.Size(396, 316)
        Me.Panel_compile2.TabIndex = 9
        '
        'DeselectAllBtn
        '
        Me.DeselectAllBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.DeselectAllBtn.Location = New System.Drawing.Point(268, 280)
        Me.DeselectAllBtn.Name = "DeselectAllBtn"
        Me.DeselectAllBtn.Size = New System.Drawing.Size(112, 24)
        Me.DeselectAllBtn.TabIndex = 2
        Me.DeselectAllBtn.Text = "Deselect All"
        '
        'SelectAllBtn
        '
        Me.SelectAllBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SelectAllBtn.Location = New System.Drawing.Point(148, 280)
        Me.SelectAllBtn.Name = "SelectAllBtn"
        Me.SelectAllBtn.Size = New System.Drawing.Size(112, 24)
        Me.SelectAllBtn.TabIndex = 1
        Me.SelectAllBtn.Text = "Select All"
        '
        'ModulesList
        '
        Me.ModulesList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ModulesList.CheckBoxes = True
        Me.ModulesList.LabelWrap = False
        Me.ModulesList.Location = New System.Drawing.Point(16, 44)
        Me.ModulesList.Name = "ModulesList"
        Me.ModulesList.Size = New System.Drawing.Size(364, 228)
        Me.ModulesList.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.ModulesList, "The list of files that go to compilation")
        Me.ModulesList.View = System.Windows.Forms.View.List
        '
        'PrjNameLabel
        '
        Me.PrjNameLabel.Location = New System.Drawing.Point(16, 24)
        Me.PrjNameLabel.Name = "PrjNameLabel"
        Me.PrjNameLabel.Size = New System.Drawing.Size(352, 16)
        Me.PrjNameLabel.TabIndex = 11
        Me.PrjNameLabel.Text = "No project opened"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(149, 13)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Select the Files to Document"
        '
        'GroupBox4
        '
        Me.GroupBox4.Location = New System.Drawing.Point(40, 8)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        '
        'Panel_output1
        '
        Me.Panel_output1.Controls.AddRange(New System.Windows.Forms.Control() {Me.BrowseTemplBtn, Me.TemplatesFolderBox, Me.Label6, Me.TemplateDescriptionBox, Me.Templateslist, Me.Label5, Me.GroupBox2, Me.BrowseOutputBtn, Me.OutputFolderBox, Me.Label3})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_output1, "output opt.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_output1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_output1.Location = New System.Drawing.Point(188, 12)
        Me.Panel_output1.Name = "Panel_output1"
        Me.HelpProvider1.SetShowHelp(Me.Panel_output1, True)
        Me.Panel_output1.Size = New System.Drawing.Size(396, 316)
        Me.Panel_output1.TabIndex = 10
        '
        'BrowseTemplBtn
        '
        Me.BrowseTemplBtn.Location = New System.Drawing.Point(324, 290)
        Me.BrowseTemplBtn.Name = "BrowseTemplBtn"
        Me.BrowseTemplBtn.Size = New System.Drawing.Size(68, 24)
        Me.BrowseTemplBtn.TabIndex = 5
        Me.BrowseTemplBtn.Text = "Browse..."
        Me.ToolTip1.SetToolTip(Me.BrowseTemplBtn, "Folder browser")
        '
        'TemplatesFolderBox
        '
        Me.TemplatesFolderBox.Location = New System.Drawing.Point(8, 292)
        Me.TemplatesFolderBox.Name = "TemplatesFolderBox"
        Me.TemplatesFolderBox.Size = New System.Drawing.Size(312, 20)
        Me.TemplatesFolderBox.TabIndex = 4
        Me.TemplatesFolderBox.Text = ""
        Me.ToolTip1.SetToolTip(Me.TemplatesFolderBox, "Folder with templates")
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 276)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(224, 20)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Templates Folder:"
        '
        'TemplateDescriptionBox
        '
        Me.TemplateDescriptionBox.AutoSize = False
        Me.TemplateDescriptionBox.BackColor = System.Drawing.SystemColors.Control
        Me.TemplateDescriptionBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TemplateDescriptionBox.Location = New System.Drawing.Point(172, 88)
        Me.TemplateDescriptionBox.Multiline = True
        Me.TemplateDescriptionBox.Name = "TemplateDescriptionBox"
        Me.TemplateDescriptionBox.ReadOnly = True
        Me.TemplateDescriptionBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TemplateDescriptionBox.Size = New System.Drawing.Size(220, 172)
        Me.TemplateDescriptionBox.TabIndex = 3
        Me.TemplateDescriptionBox.Text = ""
        Me.ToolTip1.SetToolTip(Me.TemplateDescriptionBox, "Description of selected template")
        '
        'Templateslist
        '
        Me.Templateslist.Location = New System.Drawing.Point(8, 88)
        Me.Templateslist.Name = "Templateslist"
        Me.Templateslist.Size = New System.Drawing.Size(156, 173)
        Me.Templateslist.Sorted = True
        Me.Templateslist.TabIndex = 2
        Me.ToolTip1.SetToolTip(Me.Templateslist, "List of available templates")
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 60)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(119, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "Documentation Format"
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(40, 64)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        '
        'BrowseOutputBtn
        '
        Me.BrowseOutputBtn.Location = New System.Drawing.Point(324, 18)
        Me.BrowseOutputBtn.Name = "BrowseOutputBtn"
        Me.BrowseOutputBtn.Size = New System.Drawing.Size(68, 24)
        Me.BrowseOutputBtn.TabIndex = 1
        Me.BrowseOutputBtn.Text = "Browse..."
        Me.ToolTip1.SetToolTip(Me.BrowseOutputBtn, "Folder browser")
        '
        'OutputFolderBox
        '
        Me.OutputFolderBox.Location = New System.Drawing.Point(8, 20)
        Me.OutputFolderBox.Name = "OutputFolderBox"
        Me.OutputFolderBox.Size = New System.Drawing.Size(312, 20)
        Me.OutputFolderBox.TabIndex = 0
        Me.OutputFolderBox.Text = ""
        Me.ToolTip1.SetToolTip(Me.OutputFolderBox, "The folder where the documentation will be generated")
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(224, 20)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Output Folder:"
        '
        'Panel_compile3
        '
        Me.Panel_compile3.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox21, Me.CheckBox20})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_compile3, "compile opt_3.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_compile3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_compile3.Location = New System.Drawing.Point(188, 12)
        Me.Panel_compile3.Name = "Panel_compile3"
        Me.HelpProvider1.SetShowHelp(Me.Panel_compile3, True)
        Me.Panel_compile3.Size = New System.Drawing.Size(396, 316)
        Me.Panel_compile3.TabIndex = 11
        '
        'CheckBox21
        '
        Me.CheckBox21.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckBox21.Location = New System.Drawing.Point(8, 12)
        Me.CheckBox21.Name = "CheckBox21"
        Me.CheckBox21.Size = New System.Drawing.Size(360, 40)
        Me.CheckBox21.TabIndex = 0
        Me.CheckBox21.Text = "Generate IntelliSense Quick Info and description in Object Browser"
        Me.CheckBox21.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ToolTip1.SetToolTip(Me.CheckBox21, "Generates special XML file which allows automatic displaying of member descriptio" & _
                "n using IntelliSense or Object Browser")
        '
        'CheckBox20
        '
        Me.CheckBox20.Location = New System.Drawing.Point(8, 52)
        Me.CheckBox20.Name = "CheckBox20"
        Me.CheckBox20.Size = New System.Drawing.Size(256, 16)
        Me.CheckBox20.TabIndex = 1
        Me.CheckBox20.Text = "Assign Context-help Topics"
        Me.CheckBox20.Visible = False
        '
        'Panel_editor1
        '
        Me.Panel_editor1.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox39, Me.NumericUpDown1, Me.Label30, Me.CheckBox38})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_editor1, "comEditorOptions.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_editor1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_editor1.Location = New System.Drawing.Point(188, 12)
        Me.Panel_editor1.Name = "Panel_editor1"
        Me.HelpProvider1.SetShowHelp(Me.Panel_editor1, True)
        Me.Panel_editor1.Size = New System.Drawing.Size(396, 316)
        Me.Panel_editor1.TabIndex = 12
        '
        'CheckBox39
        '
        Me.CheckBox39.Location = New System.Drawing.Point(12, 68)
        Me.CheckBox39.Name = "CheckBox39"
        Me.CheckBox39.Size = New System.Drawing.Size(332, 36)
        Me.CheckBox39.TabIndex = 3
        Me.CheckBox39.Text = "Show $EOL$ as new line. Write new line as $EOL$."
        Me.ToolTip1.SetToolTip(Me.CheckBox39, "Show $EOL$ in comments as new line in Comment editor. Write new line from Comment" & _
                " editor as $EOL$ in comments. New lines in comments are ignored.")
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(164, 36)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {80, 0, 0, 0})
        Me.NumericUpDown1.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(44, 20)
        Me.NumericUpDown1.TabIndex = 2
        Me.NumericUpDown1.Value = New Decimal(New Integer() {55, 0, 0, 0})
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(28, 40)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(140, 16)
        Me.Label30.TabIndex = 1
        Me.Label30.Text = "Line length (in characters):"
        '
        'CheckBox38
        '
        Me.CheckBox38.Location = New System.Drawing.Point(12, 12)
        Me.CheckBox38.Name = "CheckBox38"
        Me.CheckBox38.Size = New System.Drawing.Size(284, 16)
        Me.CheckBox38.TabIndex = 0
        Me.CheckBox38.Text = "Word wrap in source code comments"
        Me.ToolTip1.SetToolTip(Me.CheckBox38, "Break the comment lines in source code to the specified length")
        '
        'Panel_comment1
        '
        Me.Panel_comment1.Controls.AddRange(New System.Windows.Forms.Control() {Me.XMLprefixBox, Me.Label13, Me.Panel2, Me.Label12, Me.Panel1, Me.Label11, Me.Label10, Me.GroupBox7})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_comment1, "comment opt_1.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_comment1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_comment1.Location = New System.Drawing.Point(188, 12)
        Me.Panel_comment1.Name = "Panel_comment1"
        Me.HelpProvider1.SetShowHelp(Me.Panel_comment1, True)
        Me.Panel_comment1.Size = New System.Drawing.Size(396, 316)
        Me.Panel_comment1.TabIndex = 13
        '
        'XMLprefixBox
        '
        Me.XMLprefixBox.Location = New System.Drawing.Point(156, 188)
        Me.XMLprefixBox.Name = "XMLprefixBox"
        Me.XMLprefixBox.Size = New System.Drawing.Size(88, 20)
        Me.XMLprefixBox.TabIndex = 2
        Me.XMLprefixBox.Text = "'''"
        Me.ToolTip1.SetToolTip(Me.XMLprefixBox, "Comment prefix of XML comments, including initial apostrophe")
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(20, 192)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(136, 16)
        Me.Label13.TabIndex = 15
        Me.Label13.Text = "XML Comment line prefix:"
        '
        'Panel2
        '
        Me.Panel2.Controls.AddRange(New System.Windows.Forms.Control() {Me.RadioButton5, Me.RadioButton6})
        Me.Panel2.Location = New System.Drawing.Point(16, 136)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(372, 40)
        Me.Panel2.TabIndex = 1
        '
        'RadioButton5
        '
        Me.RadioButton5.Location = New System.Drawing.Point(16, 4)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(260, 16)
        Me.RadioButton5.TabIndex = 0
        Me.RadioButton5.Text = "VBdocman style comments"
        Me.ToolTip1.SetToolTip(Me.RadioButton5, "VBdocman generates VBdocman @-style comments")
        '
        'RadioButton6
        '
        Me.RadioButton6.Location = New System.Drawing.Point(16, 20)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(260, 16)
        Me.RadioButton6.TabIndex = 1
        Me.RadioButton6.Text = "XML comments"
        Me.ToolTip1.SetToolTip(Me.RadioButton6, "VBdocman generates XML comments")
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(20, 120)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(360, 16)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "VBdocman produces (through Comment Editor or pop-up menu):"
        '
        'Panel1
        '
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.RadioButton4, Me.RadioButton3, Me.RadioButton2, Me.RadioButton1})
        Me.Panel1.Location = New System.Drawing.Point(16, 40)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(372, 72)
        Me.Panel1.TabIndex = 0
        '
        'RadioButton4
        '
        Me.RadioButton4.Location = New System.Drawing.Point(16, 20)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(260, 16)
        Me.RadioButton4.TabIndex = 1
        Me.RadioButton4.Text = "VBdocman style comments"
        Me.ToolTip1.SetToolTip(Me.RadioButton4, "VBdocman recognizes only VBdocman @-style comments")
        '
        'RadioButton3
        '
        Me.RadioButton3.Location = New System.Drawing.Point(16, 36)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(260, 16)
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "XML comments"
        Me.ToolTip1.SetToolTip(Me.RadioButton3, "VBdocman recognizes only XML comments")
        '
        'RadioButton2
        '
        Me.RadioButton2.Location = New System.Drawing.Point(16, 52)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(260, 16)
        Me.RadioButton2.TabIndex = 3
        Me.RadioButton2.Text = "Both types of comments"
        Me.ToolTip1.SetToolTip(Me.RadioButton2, "VBdocman recognizes both VBdocman @-style and XML comments")
        '
        'RadioButton1
        '
        Me.RadioButton1.Location = New System.Drawing.Point(16, 4)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(260, 16)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.Text = "None comments"
        Me.ToolTip1.SetToolTip(Me.RadioButton1, "VBdocman ignores all comments")
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(20, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(256, 16)
        Me.Label11.TabIndex = 11
        Me.Label11.Text = "VBdocman recognizes:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 4)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(161, 13)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "VBdocman Comments Settings"
        '
        'GroupBox7
        '
        Me.GroupBox7.Location = New System.Drawing.Point(40, 8)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox7.TabIndex = 9
        Me.GroupBox7.TabStop = False
        '
        'Panel_comment2
        '
        Me.Panel_comment2.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox41, Me.CheckBox40, Me.CheckBox32, Me.CheckBox31, Me.CheckBox30, Me.CheckBox29, Me.CheckBox28, Me.CheckBox27, Me.CheckBox26, Me.CheckBox25, Me.CheckBox24, Me.CheckBox23, Me.Label9})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_comment2, "comment opt_2.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_comment2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_comment2.Location = New System.Drawing.Point(188, 12)
        Me.Panel_comment2.Name = "Panel_comment2"
        Me.HelpProvider1.SetShowHelp(Me.Panel_comment2, True)
        Me.Panel_comment2.Size = New System.Drawing.Size(396, 316)
        Me.Panel_comment2.TabIndex = 14
        '
        'CheckBox41
        '
        Me.CheckBox41.Location = New System.Drawing.Point(12, 168)
        Me.CheckBox41.Name = "CheckBox41"
        Me.CheckBox41.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox41.TabIndex = 5
        Me.CheckBox41.Text = "@exception / <exception>"
        Me.ToolTip1.SetToolTip(Me.CheckBox41, "Add exception that can be thrown")
        '
        'CheckBox40
        '
        Me.CheckBox40.Location = New System.Drawing.Point(12, 148)
        Me.CheckBox40.Name = "CheckBox40"
        Me.CheckBox40.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox40.TabIndex = 4
        Me.CheckBox40.Text = "@example / <example>"
        Me.ToolTip1.SetToolTip(Me.CheckBox40, "Add example")
        '
        'CheckBox32
        '
        Me.CheckBox32.Location = New System.Drawing.Point(12, 88)
        Me.CheckBox32.Name = "CheckBox32"
        Me.CheckBox32.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox32.TabIndex = 1
        Me.CheckBox32.Text = "@return / <returns>"
        Me.ToolTip1.SetToolTip(Me.CheckBox32, "Add description of return value")
        '
        'CheckBox31
        '
        Me.CheckBox31.Location = New System.Drawing.Point(12, 108)
        Me.CheckBox31.Name = "CheckBox31"
        Me.CheckBox31.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox31.TabIndex = 2
        Me.CheckBox31.Text = "@rem / <remarks>"
        Me.ToolTip1.SetToolTip(Me.CheckBox31, "Add remarks")
        '
        'CheckBox30
        '
        Me.CheckBox30.Location = New System.Drawing.Point(12, 128)
        Me.CheckBox30.Name = "CheckBox30"
        Me.CheckBox30.Size = New System.Drawing.Size(360, 16)
        Me.CheckBox30.TabIndex = 3
        Me.CheckBox30.Text = "@see / <seealso>   - with automatically found interesting links"
        Me.ToolTip1.SetToolTip(Me.CheckBox30, "Add interesting links in ""See Also"" list")
        '
        'CheckBox29
        '
        Me.CheckBox29.Location = New System.Drawing.Point(12, 188)
        Me.CheckBox29.Name = "CheckBox29"
        Me.CheckBox29.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox29.TabIndex = 6
        Me.CheckBox29.Text = "@same / <same>"
        Me.ToolTip1.SetToolTip(Me.CheckBox29, "The comment is the same as of another specified object")
        '
        'CheckBox28
        '
        Me.CheckBox28.Location = New System.Drawing.Point(12, 208)
        Me.CheckBox28.Name = "CheckBox28"
        Me.CheckBox28.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox28.TabIndex = 7
        Me.CheckBox28.Text = "@author / <author>"
        Me.ToolTip1.SetToolTip(Me.CheckBox28, "Add author name")
        '
        'CheckBox27
        '
        Me.CheckBox27.Location = New System.Drawing.Point(12, 228)
        Me.CheckBox27.Name = "CheckBox27"
        Me.CheckBox27.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox27.TabIndex = 8
        Me.CheckBox27.Text = "@revision / <revision>"
        Me.ToolTip1.SetToolTip(Me.CheckBox27, "Last revision")
        '
        'CheckBox26
        '
        Me.CheckBox26.Location = New System.Drawing.Point(12, 248)
        Me.CheckBox26.Name = "CheckBox26"
        Me.CheckBox26.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox26.TabIndex = 9
        Me.CheckBox26.Text = "@version / <version>"
        Me.ToolTip1.SetToolTip(Me.CheckBox26, "Version number")
        '
        'CheckBox25
        '
        Me.CheckBox25.Location = New System.Drawing.Point(12, 268)
        Me.CheckBox25.Name = "CheckBox25"
        Me.CheckBox25.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox25.TabIndex = 10
        Me.CheckBox25.Text = "@includesource / <includesource>"
        Me.ToolTip1.SetToolTip(Me.CheckBox25, "Whether source code should be included")
        '
        'CheckBox24
        '
        Me.CheckBox24.Location = New System.Drawing.Point(12, 300)
        Me.CheckBox24.Name = "CheckBox24"
        Me.CheckBox24.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox24.TabIndex = 11
        Me.CheckBox24.Text = "Description, if any"
        Me.CheckBox24.Visible = False
        '
        'CheckBox23
        '
        Me.CheckBox23.Location = New System.Drawing.Point(12, 68)
        Me.CheckBox23.Name = "CheckBox23"
        Me.CheckBox23.Size = New System.Drawing.Size(236, 16)
        Me.CheckBox23.TabIndex = 0
        Me.CheckBox23.Text = "@param / <param>"
        Me.ToolTip1.SetToolTip(Me.CheckBox23, "Add parameters description")
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(4, 4)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(388, 56)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Select the fields or tags that will be automatically added to comment when using " & _
            """Add VBdocman comment"" command from pop-up menu. Some tags are only used where " & _
            "applicable."
        '
        'Panel_comment3
        '
        Me.Panel_comment3.Controls.AddRange(New System.Windows.Forms.Control() {Me.GroupBox12, Me.GroupBox11, Me.GroupBox10, Me.GroupBox9, Me.Panel7, Me.Panel6, Me.Panel5, Me.Panel4, Me.Panel3, Me.Label14, Me.GroupBox8})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_comment3, "comment opt_3.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_comment3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_comment3.Location = New System.Drawing.Point(188, 12)
        Me.Panel_comment3.Name = "Panel_comment3"
        Me.HelpProvider1.SetShowHelp(Me.Panel_comment3, True)
        Me.Panel_comment3.Size = New System.Drawing.Size(396, 316)
        Me.Panel_comment3.TabIndex = 15
        '
        'GroupBox12
        '
        Me.GroupBox12.Location = New System.Drawing.Point(20, 255)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox12.TabIndex = 19
        Me.GroupBox12.TabStop = False
        '
        'GroupBox11
        '
        Me.GroupBox11.Location = New System.Drawing.Point(20, 194)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox11.TabIndex = 18
        Me.GroupBox11.TabStop = False
        '
        'GroupBox10
        '
        Me.GroupBox10.Location = New System.Drawing.Point(20, 133)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox10.TabIndex = 17
        Me.GroupBox10.TabStop = False
        '
        'GroupBox9
        '
        Me.GroupBox9.Location = New System.Drawing.Point(20, 72)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox9.TabIndex = 16
        Me.GroupBox9.TabStop = False
        '
        'Panel7
        '
        Me.Panel7.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox37, Me.TextBox10, Me.Label27, Me.TextBox11, Me.Label28, Me.TextBox12, Me.Label29})
        Me.Panel7.Location = New System.Drawing.Point(8, 264)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(380, 48)
        Me.Panel7.TabIndex = 4
        '
        'CheckBox37
        '
        Me.CheckBox37.Location = New System.Drawing.Point(24, 28)
        Me.CheckBox37.Name = "CheckBox37"
        Me.CheckBox37.Size = New System.Drawing.Size(124, 16)
        Me.CheckBox37.TabIndex = 1
        Me.CheckBox37.Text = "Add automatically"
        Me.ToolTip1.SetToolTip(Me.CheckBox37, "Add this tag automatically")
        '
        'TextBox10
        '
        Me.TextBox10.Location = New System.Drawing.Point(232, 24)
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New System.Drawing.Size(144, 20)
        Me.TextBox10.TabIndex = 3
        Me.TextBox10.Text = ""
        Me.ToolTip1.SetToolTip(Me.TextBox10, "Text that automatically appears as tag value")
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(160, 28)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(72, 16)
        Me.Label27.TabIndex = 4
        Me.Label27.Text = "Default text:"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New System.Drawing.Point(196, 0)
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(180, 20)
        Me.TextBox11.TabIndex = 2
        Me.TextBox11.Text = ""
        Me.ToolTip1.SetToolTip(Me.TextBox11, "Label in documentation used for this tag")
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(160, 4)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(60, 16)
        Me.Label28.TabIndex = 2
        Me.Label28.Text = "Label:"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New System.Drawing.Point(36, 0)
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New System.Drawing.Size(112, 20)
        Me.TextBox12.TabIndex = 0
        Me.TextBox12.Text = "user1"
        Me.ToolTip1.SetToolTip(Me.TextBox12, "User defined name of the tag")
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(20, 4)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(20, 16)
        Me.Label29.TabIndex = 0
        Me.Label29.Text = "@"
        '
        'Panel6
        '
        Me.Panel6.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox36, Me.TextBox7, Me.Label24, Me.TextBox8, Me.Label25, Me.TextBox9, Me.Label26})
        Me.Panel6.Location = New System.Drawing.Point(8, 203)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(380, 48)
        Me.Panel6.TabIndex = 3
        '
        'CheckBox36
        '
        Me.CheckBox36.Location = New System.Drawing.Point(24, 28)
        Me.CheckBox36.Name = "CheckBox36"
        Me.CheckBox36.Size = New System.Drawing.Size(124, 16)
        Me.CheckBox36.TabIndex = 1
        Me.CheckBox36.Text = "Add automatically"
        Me.ToolTip1.SetToolTip(Me.CheckBox36, "Add this tag automatically")
        '
        'TextBox7
        '
        Me.TextBox7.Location = New System.Drawing.Point(232, 24)
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New System.Drawing.Size(144, 20)
        Me.TextBox7.TabIndex = 3
        Me.TextBox7.Text = ""
        Me.ToolTip1.SetToolTip(Me.TextBox7, "Text that automatically appears as tag value")
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(160, 28)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(72, 16)
        Me.Label24.TabIndex = 4
        Me.Label24.Text = "Default text:"
        '
        'TextBox8
        '
        Me.TextBox8.Location = New System.Drawing.Point(196, 0)
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New System.Drawing.Size(180, 20)
        Me.TextBox8.TabIndex = 2
        Me.TextBox8.Text = ""
        Me.ToolTip1.SetToolTip(Me.TextBox8, "Label in documentation used for this tag")
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(160, 4)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(60, 16)
        Me.Label25.TabIndex = 2
        Me.Label25.Text = "Label:"
        '
        'TextBox9
        '
        Me.TextBox9.Location = New System.Drawing.Point(36, 0)
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New System.Drawing.Size(112, 20)
        Me.TextBox9.TabIndex = 0
        Me.TextBox9.Text = "user1"
        Me.ToolTip1.SetToolTip(Me.TextBox9, "User defined name of the tag")
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(20, 4)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(20, 16)
        Me.Label26.TabIndex = 0
        Me.Label26.Text = "@"
        '
        'Panel5
        '
        Me.Panel5.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox35, Me.TextBox4, Me.Label21, Me.TextBox5, Me.Label22, Me.TextBox6, Me.Label23})
        Me.Panel5.Location = New System.Drawing.Point(8, 142)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(380, 48)
        Me.Panel5.TabIndex = 2
        '
        'CheckBox35
        '
        Me.CheckBox35.Location = New System.Drawing.Point(24, 28)
        Me.CheckBox35.Name = "CheckBox35"
        Me.CheckBox35.Size = New System.Drawing.Size(124, 16)
        Me.CheckBox35.TabIndex = 1
        Me.CheckBox35.Text = "Add automatically"
        Me.ToolTip1.SetToolTip(Me.CheckBox35, "Add this tag automatically")
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(232, 24)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(144, 20)
        Me.TextBox4.TabIndex = 3
        Me.TextBox4.Text = ""
        Me.ToolTip1.SetToolTip(Me.TextBox4, "Text that automatically appears as tag value")
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(160, 28)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(72, 16)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "Default text:"
        '
        'TextBox5
        '
        Me.TextBox5.Location = New System.Drawing.Point(196, 0)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(180, 20)
        Me.TextBox5.TabIndex = 2
        Me.TextBox5.Text = ""
        Me.ToolTip1.SetToolTip(Me.TextBox5, "Label in documentation used for this tag")
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(160, 4)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(60, 16)
        Me.Label22.TabIndex = 2
        Me.Label22.Text = "Label:"
        '
        'TextBox6
        '
        Me.TextBox6.Location = New System.Drawing.Point(36, 0)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(112, 20)
        Me.TextBox6.TabIndex = 0
        Me.TextBox6.Text = "user1"
        Me.ToolTip1.SetToolTip(Me.TextBox6, "User defined name of the tag")
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(20, 4)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(20, 16)
        Me.Label23.TabIndex = 0
        Me.Label23.Text = "@"
        '
        'Panel4
        '
        Me.Panel4.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox34, Me.TextBox1, Me.Label18, Me.TextBox2, Me.Label19, Me.TextBox3, Me.Label20})
        Me.Panel4.Location = New System.Drawing.Point(8, 81)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(380, 48)
        Me.Panel4.TabIndex = 1
        '
        'CheckBox34
        '
        Me.CheckBox34.Location = New System.Drawing.Point(24, 28)
        Me.CheckBox34.Name = "CheckBox34"
        Me.CheckBox34.Size = New System.Drawing.Size(124, 16)
        Me.CheckBox34.TabIndex = 1
        Me.CheckBox34.Text = "Add automatically"
        Me.ToolTip1.SetToolTip(Me.CheckBox34, "Add this tag automatically")
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(232, 24)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(144, 20)
        Me.TextBox1.TabIndex = 3
        Me.TextBox1.Text = ""
        Me.ToolTip1.SetToolTip(Me.TextBox1, "Text that automatically appears as tag value")
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(160, 28)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(72, 16)
        Me.Label18.TabIndex = 4
        Me.Label18.Text = "Default text:"
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(196, 0)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(180, 20)
        Me.TextBox2.TabIndex = 2
        Me.TextBox2.Text = ""
        Me.ToolTip1.SetToolTip(Me.TextBox2, "Label in documentation used for this tag")
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(160, 4)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(60, 16)
        Me.Label19.TabIndex = 2
        Me.Label19.Text = "Label:"
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(36, 0)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(112, 20)
        Me.TextBox3.TabIndex = 0
        Me.TextBox3.Text = "user1"
        Me.ToolTip1.SetToolTip(Me.TextBox3, "User defined name of the tag")
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(20, 4)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(20, 16)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "@"
        '
        'Panel3
        '
        Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox33, Me.User1textBox, Me.Label17, Me.User1LabelBox, Me.Label16, Me.User1NameBox, Me.Label15})
        Me.Panel3.Location = New System.Drawing.Point(8, 20)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(380, 48)
        Me.Panel3.TabIndex = 0
        '
        'CheckBox33
        '
        Me.CheckBox33.Location = New System.Drawing.Point(24, 28)
        Me.CheckBox33.Name = "CheckBox33"
        Me.CheckBox33.Size = New System.Drawing.Size(124, 16)
        Me.CheckBox33.TabIndex = 1
        Me.CheckBox33.Text = "Add automatically"
        Me.ToolTip1.SetToolTip(Me.CheckBox33, "Add this tag automatically")
        '
        'User1textBox
        '
        Me.User1textBox.Location = New System.Drawing.Point(232, 24)
        Me.User1textBox.Name = "User1textBox"
        Me.User1textBox.Size = New System.Drawing.Size(144, 20)
        Me.User1textBox.TabIndex = 3
        Me.User1textBox.Text = ""
        Me.ToolTip1.SetToolTip(Me.User1textBox, "Text that automatically appears as tag value")
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(160, 28)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(72, 16)
        Me.Label17.TabIndex = 4
        Me.Label17.Text = "Default text:"
        '
        'User1LabelBox
        '
        Me.User1LabelBox.Location = New System.Drawing.Point(196, 0)
        Me.User1LabelBox.Name = "User1LabelBox"
        Me.User1LabelBox.Size = New System.Drawing.Size(180, 20)
        Me.User1LabelBox.TabIndex = 2
        Me.User1LabelBox.Text = ""
        Me.ToolTip1.SetToolTip(Me.User1LabelBox, "Label in documentation used for this tag")
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(160, 4)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(60, 16)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Label:"
        '
        'User1NameBox
        '
        Me.User1NameBox.Location = New System.Drawing.Point(36, 0)
        Me.User1NameBox.Name = "User1NameBox"
        Me.User1NameBox.Size = New System.Drawing.Size(112, 20)
        Me.User1NameBox.TabIndex = 0
        Me.User1NameBox.Text = "user1"
        Me.ToolTip1.SetToolTip(Me.User1NameBox, "User defined name of the tag")
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(20, 4)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(20, 16)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "@"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(8, 4)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 13)
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "User Tags"
        '
        'GroupBox8
        '
        Me.GroupBox8.Location = New System.Drawing.Point(40, 8)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox8.TabIndex = 9
        Me.GroupBox8.TabStop = False
        '
        'Panel_misc1
        '
        Me.Panel_misc1.Controls.AddRange(New System.Windows.Forms.Control() {Me.FooterBox, Me.Label47, Me.TitlePageBox, Me.Label31})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_misc1, "miscellanous opt_1.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_misc1, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_misc1.Location = New System.Drawing.Point(188, 12)
        Me.Panel_misc1.Name = "Panel_misc1"
        Me.HelpProvider1.SetShowHelp(Me.Panel_misc1, True)
        Me.Panel_misc1.Size = New System.Drawing.Size(396, 316)
        Me.Panel_misc1.TabIndex = 16
        '
        'FooterBox
        '
        Me.FooterBox.Location = New System.Drawing.Point(8, 288)
        Me.FooterBox.Name = "FooterBox"
        Me.FooterBox.Size = New System.Drawing.Size(380, 20)
        Me.FooterBox.TabIndex = 3
        Me.FooterBox.Text = ""
        Me.ToolTip1.SetToolTip(Me.FooterBox, "Text on page footer")
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(8, 272)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(236, 16)
        Me.Label47.TabIndex = 2
        Me.Label47.Text = "Page footer text:"
        '
        'TitlePageBox
        '
        Me.TitlePageBox.Location = New System.Drawing.Point(8, 20)
        Me.TitlePageBox.Multiline = True
        Me.TitlePageBox.Name = "TitlePageBox"
        Me.TitlePageBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TitlePageBox.Size = New System.Drawing.Size(380, 232)
        Me.TitlePageBox.TabIndex = 1
        Me.TitlePageBox.Text = ""
        Me.ToolTip1.SetToolTip(Me.TitlePageBox, "Title page text")
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(8, 4)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(236, 16)
        Me.Label31.TabIndex = 0
        Me.Label31.Text = "Title page text:"
        '
        'Panel_misc2
        '
        Me.Panel_misc2.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label42, Me.Label43, Me.Label44, Me.Label45, Me.Label40, Me.Label41, Me.Label34, Me.Label35, Me.Label36, Me.Label37, Me.Label38, Me.Label39, Me.Label33, Me.GroupBox14, Me.RadioButton8, Me.RadioButton7, Me.Label32, Me.GroupBox13})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_misc2, "miscellanous opt_2.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_misc2, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_misc2.Location = New System.Drawing.Point(188, 12)
        Me.Panel_misc2.Name = "Panel_misc2"
        Me.HelpProvider1.SetShowHelp(Me.Panel_misc2, True)
        Me.Panel_misc2.Size = New System.Drawing.Size(396, 316)
        Me.Panel_misc2.TabIndex = 17
        '
        'Label42
        '
        Me.Label42.BackColor = System.Drawing.SystemColors.Control
        Me.Label42.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label42.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label42.Location = New System.Drawing.Point(16, 284)
        Me.Label42.Name = "Label42"
        Me.Label42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label42.Size = New System.Drawing.Size(265, 21)
        Me.Label42.TabIndex = 26
        Me.Label42.Text = "This is an example     of current '    indent mode"
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.SystemColors.Control
        Me.Label43.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label43.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label43.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label43.Location = New System.Drawing.Point(16, 264)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(233, 17)
        Me.Label43.TabIndex = 25
        Me.Label43.Text = "How it looks in RTF and HLP:"
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.SystemColors.Control
        Me.Label44.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label44.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label44.Location = New System.Drawing.Point(16, 232)
        Me.Label44.Name = "Label44"
        Me.Label44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label44.Size = New System.Drawing.Size(265, 21)
        Me.Label44.TabIndex = 24
        Me.Label44.Text = "This is an example     of current '    indent mode"
        '
        'Label45
        '
        Me.Label45.BackColor = System.Drawing.SystemColors.Control
        Me.Label45.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label45.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label45.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label45.Location = New System.Drawing.Point(16, 212)
        Me.Label45.Name = "Label45"
        Me.Label45.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label45.Size = New System.Drawing.Size(233, 17)
        Me.Label45.TabIndex = 23
        Me.Label45.Text = "How it looks in CHM and HTML:"
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label40.Location = New System.Drawing.Point(176, 112)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(265, 80)
        Me.Label40.TabIndex = 22
        Me.Label40.Text = "This is an example     of current '    indent mode"
        '
        'Label41
        '
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label41.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label41.Location = New System.Drawing.Point(176, 92)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(253, 17)
        Me.Label41.TabIndex = 21
        Me.Label41.Text = "Output going to documentation file:"
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label34.Location = New System.Drawing.Point(16, 144)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(173, 13)
        Me.Label34.TabIndex = 20
        Me.Label34.Text = "'an example"
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label35.Location = New System.Drawing.Point(16, 176)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(173, 13)
        Me.Label35.TabIndex = 19
        Me.Label35.Text = "''    indent mode"
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.SystemColors.Control
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label36.Location = New System.Drawing.Point(16, 160)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(173, 13)
        Me.Label36.TabIndex = 18
        Me.Label36.Text = "'     of current"
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label37.Location = New System.Drawing.Point(16, 128)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(173, 13)
        Me.Label37.TabIndex = 17
        Me.Label37.Text = "'@rem This is"
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label38.Location = New System.Drawing.Point(16, 112)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(173, 13)
        Me.Label38.TabIndex = 16
        Me.Label38.Text = "'**"
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label39.Location = New System.Drawing.Point(16, 92)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(185, 17)
        Me.Label39.TabIndex = 15
        Me.Label39.Text = "Comment:"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(8, 72)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(48, 13)
        Me.Label33.TabIndex = 14
        Me.Label33.Text = "Example"
        '
        'GroupBox14
        '
        Me.GroupBox14.Location = New System.Drawing.Point(40, 76)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox14.TabIndex = 13
        Me.GroupBox14.TabStop = False
        '
        'RadioButton8
        '
        Me.RadioButton8.Location = New System.Drawing.Point(28, 44)
        Me.RadioButton8.Name = "RadioButton8"
        Me.RadioButton8.Size = New System.Drawing.Size(188, 16)
        Me.RadioButton8.TabIndex = 1
        Me.RadioButton8.Text = "Ignore indentation"
        Me.ToolTip1.SetToolTip(Me.RadioButton8, "Remove leading whitespaces or first quote in VBdocman-style comment, if any")
        '
        'RadioButton7
        '
        Me.RadioButton7.Location = New System.Drawing.Point(28, 24)
        Me.RadioButton7.Name = "RadioButton7"
        Me.RadioButton7.Size = New System.Drawing.Size(188, 16)
        Me.RadioButton7.TabIndex = 0
        Me.RadioButton7.Text = "Don't ignore indentation"
        Me.ToolTip1.SetToolTip(Me.RadioButton7, "Keep leading whitespaces of each VBdocman-style comment line")
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(8, 4)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(303, 13)
        Me.Label32.TabIndex = 10
        Me.Label32.Text = "Comment Indentation Mode for VBdocman-style Comments"
        '
        'GroupBox13
        '
        Me.GroupBox13.Location = New System.Drawing.Point(40, 8)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox13.TabIndex = 9
        Me.GroupBox13.TabStop = False
        '
        'Panel_misc3
        '
        Me.Panel_misc3.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox44, Me.RadioButton11, Me.RadioButton10, Me.RadioButton9, Me.Label46, Me.GroupBox15})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_misc3, "miscellanous opt_3.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_misc3, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_misc3.Location = New System.Drawing.Point(188, 12)
        Me.Panel_misc3.Name = "Panel_misc3"
        Me.HelpProvider1.SetShowHelp(Me.Panel_misc3, True)
        Me.Panel_misc3.Size = New System.Drawing.Size(396, 316)
        Me.Panel_misc3.TabIndex = 18
        '
        'RadioButton11
        '
        Me.RadioButton11.Location = New System.Drawing.Point(24, 68)
        Me.RadioButton11.Name = "RadioButton11"
        Me.RadioButton11.Size = New System.Drawing.Size(316, 16)
        Me.RadioButton11.TabIndex = 2
        Me.RadioButton11.Text = "According to @includesource / <includesource> tag"
        Me.ToolTip1.SetToolTip(Me.RadioButton11, "Include source code only for members with ""includesource"" yes tag")
        '
        'RadioButton10
        '
        Me.RadioButton10.Location = New System.Drawing.Point(24, 48)
        Me.RadioButton10.Name = "RadioButton10"
        Me.RadioButton10.Size = New System.Drawing.Size(240, 16)
        Me.RadioButton10.TabIndex = 1
        Me.RadioButton10.Text = "Always"
        Me.ToolTip1.SetToolTip(Me.RadioButton10, "Include source code for every member")
        '
        'RadioButton9
        '
        Me.RadioButton9.Location = New System.Drawing.Point(24, 28)
        Me.RadioButton9.Name = "RadioButton9"
        Me.RadioButton9.Size = New System.Drawing.Size(240, 16)
        Me.RadioButton9.TabIndex = 0
        Me.RadioButton9.Text = "Never"
        Me.ToolTip1.SetToolTip(Me.RadioButton9, "Don't include source code for any member")
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(8, 4)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(195, 13)
        Me.Label46.TabIndex = 12
        Me.Label46.Text = "Include source code in documentation"
        '
        'GroupBox15
        '
        Me.GroupBox15.Location = New System.Drawing.Point(40, 8)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox15.TabIndex = 11
        Me.GroupBox15.TabStop = False
        '
        'SaveDefaultsBtn
        '
        Me.HelpProvider1.SetHelpKeyword(Me.SaveDefaultsBtn, "compiling")
        Me.SaveDefaultsBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.SaveDefaultsBtn.Location = New System.Drawing.Point(352, 340)
        Me.SaveDefaultsBtn.Name = "SaveDefaultsBtn"
        Me.HelpProvider1.SetShowHelp(Me.SaveDefaultsBtn, True)
        Me.SaveDefaultsBtn.Size = New System.Drawing.Size(112, 24)
        Me.SaveDefaultsBtn.TabIndex = 5
        Me.SaveDefaultsBtn.Text = "Save As Default"
        Me.ToolTip1.SetToolTip(Me.SaveDefaultsBtn, "Save all current settings as default")
        '
        'LoadDefaultsBtn
        '
        Me.LoadDefaultsBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LoadDefaultsBtn.Location = New System.Drawing.Point(472, 340)
        Me.LoadDefaultsBtn.Name = "LoadDefaultsBtn"
        Me.LoadDefaultsBtn.Size = New System.Drawing.Size(112, 24)
        Me.LoadDefaultsBtn.TabIndex = 6
        Me.LoadDefaultsBtn.Text = "Load Default"
        Me.ToolTip1.SetToolTip(Me.LoadDefaultsBtn, "Load all default settings")
        '
        'HelpProvider1
        '
        Me.HelpProvider1.HelpNamespace = "vbdocmanNET.chm"
        '
        'Panel_misc4
        '
        Me.Panel_misc4.Controls.AddRange(New System.Windows.Forms.Control() {Me.CustVar3Box, Me.Label53, Me.CustVar2Box, Me.Label52, Me.LinkLabel1, Me.Label51, Me.CustVar1Box, Me.Label50, Me.Button2, Me.HxCompBox, Me.Label49, Me.Label48, Me.GroupBox17})
        Me.HelpProvider1.SetHelpKeyword(Me.Panel_misc4, "miscellanous opt_4.htm")
        Me.HelpProvider1.SetHelpNavigator(Me.Panel_misc4, System.Windows.Forms.HelpNavigator.Topic)
        Me.Panel_misc4.Location = New System.Drawing.Point(188, 12)
        Me.Panel_misc4.Name = "Panel_misc4"
        Me.HelpProvider1.SetShowHelp(Me.Panel_misc4, True)
        Me.Panel_misc4.Size = New System.Drawing.Size(396, 316)
        Me.Panel_misc4.TabIndex = 21
        '
        'CustVar3Box
        '
        Me.CustVar3Box.Location = New System.Drawing.Point(8, 284)
        Me.CustVar3Box.Name = "CustVar3Box"
        Me.CustVar3Box.Size = New System.Drawing.Size(382, 20)
        Me.CustVar3Box.TabIndex = 24
        Me.CustVar3Box.Text = ""
        Me.ToolTip1.SetToolTip(Me.CustVar3Box, "Custom string that can be used in templates as $CUSTOM-VAR3$ value.")
        '
        'Label53
        '
        Me.Label53.Location = New System.Drawing.Point(8, 268)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(224, 20)
        Me.Label53.TabIndex = 23
        Me.Label53.Text = "Custom variable 3 ($CUSTOM-VAR3$):"
        '
        'CustVar2Box
        '
        Me.CustVar2Box.Location = New System.Drawing.Point(8, 228)
        Me.CustVar2Box.Name = "CustVar2Box"
        Me.CustVar2Box.Size = New System.Drawing.Size(382, 20)
        Me.CustVar2Box.TabIndex = 22
        Me.CustVar2Box.Text = ""
        Me.ToolTip1.SetToolTip(Me.CustVar2Box, "Custom string that can be used in templates as $CUSTOM-VAR2$ value.")
        '
        'Label52
        '
        Me.Label52.Location = New System.Drawing.Point(8, 212)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(224, 20)
        Me.Label52.TabIndex = 21
        Me.Label52.Text = "Custom variable 2 ($CUSTOM-VAR2$):"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.Location = New System.Drawing.Point(8, 96)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(380, 36)
        Me.LinkLabel1.TabIndex = 16
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "http://msdn.microsoft.com/library/default.asp?url=/library/en-us/htmlhelp/html/hwm" & _
            "scExtendingNETHelp.asp"
        Me.ToolTip1.SetToolTip(Me.LinkLabel1, "Download VSHIK")
        '
        'Label51
        '
        Me.Label51.Location = New System.Drawing.Point(8, 68)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(380, 28)
        Me.Label51.TabIndex = 19
        Me.Label51.Text = "If you cannot find HxComp.exe, you need to install free Visual Studio .NET Help I" & _
            "ntegration Kit (VSHIK) from Microsoft:"
        '
        'CustVar1Box
        '
        Me.CustVar1Box.Location = New System.Drawing.Point(8, 172)
        Me.CustVar1Box.Name = "CustVar1Box"
        Me.CustVar1Box.Size = New System.Drawing.Size(382, 20)
        Me.CustVar1Box.TabIndex = 17
        Me.CustVar1Box.Text = ""
        Me.ToolTip1.SetToolTip(Me.CustVar1Box, "Custom string that can be used in templates as $CUSTOM-VAR1$ value.")
        '
        'Label50
        '
        Me.Label50.Location = New System.Drawing.Point(8, 156)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(224, 20)
        Me.Label50.TabIndex = 16
        Me.Label50.Text = "Custom variable 1 ($CUSTOM-VAR1$):"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(322, 40)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(66, 24)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "Browse..."
        '
        'HxCompBox
        '
        Me.HxCompBox.Location = New System.Drawing.Point(8, 44)
        Me.HxCompBox.Name = "HxCompBox"
        Me.HxCompBox.Size = New System.Drawing.Size(312, 20)
        Me.HxCompBox.TabIndex = 14
        Me.HxCompBox.Text = ""
        Me.ToolTip1.SetToolTip(Me.HxCompBox, "The path to hxcomp.exe compiler which is needed for Microsoft Help 2 documentatio" & _
                "n.")
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(8, 28)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(314, 20)
        Me.Label49.TabIndex = 13
        Me.Label49.Text = "Path to HxComp.exe:"
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(8, 4)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(116, 13)
        Me.Label48.TabIndex = 12
        Me.Label48.Text = "Environment variables"
        '
        'GroupBox17
        '
        Me.GroupBox17.Location = New System.Drawing.Point(40, 8)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(380, 4)
        Me.GroupBox17.TabIndex = 11
        Me.GroupBox17.TabStop = False
        '
        'RegisterBtn
        '
        Me.RegisterBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RegisterBtn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.RegisterBtn.Location = New System.Drawing.Point(352, 392)
        Me.RegisterBtn.Name = "RegisterBtn"
        Me.RegisterBtn.Size = New System.Drawing.Size(152, 24)
        Me.RegisterBtn.TabIndex = 20
        Me.RegisterBtn.Text = "   REGISTRATION..."
        Me.ToolTip1.SetToolTip(Me.RegisterBtn, "Enter registration code. You can buy VBdocman .NET and obtain registration code h" & _
                "ere as well.")
        Me.RegisterBtn.Visible = False
        '
        'Button1
        '
        Me.Button1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Button1.Location = New System.Drawing.Point(512, 392)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 24)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "   About..."
        '
        'OpenFileDialog1
        '
        '
        'CheckBox44
        '
        Me.CheckBox44.Location = New System.Drawing.Point(24, 112)
        Me.CheckBox44.Name = "CheckBox44"
        Me.CheckBox44.Size = New System.Drawing.Size(352, 24)
        Me.CheckBox44.TabIndex = 14
        Me.CheckBox44.Text = "Remove line continuations from source code and join split lines"
        Me.ToolTip1.SetToolTip(Me.CheckBox44, "Makes one line from all broken lines in source code in resulting documentation")
        '
        'frmAddIn
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(598, 459)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.Panel_misc3, Me.Panel_misc2, Me.Panel_misc1, Me.Panel_misc4, Me.Panel_output1, Me.Panel_compile1, Me.Panel_compile3, Me.RegisterBtn, Me.Button1, Me.Panel_comment2, Me.Panel_editor1, Me.Panel_compile2, Me.Panel_comment1, Me.Panel_comment3, Me.LoadDefaultsBtn, Me.SaveDefaultsBtn, Me.CompileSoluButton, Me.CompileButton, Me.NavTree, Me.Label1, Me.GroupBox1, Me.cmdHelp, Me.cmdCancel, Me.cmdOK})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.HelpProvider1.SetHelpKeyword(Me, "setting up.htm")
        Me.HelpProvider1.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddIn"
        Me.HelpProvider1.SetShowHelp(Me, True)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VBdocman .NET"
        Me.Panel_compile1.ResumeLayout(False)
        Me.Panel_compile2.ResumeLayout(False)
        Me.Panel_output1.ResumeLayout(False)
        Me.Panel_compile3.ResumeLayout(False)
        Me.Panel_editor1.ResumeLayout(False)
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_comment1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel_comment2.ResumeLayout(False)
        Me.Panel_comment3.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel_misc1.ResumeLayout(False)
        Me.Panel_misc2.ResumeLayout(False)
        Me.Panel_misc3.ResumeLayout(False)
        Me.Panel_misc4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region

End Class
