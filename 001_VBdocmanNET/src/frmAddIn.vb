' Declares the state of a Windows Forms dialog: its controls held in WithEvents fields, a DTE
' automation reference, a Connect reference, and private option fields grouped by prefix. No
' method is declared here, so every field keeps its default until code assigns it: False for each
' Boolean, 0 for each Integer, and Nothing for each String, Collection or object reference.
' WithEvents lets any method of this class subscribe to a control's events with a Handles clause.
' Reassigning such a field moves those subscriptions to the new object.
Imports EnvDTE
Imports System.Resources
Imports System.Reflection
Imports System.Windows.Forms
Imports System.ComponentModel

Partial Public Class frmAddIn
    Inherits System.Windows.Forms.Form

    'Component declarations
    Friend WithEvents Label23 As System.Windows.Forms.Label
    ''' <summary>
    ''' Friend access makes each control field reachable from any code in the same assembly, not
    ''' only from this form. Each one stays Nothing until a control instance is created and assigned
    ''' to it.
    ''' </summary>
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox35 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox34 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents User1textBox As System.Windows.Forms.TextBox
    Friend WithEvents User1LabelBox As System.Windows.Forms.TextBox
    Friend WithEvents User1NameBox As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox33 As System.Windows.Forms.CheckBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents XMLprefixBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Radio buttons exclude each other only within the same parent container, so which of these
    ''' buttons can be checked together depends on the panel or group box each is added to.
    ''' </summary>
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox32 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox31 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox30 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox29 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox28 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox27 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox26 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox25 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox24 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox23 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox21 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox20 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents DeselectAllBtn As System.Windows.Forms.Button
    Friend WithEvents CheckBox44 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' An OpenFileDialog is a component, not a control: it appears only when ShowDialog is called,
    ''' and its FileName is meaningful after that call returns DialogResult.OK.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label53 As System.Windows.Forms.Label
    Friend WithEvents CustVar3Box As System.Windows.Forms.TextBox
    ''' <summary>
    ''' HelpProvider and ToolTip are extender providers that attach help and tooltip text to other
    ''' controls given to them. They are never placed on the form's surface themselves.
    ''' </summary>
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents Label52 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CustVar2Box As System.Windows.Forms.TextBox
    Friend WithEvents CustVar1Box As System.Windows.Forms.TextBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents HxCompBox As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A LinkLabel reports clicks through its LinkClicked event, which a Handles clause on this
    ''' WithEvents field can receive.
    ''' </summary>
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents GroupBox17 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Panel_misc4 As System.Windows.Forms.Panel
    Friend WithEvents RegisterBtn As System.Windows.Forms.Button
    Friend WithEvents FooterBox As System.Windows.Forms.TextBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents CheckBox43 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox16 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox42 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox41 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox40 As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButton11 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton10 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton9 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox36 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox7 As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents TextBox9 As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents CheckBox37 As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox10 As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents TextBox11 As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents TextBox12 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox10 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox11 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox12 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox38 As System.Windows.Forms.CheckBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' NumericUpDown keeps a Decimal Value clamped between its Minimum and Maximum, so storing it
    ''' in an Integer field needs an explicit conversion.
    ''' </summary>
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents CheckBox39 As System.Windows.Forms.CheckBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents TitlePageBox As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox13 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton8 As System.Windows.Forms.RadioButton
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents GroupBox14 As System.Windows.Forms.GroupBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label

    '-----------------------------------------------------------------------------
    'Component declarations
    '-----------------------------------------------------------------------------
    Private components As System.ComponentModel.IContainer

    '-----------------------------------------------------------------------------
    'private Declarations
    '-----------------------------------------------------------------------------
    '------------------------------------------------------------
    'Public refernce to the VB instance (from the main module)
    '------------------------------------------------------------
    Public VBInstance As DTE
    ''' <summary>
    ''' The field is Public and shares its type's name. Inside this class the bare name connect
    ''' refers to the field, which is Nothing until some code assigns it.
    ''' </summary>
    Public connect As Connect

    '------------------------------------------------------------
    'Private Declarations
    '------------------------------------------------------------

    Dim taddSee, taddParam, taddReturn, taddDescription, taddRem, taddExample As Boolean
    ''' <summary>
    ''' A Dim at class level declares a Private instance field, so this flag is invisible outside
    ''' the class and starts as False.
    ''' </summary>
    Dim taddException As Boolean

    ''' <summary>
    ''' In VB.NET a single As clause after a list of names gives every name in the list that type,
    ''' so all five here are Boolean rather than Object.
    ''' </summary>
    Dim taddSame, taddAuthor, taddRevision, taddVersion, taddIncludeSource As Boolean
    ''' <summary>
    ''' The numbered user fields are declared as five parallel sets sharing the digits 1 to 5. Code
    ''' that handles one set through its flag, name, default and label fields touches four separate
    ''' lines.
    ''' </summary>
    Dim taddUser1, taddUser2, taddUser3, taddUser4, taddUser5 As Boolean
    ''' <summary>
    ''' These strings start as Nothing. VB's = operator treats Nothing and an empty string as equal,
    ''' but calling a member such as Length on Nothing raises NullReferenceException.
    ''' </summary>
    Dim tuser1Name, tuser2Name, tuser3Name, tuser4Name, tuser5Name As String
    Dim tuser1Default, tuser2Default, tuser3Default, tuser4Default, tuser5Default As String
    Dim tuser1Label, tuser2Label, tuser3Label, tuser4Label, tuser5Label As String

    ''' <summary>
    ''' This one Dim declares eighteen Boolean fields, all False until set.
    ''' </summary>
    Dim tcomNonCommented, tcomPublic, tcomPrivate, tcomFriend, tcomProtectedFriend, tcomProtected, tcomEvent, tcomMethod, tcomStdModule, tcomObject, tcomForm, tcomProperty, tcomVariable, tcomConstant, tcomEnumeration, tcomStructure, tcomDelegate, tcomInterface As Boolean
    Dim tcomAttribute, tcomEventDecl, tcomDeclare As Boolean
    ''' <summary>
    ''' This is a Microsoft.VisualBasic.Collection, indexed from 1 and able to hold items of mixed
    ''' types. Declaring it does not create it, so it stays Nothing until assigned.
    ''' </summary>
    Dim tcomModules As Collection
    Dim tcomContextID, tcomWriteDescription As Boolean
    ''' <summary>
    ''' Unlike their neighbours, these two fields are Public, so any code holding a reference to the
    ''' form can read or set them directly.
    ''' </summary>
    Public tshowFormsSeparate, tshowInherited As Boolean
    ''' <summary>
    ''' These are Integers rather than Booleans, so each can carry more than two states. All start
    ''' at 0.
    ''' </summary>
    Dim tindentMode, tinsertSourceGlobal, tunbreakSourceLines As Integer
    Dim ttitlePageText, tpageFooterText As String

    ''' <summary>
    ''' Both use the commentStyle type declared in Globals and start at that type's default value.
    ''' </summary>
    Dim tcommentStyleRecognize, tcommentStyleProduce As Globals.commentStyle
    Dim txmlCommentLinePrefix As String

    ''' <summary>
    ''' These path and text fields also start as Nothing, so code that joins them into a path or
    ''' calls string members on them depends on an earlier assignment.
    ''' </summary>
    Dim thxcompPath As String
    Dim tcustomVar1, tcustomVar2, tcustomVar3 As String
    Dim twordWrapLength As Integer
    Dim tautoInsertEOL As Integer
    Dim toutputPath As String
    Dim ttemplatePath As String
    Dim ttemplateFolder As String

    ''' <summary>
    ''' These fields persist across separate event-handler calls, unlike locals declared inside a
    ''' handler. They start as False and 0.
    ''' </summary>
    Dim ignoreCollapseExpand As Boolean
    Dim treeNodeAlreadySelected As Boolean
    Dim lastTreeX, lastTreeY As Integer

    ''' <summary>
    ''' This is an instance field rather than Shared, so every new form instance begins with it
    ''' False.
    ''' </summary>
    Dim templateFolderChanged As Boolean

    ''' <summary>
    ''' Const values are substituted at each use when compiled and are Private to this class.
    ''' Changing 10 or 500 therefore takes effect only after a rebuild.
    ''' </summary>
    Private Const MIN_LENGTH As Integer = 10
    Private Const MAX_LENGTH As Integer = 500

End Class
