' Lets the user pick a reference, either a code member of the active project chosen from a tree or
' a file path typed or browsed for. The caller sets VBInstance, selected and wrapper, and may call
' initBoth, initFile or initMember to choose which of the two panels is offered. The heavy work
' runs on the first activation after Load: getAllMembers refills the shared store from every
' module's code model, loadTreeView builds the tree from it, and setDefaultReference preselects
' whatever selected already names. OK writes the chosen link back into selected, where a leading
' double quote marks a file reference, and Cancel leaves it empty.
Imports VB = Microsoft.VisualBasic
Imports EnvDTE

Public Class ReferenceSelectDlg

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

#Region "data declaration"

    ''' <summary>
    ''' Environment whose active project getAllMembers reads; it must be set before the form is
    ''' first activated, because that is when the tree is built.
    ''' </summary>
    Public VBInstance As EnvDTE.DTE
    ''' <summary>
    ''' Both input and output: on entry it names the current reference to preselect, on exit the
    ''' chosen one; a leading double quote means a file reference, and an empty string means nothing
    ''' was chosen.
    ''' </summary>
    Public selected As String
    ''' <summary>
    ''' Context passed to Link.canonizeLink so that a short or relative member link in selected can
    ''' be turned into the full form used by the tree nodes.
    ''' </summary>
    Public wrapper As Wrapper    'current

#End Region

    ' images
    Public Enum TreeImages
        ''' <summary>
        ''' These values are used directly as ImageIndex, so they must stay in the same order as the
        ''' images in the tree's image list.
        ''' </summary>
        iEmpty = 0
        iClass = 1
        iConstant = 2
        iDelegate = 3
        iEnum = 4
        iEnumItem = 5
        iEvent = 6
        iInterface = 7
        iMethod = 8
        iModule = 9
        iNamespace = 10
        iProperty = 11
        iStructure = 12
        iVariable = 13
    End Enum

    ''' <summary>
    ''' Keeps the tree from being rebuilt when the same form instance is loaded and activated again;
    ''' only the default selection is refreshed then.
    ''' </summary>
    Private treeLoaded As Boolean = False ' to recognize the first form load
    ''' <summary>
    ''' Set in Load and cleared on the next activation, so the work in the Activated handler runs
    ''' once per opening and not on every focus change.
    ''' </summary>
    Private justOpened As Boolean = False ' to update reference tree when form is (re)loaded

#Region "settings"
    ''' <summary>
    ''' Offers both choices and starts on the member tree.
    ''' </summary>
    Sub initBoth()
        RadioButton1.Visible = True
        RadioButton2.Visible = True
        GroupBox1.Visible = True
        RadioButton1.Checked = True
    End Sub

    ''' <summary>
    ''' Hides the choice and checks RadioButton2, which clears RadioButton1 and so switches to the
    ''' file panel through RadioButton1_CheckedChanged.
    ''' </summary>
    Sub initFile()
        RadioButton1.Visible = False
        RadioButton2.Visible = False
        GroupBox1.Visible = False
        RadioButton2.Checked = True
    End Sub

    ''' <summary>
    ''' Hides the choice and keeps the member tree panel.
    ''' </summary>
    Sub initMember()
        RadioButton1.Visible = False
        RadioButton2.Visible = False
        GroupBox1.Visible = False
        RadioButton1.Checked = True
    End Sub

#End Region

    ' adds nodes to treeview
    Private Sub loadTreeView()
        Dim md As Wrapper
        Dim node As TreeNode
        Dim foundRoot As Boolean

        ' Any failure while building the tree is swallowed and leaves the tree as far as it got.
        Try
            TreeView1.BeginUpdate()
            TreeView1.Nodes.Clear()
            Cursor.Current = Cursors.WaitCursor

            'load members
            getAllMembers(VBInstance)

            'create root nodes first
            foundRoot = False
            ' The global namespace made by getAllMembers is the only one marked as root, so when
            ' it exists it is the single top node and the other namespaces appear under it as its
            ' children.
            For Each md In store.namespaces
                If CType(md, Snamespace).isRootNamespace Then
                    foundRoot = True
                    node = TreeView1.Nodes.Add(Link.getLinkFromWrapper(md))
                    node.Tag = md
                    setNodeImage(node, node)
                    insertNodeSubTree(node)
                End If
            Next

            ' With no root namespace, for example when no element yielded a namespace, every
            ' namespace in the store becomes a top-level node instead.
            If Not foundRoot Then
                For Each md In store.namespaces
                    node = TreeView1.Nodes.Add(Link.getLinkFromWrapper(md))
                    node.Tag = md
                    setNodeImage(node, node)
                    insertNodeSubTree(node)
                Next
            End If

            Cursor.Current = Cursors.Default
            TreeView1.EndUpdate()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recursively adds one tree node per child wrapper, depth first; the label is the name plus
    ''' the short parameter list, so overloads appear as separate entries.
    ''' </summary>
    Private Sub insertNodeSubTree(ByVal node As TreeNode)
        Dim childNode As TreeNode
        Dim md As Wrapper
        Try
            ' Lets the form repaint during a long load, since this runs once for every node in the
            ' tree.
            Application.DoEvents()
            ' Children are grouped before they are enumerated, so the node order follows that
            ' grouping.
            CType(node.Tag, Wrapper).groupChildren()

            For Each md In CType(node.Tag, Wrapper).childrenWrappers
                childNode = node.Nodes.Add(md.name + md.getParamListShort)
                childNode.Tag = md
                setNodeImage(node, childNode)
                insertNodeSubTree(childNode)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Picks the icon from the runtime type name of the node's wrapper; the parent is needed
    ''' because a constant under an enumeration is shown as an enum item. A type not listed keeps
    ''' its existing image index.
    ''' </summary>
    Private Sub setNodeImage(ByVal parentNode As TreeNode, ByVal childNode As TreeNode)
        Dim w As Wrapper
        Try
            w = CType(childNode.Tag, Wrapper)

            Select Case VB.TypeName(w)

                Case "Smodule"
                    childNode.ImageIndex = TreeImages.iModule
                Case "Sclass"
                    ' A class wrapper whose element kind is a module is drawn with the module
                    ' icon.
                    If w.kind <> vsCMElement.vsCMElementModule Then
                        childNode.ImageIndex = TreeImages.iClass
                    Else             'module
                        childNode.ImageIndex = TreeImages.iModule
                    End If
                Case "Sconstant"
                    If VB.TypeName(parentNode.Tag) = "Senumeration" Then
                        childNode.ImageIndex = TreeImages.iEnumItem
                    Else
                        childNode.ImageIndex = TreeImages.iConstant
                    End If
                Case "Sdeclare"
                    childNode.ImageIndex = TreeImages.iMethod
                Case "Sdelegate"
                    childNode.ImageIndex = TreeImages.iDelegate
                Case "Senumeration"
                    childNode.ImageIndex = TreeImages.iEnum
                Case "Sevent"
                    childNode.ImageIndex = TreeImages.iEvent
                Case "Sinterface"
                    childNode.ImageIndex = TreeImages.iInterface
                Case "Smethod"
                    childNode.ImageIndex = TreeImages.iMethod
                Case "Sproperty"
                    childNode.ImageIndex = TreeImages.iProperty
                Case "Sstructure"
                    childNode.ImageIndex = TreeImages.iStructure
                Case "Snamespace"
                    childNode.ImageIndex = TreeImages.iNamespace
                Case "Svariable"
                    childNode.ImageIndex = TreeImages.iVariable
            End Select
            ' Mirroring the index keeps the icon from changing when the node is selected.
            childNode.SelectedImageIndex = childNode.ImageIndex

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Rebuilds the store from every module of the active project and creates one global namespace
    ''' to serve as the tree root; elements are added under that namespace once it is known,
    ''' otherwise under themselves.
    ''' </summary>
    Public Sub getAllMembers(ByVal VBInstance As EnvDTE.DTE)

        Dim element As CodeElement
        Dim item As ProjectItem

        Try
            clearStore()

            ' global namespace of the project
            Dim globalNamespace As New Snamespace
            Dim namespac As CodeNamespace = Nothing

            For Each item In getAllModules(getActiveProject(VBInstance).ProjectItems)
                Try
                    For Each element In item.FileCodeModel.CodeElements
                        Try
                            ' first member can be namespace - create global namespace
                            If namespac Is Nothing And element.Kind <> vsCMElement.vsCMElementNamespace Then
                                namespac = Wrapper.wrapMember(element, element).namespac
                                Try
                                    If Not namespac Is Nothing Then
                                        globalNamespace.member = namespac
                                        globalNamespace.comment = New Collection
                                        globalNamespace.commentType = commentStyle.noneComment
                                        globalNamespace.isRootNamespace = True
                                        ' The key is the link, so a second insert with the same
                                        ' key would throw; this runs only once, because namespac
                                        ' stays set afterwards.
                                        store.namespaces.Add(globalNamespace, Link.getLinkFromWrapper(globalNamespace))
                                        store.all.Add(globalNamespace, Link.getLinkFromWrapper(globalNamespace))
                                    End If
                                Catch ex As Exception
                                End Try
                            End If

                            If namespac Is Nothing Then
                                store.addMemberWithAllSubmembers(element, element, Nothing, Nothing)
                            Else    'is namespace
                                store.addMemberWithAllSubmembers(element, namespac, Nothing, Nothing)
                            End If
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                End Try
            Next

            ' add namespace children to global namespace
            Try
                For Each md As Snamespace In store.namespaces
                    ' Links each namespace whose parent is the global namespace; if no global
                    ' namespace was found, namespac is Nothing, the FullName access throws, and
                    ' the outer Try ends this step.
                    If md IsNot globalNamespace AndAlso md.parentName = namespac.FullName Then
                        Dim alreadyPresent As Boolean = False
                        ' Compares by full name, so a namespace reached through several modules is
                        ' added to the root only once.
                        For Each child As Wrapper In globalNamespace.childrenWrappers
                            If child.fullName = md.fullName Then
                                alreadyPresent = True
                                Exit For
                            End If
                        Next
                        If Not alreadyPresent Then
                            globalNamespace.childrenWrappers.Add(md)
                        End If
                    End If
                Next
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
        Return
    End Sub

    ''' <summary>
    ''' Replaces each collection of the shared store with an empty one, so a rebuild never keeps
    ''' members from an earlier load.
    ''' </summary>
    Private Shared Sub clearStore()

        With store
            .all = New Collection
            .methods = New Collection
            .properties = New Collection
            .events = New Collection
            .classes = New Collection
            .interfaces = New Collection
            .variables = New Collection
            .constants = New Collection
            .structures = New Collection
            .enumerations = New Collection
            .declares = New Collection
            .delegates = New Collection
            .attributes = New Collection
            .namespaces = New Collection
        End With
    End Sub

#Region "event handlers"
    ''' <summary>
    ''' Centers on the primary screen, for example a width of 1920 and a form 600 wide give a Left
    ''' of 660; the tree is loaded later, on activation, so the form is visible while loading.
    ''' </summary>
    Private Sub ReferenceSelectDlg_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Left = (Screen.PrimaryScreen.Bounds.Width - Me.Width) / 2
            Top = (Screen.PrimaryScreen.Bounds.Height - Me.Height) / 2

            justOpened = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Preselects the current reference: a file reference fills the text box, and a member link is
    ''' followed down the tree one dotted segment at a time.
    ''' </summary>
    Private Sub setDefaultReference()
        ' set default reference - link for member or file name
        Dim md As TreeNode   'actual member
        Try
            If Strings.Left(selected, 1) = """" Then
                FileText.Text = Mid(selected, 2)   'select file ref radiobutton
                TreeView1.SelectedNode = Nothing
                RadioButton2.Checked = True
            Else
                FileText.Text = ""

                ' get from TreeView
                Dim parentLink As String
                Dim index As Integer
                Dim s As String = selected
                Try
                    ' If canonization fails, the raw selected string is used as it stands.
                    s = Link.canonizeLink(wrapper, s)
                Catch ex As Exception
                End Try
                Dim canonicalLink As String = s

                Dim col As TreeNodeCollection = TreeView1.Nodes 'base collection
                ' For "NS.Class1.Method" this loop moves into NS, then into Class1, and leaves
                ' "Method" for the final match; a segment with no matching node leaves col
                ' unchanged and the walk goes on at the same level.
                index = InStr(s, ".")
                While index > 0
                    parentLink = Strings.Left(s, index - 1)
                    s = Mid(s, index + 1)

                    For Each md In col      'find parent in tree
                        If CType(md.Tag, Wrapper).name = parentLink Then
                            col = md.Nodes
                            Exit For
                        End If
                    Next
                    index = InStr(s, ".")
                End While

                ' The final match compares the full canonical link, not the last segment, so
                ' overloads with the same name are told apart. Without a match no node is
                ' selected, and the tree is not focused, which would select its first node.
                TreeView1.SelectedNode = Nothing
                For Each md In col
                    If Link.getLinkFromWrapper(CType(md.Tag, Wrapper)) = canonicalLink Then
                        TreeView1.SelectedNode = md
                        TreeView1.Select()
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Only RadioButton1 is handled; because the two buttons share a group, a change of either one
    ''' raises this handler. The Enabled flags set here are also checked by cmdOK_Click.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        ' tree or file text
        Try
            If RadioButton1.Checked Then
                Panel1.Visible = True
                Panel1.Enabled = True
                Panel2.Visible = False
                Panel2.Enabled = False
            Else
                Panel1.Visible = False
                Panel1.Enabled = False
                Panel2.Visible = True
                Panel2.Enabled = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Try
            ' An empty string tells the caller that the dialog was cancelled.
            selected = ""
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        'create selected string (reference)
        Dim index As Integer
        Try
            selected = ""
            If RadioButton1.Checked Then
                ' A disabled panel, or no member chosen, closes the dialog with selected left
                ' empty.
                If Not Panel1.Enabled Or TreeView1.SelectedNode Is Nothing Then
                    Me.Close()
                    Exit Sub
                End If
                ' member has been selected in TreeView
                selected = Link.getLinkFromWrapper(CType(TreeView1.SelectedNode.Tag, Wrapper))
                ' A wrapper that gives no link is reported as an empty string rather than Nothing.
                If selected Is Nothing Then
                    selected = ""
                End If
            Else
                ' file has been selected in text box
                If Not Panel2.Enabled Then
                    Me.Close()
                    Exit Sub
                End If
                ' Without an absolute path only the file name is kept, for example "C:\docs\a.htm"
                ' becomes a quote followed by "a.htm".
                If Not AbsolutePathCheck.Checked Then
                    selected = FileText.Text
                    index = InStrRev(selected, "\")
                    If index <> 0 Then
                        selected = Mid(selected, index + 1)
                    End If
                    selected = """" & selected
                Else
                    selected = """" & FileText.Text
                End If
            End If
            Me.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Starts browsing in outputPath with the current text as the file name; a cancel or an empty
    ''' name leaves the text box as it was.
    ''' </summary>
    Private Sub SelectFileBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectFileBtn.Click
        ' select file using file browse dialog box
        Dim dlg_result As System.Windows.Forms.DialogResult
        Try
            With OpenFileDialog1
                'file dialog
                .Title = "Select File"
                .Filter = "Text (*.txt)|*.txt|HTML files (*.html; *.htm)|*.htm;*.html|All files (*.*)|*.*"
                .InitialDirectory = outputPath
                .FileName = FileText.Text

                dlg_result = .ShowDialog()
                If dlg_result = DialogResult.Cancel Or Len(.FileName) = 0 Then ' user cancelled dialog
                    Exit Sub
                End If

                FileText.Text = .FileName
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Refresh paints the form before the long tree load; the tree is built only on the first
    ''' activation, but the default reference is set again on every opening.
    ''' </summary>
    Private Sub ReferenceSelectDlg_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            If justOpened Then
                justOpened = False
                If Not treeLoaded Then
                    Me.Refresh()
                    loadTreeView()
                    treeLoaded = True
                End If
                setDefaultReference()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Double-clicking a node accepts it just as OK would.
    ''' </summary>
    Private Sub TreeView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.DoubleClick
        Try
            If Not TreeView1.SelectedNode Is Nothing Then
                cmdOK.PerformClick()
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
