' Runs the add-in's options dialog, where a navigation tree chooses the visible settings panel and
' buttons save settings, load or save defaults, register, or start a compile. Settings pass
' through three layers: the shared setting variables, the t-prefixed working copies that
' fillValues fills, and the form controls that updateControls sets from those copies.
' acceptChanges copies the controls, and some working copies, back into the shared variables, and
' every save path calls it before Settings.saveSettings or saveSettingsAsDefault. The tree
' handlers coordinate through the shared fields treeNodeAlreadySelected, ignoreCollapseExpand,
' lastTreeX and lastTreeY.
Imports EnvDTE
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class frmAddIn

    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Resets the icons of the whole tree by calling initSubTree on each root node, which recurses
    ''' through its branch.
    ''' </summary>
    Private Sub initNavTree()
        Dim node As TreeNode
        For Each node In NavTree.Nodes
            initSubTree(node)
        Next
    End Sub

    ''' <summary>
    ''' Gives every node with at least one descendant icon 0 for both states, and every leaf icon 3
    ''' when unselected and icon 2 when selected, then recurses into each child.
    ''' </summary>
    Private Sub initSubTree(ByVal node As TreeNode)

        If (node.GetNodeCount(True) > 0) Then
            node.ImageIndex = 0
            node.SelectedImageIndex = 0
        Else
            node.ImageIndex = 3
            node.SelectedImageIndex = 2
        End If


        Dim subNode As TreeNode

        For Each subNode In node.Nodes
            initSubTree(subNode)
        Next
    End Sub


    ''' <summary>
    ''' Leaves open only the chain of nodes from the given node up to the root. Everything is
    ''' collapsed and the icons are reset, then the loop climbs through Parent until it reaches
    ''' Nothing and expands each ancestor that has children. ignoreCollapseExpand stays True only
    ''' while these programmatic collapses and expansions happen.
    ''' </summary>
    Private Sub ExpandOnlyOneTreeNode(ByVal node As TreeNode)
        ignoreCollapseExpand = True

        NavTree.CollapseAll()

        initNavTree()

        Do Until IsNothing(node)
            If Not (IsNothing(node.FirstNode)) Then
                node.Expand()
            End If
            node = node.Parent()
        Loop
        ignoreCollapseExpand = False
    End Sub

    ''' <summary>
    ''' Hides all twelve panels first, so that at most one is visible afterwards; a path that
    ''' matches no case, such as a top-level node, leaves every panel hidden.
    ''' </summary>
    Private Sub showOptionsPage(ByVal node As TreeNode)
        Panel_comment1.Visible = False
        Panel_comment2.Visible = False
        Panel_comment3.Visible = False
        Panel_compile1.Visible = False
        Panel_compile2.Visible = False
        Panel_compile3.Visible = False
        Panel_editor1.Visible = False
        Panel_misc1.Visible = False
        Panel_misc2.Visible = False
        Panel_misc3.Visible = False
        Panel_misc4.Visible = False
        Panel_output1.Visible = False

        ' The case strings must match the node texts exactly, including spelling; with the default
        ' backslash separator the first case is "Compile\Members".
        Dim pathSep As String = NavTree.PathSeparator()
        Select Case node.FullPath()
            Case ("Compile" + pathSep + "Members")
                Panel_compile1.Visible = True
                ' Copies the help keyword of the shown panel onto the tree, so help asked for on
                ' the tree opens the topic of the current page.
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_compile1))

            Case ("Compile" + pathSep + "Files")
                Panel_compile2.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_compile2))

            Case ("Compile" + pathSep + "Context Help")
                Panel_compile3.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_compile3))

            Case ("Comments" + pathSep + "General")
                Panel_comment1.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_comment1))

            Case ("Comments" + pathSep + "Built-in Tags")
                Panel_comment2.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_comment2))

            Case ("Comments" + pathSep + "User-defined Tags")
                Panel_comment3.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_comment3))

            Case ("Output" + pathSep + "General")
                Panel_output1.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_output1))

            Case ("Comment Editor" + pathSep + "General")
                Panel_editor1.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_editor1))

            Case ("Miscellanous" + pathSep + "Page Setup")
                Panel_misc1.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_misc1))

            Case ("Miscellanous" + pathSep + "Indentation")
                Panel_misc2.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_misc2))

            Case ("Miscellanous" + pathSep + "Source Code")
                Panel_misc3.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_misc3))

            Case ("Miscellanous" + pathSep + "Environment")
                Panel_misc4.Visible = True
                HelpProvider1.SetHelpKeyword(NavTree, HelpProvider1.GetHelpKeyword(Panel_misc4))
        End Select
    End Sub

    ''' <summary>
    ''' A leaf shows its own page; a branch shows the page of its first child and puts icon 2 on the
    ''' deepest first descendant, so the tree marks the page actually on screen.
    ''' </summary>
    Private Sub NavTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles NavTree.AfterSelect

        Dim innerNode As System.Windows.Forms.TreeNode
        Try
            If IsNothing(e.Node.FirstNode) Then
                showOptionsPage(e.Node)
            Else
                innerNode = firstTerminalTreeNode(e.Node)
                innerNode.ImageIndex = 2

                showOptionsPage(e.Node.FirstNode)
            End If

            ' Keyboard navigation only changes the page, while mouse and programmatic selections
            ' also toggle the branch through processTreeOnEvent.
            If (e.Action <> TreeViewAction.ByKeyboard) Then
                processTreeOnEvent(e.Node)
                ' The Click of the same mouse press only clears the flag, whether the node was
                ' expanded or collapsed.
                If e.Action = TreeViewAction.ByMouse Then treeNodeAlreadySelected = True
            End If
        Catch exc As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Follows FirstNode downward until it reaches a node with no children; a leaf returns itself,
    ''' and a Nothing argument raises an exception that the callers' Try blocks catch.
    ''' </summary>
    Private Function firstTerminalTreeNode(ByVal node As TreeNode) As System.Windows.Forms.TreeNode

        While Not (IsNothing(node.FirstNode))
            node = node.FirstNode()
        End While

        firstTerminalTreeNode = node

    End Function


    ''' <summary>
    ''' Toggles a branch open or closed for one user action. The flag check absorbs the second call
    ''' produced by a single action: a mouse press triggers both AfterSelect and Click, and the
    ''' programmatic selection below triggers AfterSelect again. Leaves are ignored.
    ''' </summary>
    Private Sub processTreeOnEvent(ByVal node As TreeNode)
        Try
            If (treeNodeAlreadySelected) Then
                treeNodeAlreadySelected = False
                Exit Sub
            End If

            If (IsNothing(node.FirstNode)) Then
                Exit Sub
            End If


            ' Collapsing resets the branch to icon 0 at once, since the flag is only raised around
            ' the Collapse call.
            If (node.IsExpanded) Then
                ignoreCollapseExpand = True
                node.Collapse()
                ignoreCollapseExpand = False
                node.ImageIndex = 0
                node.SelectedImageIndex = 0
            Else
                'expand the node now
                ExpandOnlyOneTreeNode(node)
                ' The flag is set before SelectedNode is assigned because that assignment raises
                ' AfterSelect with a non-keyboard action, which calls back into this method; the
                ' set flag makes that call clear itself and return instead of collapsing the
                ' branch it just opened.
                firstTerminalTreeNode(node).ImageIndex = 2
                treeNodeAlreadySelected = True
                NavTree.SelectedNode = node
            End If
        Catch exc As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Click has no coordinates, so the point saved by NavTree_MouseDown is used; clicking empty
    ''' space gives Nothing, and the resulting exception is caught in processTreeOnEvent.
    ''' </summary>
    Private Sub NavTree_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NavTree.Click
        Try
            processTreeOnEvent(NavTree.GetNodeAt(New Point(lastTreeX, lastTreeY)))
        Catch exc As Exception
        End Try
    End Sub

    Private Sub NavTree_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles NavTree.AfterCollapse
        Try
            e.Node.ImageIndex = 0
            e.Node.SelectedImageIndex = 0
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An expanded branch gets icon 1, and its deepest first descendant gets icon 2, matching the
    ''' page that AfterSelect shows for a branch.
    ''' </summary>
    Private Sub NavTree_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles NavTree.AfterExpand
        Dim innerNode As System.Windows.Forms.TreeNode
        Try
            If Not (IsNothing(e.Node.FirstNode)) Then
                e.Node.ImageIndex = 1
                e.Node.SelectedImageIndex = 1
            End If

            innerNode = firstTerminalTreeNode(e.Node)
            innerNode.ImageIndex = 2
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Before the selection moves, the leaf marked for the old selection goes back to icon 3; on
    ''' the first selection SelectedNode is Nothing, and the exception is caught.
    ''' </summary>
    Private Sub NavTree_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles NavTree.BeforeSelect
        Dim innerNode As System.Windows.Forms.TreeNode
        Try
            innerNode = firstTerminalTreeNode(NavTree.SelectedNode)
            innerNode.ImageIndex = 3
        Catch exc As Exception
        End Try
    End Sub

    Private Sub NavTree_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles NavTree.BeforeExpand

        Try
            If (Not (ignoreCollapseExpand)) Then

            End If
        Catch exc As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Records where the mouse went down so NavTree_Click can find the node under the pointer.
    ''' </summary>
    Private Sub NavTree_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NavTree.MouseDown
        lastTreeX = e.X
        lastTreeY = e.Y
    End Sub


    Private Sub frmAddIn_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The inner Try keeps a failure in centering or in setting the help file from skipping
            ' the registration check and the tree setup.
            Try
                'Center dialog
                Me.Left = (Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2
                Me.Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2

                HelpProvider1.HelpNamespace = Globals.helpFile
            Catch exc As Exception
            End Try

            If (License.isRegistered()) Then
                RegisterBtn.Visible = False
            Else
                RegisterBtn.Visible = True
            End If

            'initalize navigation tree
            initNavTree()
            ' Selecting the first root raises AfterSelect, which shows the page of that root's
            ' first child.
            NavTree.SelectedNode = NavTree.Nodes(0)
        Catch exc As Exception
        End Try

    End Sub


    ''' <summary>
    ''' The dialog is modal, so the registration state is checked again only after it closes, and
    ''' the button is hidden once registration succeeds.
    ''' </summary>
    Private Sub RegisterBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RegisterBtn.Click
        Try
            Dim dlg As New VBdocmanNET.RegisterDlg
            dlg.ShowDialog()

            If (License.isRegistered()) Then
                RegisterBtn.Visible = False
            End If
        Catch exc As Exception
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim dlg As New About
            dlg.ShowDialog()
        Catch exc As Exception
        End Try
    End Sub


    ''' <summary>
    ''' On Error Resume Next lets each later step run even when an earlier one fails. acceptChanges
    ''' must run before saveSettings so the saved values match the controls. The compile request is
    ''' left in Globals.mProgressDlg and connect.startCompile, and the form then closes.
    ''' </summary>
    Private Sub CompileButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompileButton.Click
        On Error Resume Next
        License.warnTrial(True)

        acceptChanges()
        Settings.saveSettings(VBInstance)

        Globals.mProgressDlg.VBInstance = VBInstance
        Globals.mProgressDlg.projectsToCompile = New Collection
        ' Only the active project is queued here, while the solution button queues every project.
        Globals.mProgressDlg.projectsToCompile.Add(Globals.getActiveProject(VBInstance))

        connect.startCompile = True
        connect.FormDisplayed = False
        Close()
    End Sub

    Private Sub CompileSoluButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CompileSoluButton.Click
        On Error Resume Next
        License.warnTrial(True)

        acceptChanges()
        Settings.saveSettings(VBInstance)

        Globals.mProgressDlg.VBInstance = VBInstance
        Dim vbProjects As Projects
        Dim proj As Project
        ' Every project returned by the host's "VBProjects" object is queued in enumeration order.
        vbProjects = VBInstance.GetObject("VBProjects")
        Globals.mProgressDlg.projectsToCompile = New Collection
        For Each proj In vbProjects
            Globals.mProgressDlg.projectsToCompile.Add(proj)
        Next

        connect.startCompile = True
        connect.FormDisplayed = False
        Close()
    End Sub

    ''' <summary>
    ''' Has no error handling, unlike the other buttons, so an exception from saving reaches the
    ''' caller.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        acceptChanges()
        Settings.saveSettings(VBInstance)
        connect.Hide()
    End Sub

    ''' <summary>
    ''' Failures are reported in a message box here, while most other handlers catch errors
    ''' silently.
    ''' </summary>
    Private Sub SaveDefaultsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveDefaultsBtn.Click
        Try
            acceptChanges()
            Settings.saveSettingsAsDefault(VBInstance)
        Catch e2 As Exception
            MsgBox(e2.Message, vbOKOnly Or vbExclamation, "Error while saving the defaults")
        End Try
    End Sub

    Private Sub LoadDefaultsBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadDefaultsBtn.Click
        Try
            ' Resets the settings, loads the saved defaults into the shared variables, then
            ' refreshes the working copies and the controls through fillValues.
            Settings.setDefaults(VBInstance, Nothing)
            Settings.loadDefaultSettings(VBInstance)
            fillValues()
            updateControls()
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copies the controls back into the shared setting variables. Values edited elsewhere, such as
    ''' the module list, the XML prefix, the user tag texts and the paths, come from the t-prefixed
    ''' working copies rather than from controls.
    ''' </summary>
    Private Sub acceptChanges()
        On Error Resume Next
        comNonCommented = CheckBox7.Checked

        comPublic = CheckBox1.Checked
        comPrivate = CheckBox2.Checked
        comFriend = CheckBox3.Checked
        comProtected = CheckBox4.Checked
        comProtectedFriend = CheckBox5.Checked

        comObject = CheckBox6.Checked
        comForm = CheckBox14.Checked
        comStdModule = CheckBox13.Checked
        comMethod = CheckBox12.Checked
        comProperty = CheckBox11.Checked
        comEvent = CheckBox10.Checked
        comVariable = CheckBox9.Checked

        comInterface = CheckBox22.Checked
        comStructure = CheckBox15.Checked
        comEnumeration = CheckBox16.Checked
        comDeclare = CheckBox17.Checked
        comDelegate = CheckBox18.Checked
        comAttribute = CheckBox19.Checked
        comConstant = CheckBox8.Checked

        showFormsSeparate = CheckBox42.Checked
        showInherited = CheckBox43.Checked

        comContextID = CheckBox20.Checked
        comWriteDescription = CheckBox21.Checked


        comModules = tcomModules

        ' RadioButton2 is the fallback choice, so any state other than buttons 1, 4 or 3 being
        ' checked saves bothComments.
        If RadioButton1.Checked Then
            commentStyleRecognize = commentStyle.noneComment
        ElseIf RadioButton4.Checked = True Then
            commentStyleRecognize = commentStyle.vbdocmanComment
        ElseIf RadioButton3.Checked = True Then
            commentStyleRecognize = commentStyle.xmlComment
        Else
            commentStyleRecognize = commentStyle.bothComments
        End If

        ' Only RadioButton5 selects vbdocmanComment; any other state saves xmlComment.
        If RadioButton5.Checked = True Then
            commentStyleProduce = commentStyle.vbdocmanComment
        Else
            commentStyleProduce = commentStyle.xmlComment
        End If

        xmlCommentLinePrefix = txmlCommentLinePrefix

        addDescription = CheckBox24.Checked
        addParam = CheckBox23.Checked
        addReturn = CheckBox32.Checked
        addRem = CheckBox31.Checked
        addSee = CheckBox30.Checked
        addSame = CheckBox29.Checked
        addExample = CheckBox40.Checked
        addException = CheckBox41.Checked
        addAuthor = CheckBox28.Checked
        addRevision = CheckBox27.Checked
        addVersion = CheckBox26.Checked
        addIncludeSource = CheckBox25.Checked
        addUser1 = CheckBox33.Checked
        addUser2 = CheckBox34.Checked
        addUser3 = CheckBox35.Checked
        addUser4 = CheckBox36.Checked
        addUser5 = CheckBox37.Checked
        user1Name = tuser1Name
        user2Name = tuser2Name
        user3Name = tuser3Name
        user4Name = tuser4Name
        user5Name = tuser5Name
        user1Default = tuser1Default
        user2Default = tuser2Default
        user3Default = tuser3Default
        user4Default = tuser4Default
        user5Default = tuser5Default
        user1Label = tuser1Label
        user2Label = tuser2Label
        user3Label = tuser3Label
        user4Label = tuser4Label
        user5Label = tuser5Label

        outputPath = toutputPath
        templatePath = ttemplatePath
        templateFolder = ttemplateFolder

        ' The checkbox is stored in the sign of the length: a box value of 80 is saved as 80 when
        ' checked and as -80 when unchecked.
        If CheckBox38.Checked = True Then
            wordWrapLength = CInt(NumericUpDown1.Value)
        Else
            wordWrapLength = CInt(-1 * NumericUpDown1.Value)
        End If

        If CheckBox39.Checked = True Then
            autoInsertEOL = 1
        Else
            autoInsertEOL = 0
        End If


        If RadioButton7.Checked = True Then
            indentMode = 0
        Else
            indentMode = 1
        End If

        ' RadioButton9, 10 and any other state map to 0, 1 and 2; updateControls uses the same
        ' mapping in reverse, with RadioButton11 for 2.
        If RadioButton9.Checked = True Then
            insertSourceGlobal = 0
        ElseIf RadioButton10.Checked = True Then
            insertSourceGlobal = 1
        Else
            insertSourceGlobal = 2
        End If

        unbreakSourceLines = CheckBox44.Checked

        titlePageText = TitlePageBox.Text
        pageFooterText = FooterBox.Text
        hxcompPath = HxCompBox.Text

        customVar1 = CustVar1Box.Text
        customVar2 = CustVar2Box.Text
        customVar3 = CustVar3Box.Text
    End Sub


    ''' <summary>
    ''' Copies the shared settings into the t-prefixed working copies that the controls are edited
    ''' against, then shows them through updateControls.
    ''' </summary>
    Sub fillValues()

        'Set properties
        On Error Resume Next
        taddSee = addSee
        taddParam = addParam
        taddReturn = addReturn
        taddDescription = addDescription
        taddRem = addRem
        taddExample = addExample
        taddException = addException
        taddSame = addSame
        taddAuthor = addAuthor
        taddRevision = addRevision
        taddVersion = addVersion
        taddIncludeSource = addIncludeSource
        taddUser1 = addUser1
        taddUser2 = addUser2
        taddUser3 = addUser3
        taddUser4 = addUser4
        taddUser5 = addUser5
        tuser1Name = user1Name
        tuser2Name = user2Name
        tuser3Name = user3Name
        tuser4Name = user4Name
        tuser5Name = user5Name
        tuser1Default = user1Default
        tuser2Default = user2Default
        tuser3Default = user3Default
        tuser4Default = user4Default
        tuser5Default = user5Default
        tuser1Label = user1Label
        tuser2Label = user2Label
        tuser3Label = user3Label
        tuser4Label = user4Label
        tuser5Label = user5Label

        tcomNonCommented = comNonCommented
        tcomPublic = comPublic
        tcomPrivate = comPrivate
        tcomFriend = comFriend
        tcomProtectedFriend = comProtectedFriend
        tcomProtected = comProtected
        tcomEvent = comEvent
        tcomMethod = comMethod
        tcomStdModule = comStdModule
        tcomObject = comObject
        tcomForm = comForm
        tcomProperty = comProperty
        tcomVariable = comVariable
        tcomConstant = comConstant
        tcomEnumeration = comEnumeration
        tcomStructure = comStructure
        tcomDelegate = comDelegate
        tcomInterface = comInterface
        tcomAttribute = comAttribute
        tcomEventDecl = comEventDecl
        tcomDeclare = comDeclare
        tcomContextID = comContextID
        tcomWriteDescription = comWriteDescription

        tshowFormsSeparate = showFormsSeparate
        tshowInherited = showInherited
        tindentMode = indentMode
        tinsertSourceGlobal = insertSourceGlobal
        ' CInt of a Boolean gives -1 for True and 0 for False, and updateControls turns it back
        ' with CBool.
        tunbreakSourceLines = CInt(unbreakSourceLines)
        ttitlePageText = titlePageText
        tpageFooterText = pageFooterText
        tcommentStyleRecognize = commentStyleRecognize
        tcommentStyleProduce = commentStyleProduce
        txmlCommentLinePrefix = xmlCommentLinePrefix
        thxcompPath = hxcompPath

        tcustomVar1 = customVar1
        tcustomVar2 = customVar2
        tcustomVar3 = customVar3

        twordWrapLength = wordWrapLength
        tautoInsertEOL = autoInsertEOL

        ' A missing module collection becomes an empty Collection, so later code always has one to
        ' work with.
        If comModules Is Nothing Then
            tcomModules = New Collection
        Else
            tcomModules = copyModCollection(comModules)
        End If


        toutputPath = outputPath
        ttemplatePath = templatePath
        ttemplateFolder = templateFolder

        updateControls()
    End Sub

    ''' <summary>
    ''' With no active project every control is disabled and the method returns before any working
    ''' value is shown.
    ''' </summary>
    Private Sub updateControls()
        On Error Resume Next

        If (IsNothing(getActiveProject(VBInstance))) Then
            disableControls()
            Exit Sub
        Else
            enableControls()
        End If

        CheckBox7.Checked = tcomNonCommented
        CheckBox1.Checked = tcomPublic
        CheckBox2.Checked = tcomPrivate
        CheckBox3.Checked = tcomFriend
        CheckBox4.Checked = tcomProtected
        CheckBox5.Checked = tcomProtectedFriend
        CheckBox6.Checked = tcomObject
        CheckBox14.Checked = tcomForm
        CheckBox13.Checked = tcomStdModule
        CheckBox12.Checked = tcomMethod
        CheckBox11.Checked = tcomProperty
        CheckBox10.Checked = tcomEvent
        CheckBox9.Checked = tcomVariable
        CheckBox22.Checked = tcomInterface
        CheckBox15.Checked = tcomStructure
        CheckBox16.Checked = tcomEnumeration
        CheckBox17.Checked = tcomDeclare
        CheckBox18.Checked = tcomDelegate
        CheckBox19.Checked = tcomAttribute
        CheckBox8.Checked = tcomConstant

        CheckBox42.Checked = tshowFormsSeparate
        CheckBox43.Checked = tshowInherited

        CheckBox20.Checked = tcomContextID
        CheckBox21.Checked = tcomWriteDescription

        ' If building the project name below raises an error, On Error Resume Next leaves this
        ' placeholder text in place.
        PrjNameLabel.Text = "No project opened !"
        PrjNameLabel.Text = getActiveProject(VBInstance).Name + " Project:"
        updateModuleList()

        ' Values not matched by a case fall back to the last radio button, so an unknown recognize
        ' style shows as RadioButton2 and an unknown produce style as RadioButton5.
        Select Case tcommentStyleRecognize
            Case commentStyle.noneComment
                RadioButton1.Checked = True
            Case commentStyle.vbdocmanComment
                RadioButton4.Checked = True
            Case commentStyle.xmlComment
                RadioButton3.Checked = True
            Case Else
                RadioButton2.Checked = True
        End Select

        Select Case tcommentStyleProduce
            Case commentStyle.xmlComment
                RadioButton6.Checked = True
            Case Else
                RadioButton5.Checked = True
        End Select

        XMLprefixBox.Text = txmlCommentLinePrefix

        CheckBox24.Checked = taddDescription
        CheckBox23.Checked = taddParam
        CheckBox32.Checked = taddReturn
        CheckBox31.Checked = taddRem
        CheckBox30.Checked = taddSee
        CheckBox40.Checked = taddExample
        CheckBox41.Checked = taddException
        CheckBox29.Checked = taddSame
        CheckBox28.Checked = taddAuthor
        CheckBox27.Checked = taddRevision
        CheckBox26.Checked = taddVersion
        CheckBox25.Checked = taddIncludeSource
        CheckBox33.Checked = taddUser1
        CheckBox34.Checked = taddUser2
        CheckBox35.Checked = taddUser3
        CheckBox36.Checked = taddUser4
        CheckBox37.Checked = taddUser5
        User1NameBox.Text = tuser1Name
        TextBox3.Text = tuser2Name
        TextBox6.Text = tuser3Name
        TextBox9.Text = tuser4Name
        TextBox12.Text = tuser5Name
        User1LabelBox.Text = tuser1Label
        TextBox2.Text = tuser2Label
        TextBox5.Text = tuser3Label
        TextBox8.Text = tuser4Label
        TextBox11.Text = tuser5Label
        User1textBox.Text = tuser1Default
        TextBox1.Text = tuser2Default
        TextBox4.Text = tuser3Default
        TextBox7.Text = tuser4Default
        TextBox10.Text = tuser5Default

        OutputFolderBox.Text = toutputPath

        TemplatesFolderBox.Text = ttemplateFolder
        updateTemplateList()

        ' The box shows the magnitude, and the sign sets the checkbox: -80 shows 80 unchecked with
        ' the length disabled. A stored 0 is not negative, so it shows as checked.
        NumericUpDown1.Value = Math.Abs(twordWrapLength)

        If twordWrapLength < 0 Then
            CheckBox38.Checked = False
            disableLength()
        Else
            CheckBox38.Checked = True
            enableLength()
        End If

        CheckBox39.Checked = CBool(tautoInsertEOL)

        ' Any indent mode other than 1 shows as RadioButton7, which acceptChanges saves as 0.
        Select Case tindentMode
            Case 1
                RadioButton8.Checked = True
            Case Else
                RadioButton7.Checked = True
        End Select
        UpdateIndentExample()

        Select Case tinsertSourceGlobal
            Case 1
                RadioButton10.Checked = True
            Case 2
                RadioButton11.Checked = True
            Case Else
                RadioButton9.Checked = True
        End Select

        CheckBox44.Checked = CBool(tunbreakSourceLines)

        TitlePageBox.Text = ttitlePageText
        FooterBox.Text = tpageFooterText
        LinkLabel1.Links.Add(0, Len(LinkLabel1.Text), LinkLabel1.Text)
        HxCompBox.Text = thxcompPath

        CustVar1Box.Text = tcustomVar1
        CustVar2Box.Text = tcustomVar2
        CustVar3Box.Text = tcustomVar3
    End Sub

    ''' <summary>
    ''' Disables each control in the form's Controls collection through late binding, then turns
    ''' Help and Cancel back on so the dialog can still be closed or its help opened.
    ''' </summary>
    Private Overloads Sub disableControls()
        On Error Resume Next
        Dim obj As Object

        For Each obj In Controls
            obj.Enabled = False
        Next obj

        cmdHelp.Enabled = True
        cmdCancel.Enabled = True
    End Sub

End Class
