' Drives the options page of the add-in form. Each control event copies its value into a form
' field such as ttemplateFolder, toutputPath, tcomModules, tindentMode, or one of the five sets of
' user tag name, label and default, so these fields mirror the controls. Some values are
' normalised only when their box loses focus: tag names fall back to userN, and the XML comment
' prefix must start with an apostrophe. The template list is rebuilt from the chosen folder and
' the module list from the active project, and their selections feed ttemplatePath and
' tcomModules. Option Strict Off permits the late-bound calls on Object items.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Runtime.InteropServices.Marshal
Imports System.Data.OleDb
Imports EnvDTE
Imports VSLangProj
Imports System.IO
Imports Microsoft.Win32
Partial Public Class frmAddIn
    Inherits System.Windows.Forms.Form

    Private Sub enableControls()
        ' Resume Next lets the loop go on past any control whose Enabled cannot be set.
        ' Me.Controls holds only the direct children of the form.
        On Error Resume Next
        Dim ctl As Object
        For Each ctl In Me.Controls
            ctl.Enabled = True
        Next ctl
        ' Solution-wide compiling is offered only when at least two projects are loaded.
        If VBInstance.VBProjects.count < 2 Then
            CompileSoluButton.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Makes a shallow copy keyed by each item's late-bound name, and returns Nothing for Nothing.
    ''' A duplicate name makes Collection.Add raise an error, which reaches the caller because this
    ''' function has no handler.
    ''' </summary>
    Private Function copyModCollection(ByVal coll As VB.Collection) As VB.Collection
        Dim newColl As VB.Collection
        Dim itm As Object
        If coll Is Nothing Then
            newColl = Nothing
        Else
            newColl = New VB.Collection
            For Each itm In coll
                newColl.Add(itm, itm.name)
            Next itm
        End If
        Return newColl
    End Function

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Try
            Help.ShowHelp(Me, HelpProvider1.HelpNamespace)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BrowseTemplBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseTemplBtn.Click
        Try
            Dim folder As String = FolderBrowser.BrowseForFolder(Me.Handle.ToInt32)
            If folder <> "" Then
                TemplatesFolderBox.Text = folder
                ' Setting Text above raises TextChanged, which stores the folder in
                ' ttemplateFolder before this rebuild reads it. The changed flag also stays set,
                ' so the next Leave rebuilds the list again.
                updateTemplateList()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TemplatesFolderBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TemplatesFolderBox.TextChanged
        Try
            ttemplateFolder = TemplatesFolderBox.Text
            ' The rescan is deferred to Leave so the directory is not read on every keystroke.
            templateFolderChanged = True
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TemplatesFolderBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TemplatesFolderBox.Leave
        Try
            If templateFolderChanged Then
                updateTemplateList()
            End If
            templateFolderChanged = False

        Catch ex As Exception
        End Try
    End Sub

    Private Sub updateTemplateList()
        Try
            ' Clearing the list raises its selection handler, which resets ttemplatePath.
            Dim current As String = ttemplatePath
            TemplateDescriptionBox.Text = ""
            Templateslist.Items.Clear()
            ' A missing or invalid folder makes GetFiles throw, and the catch leaves the list
            ' empty.
            Dim files As String() = Directory.GetFiles(ttemplateFolder, "*.vbdt")
            Dim file As String
            For Each file In files
                Dim fi As New FileInfo(file)
                Dim name As String = fi.Name
                ' Strips the five-character extension, so Basic.vbdt is listed as Basic.
                name = VB.Left(name, Len(name) - Len(".vbdt"))
                Templateslist.Items.Add(name)
            Next file
            Dim ti As New FileInfo(current)
            Dim s As String = ti.Name
            s = VB.Left(s, Len(s) - Len(".vbdt"))
            For i As Integer = 0 To Templateslist.Items.Count - 1
                If Templateslist.Items(i) = s Then
                    Templateslist.SelectedIndex = i
                    ' Setting i past the last index ends the loop after the first match.
                    i = Templateslist.Items.Count
                End If
            Next
            ' When the previous template is not in the new folder, the first entry is selected
            ' instead, and that selection sets ttemplatePath through the selection handler.
            If Templateslist.Items.Count > 0 And Templateslist.SelectedIndex < 0 Then
                Templateslist.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Templateslist_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Templateslist.SelectedIndexChanged
        Try
            ' Drops one trailing backslash so the path below does not contain a doubled separator.
            ' For example, Templates\ with the item Basic gives Templates\Basic.vbdt.
            If VB.Right(ttemplateFolder, 1) = "\" Then
                ttemplateFolder = VB.Left(ttemplateFolder, Len(ttemplateFolder) - 1)
            End If
            ttemplatePath = ttemplateFolder & "\" & Templateslist.SelectedItem & ".vbdt"
            ' The description is read from the template file itself; any failure keeps the
            ' previous description text.
            TemplateDescriptionBox.Text = (New Template).getTemplateDescription(ttemplatePath)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OutputFolderBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutputFolderBox.TextChanged
        Try
            toutputPath = OutputFolderBox.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BrowseOutputBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseOutputBtn.Click
        Try
            Dim folder As String = FolderBrowser.BrowseForFolder(Me.Handle.ToInt32)
            If folder <> "" Then
                ' Setting Text raises OutputFolderBox_TextChanged, which is where toutputPath is
                ' updated.
                OutputFolderBox.Text = folder
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SelectAllBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllBtn.Click
        ' Resume Next skips the duplicate-key error raised when a module is already in
        ' tcomModules, so each name is kept only once.
        On Error Resume Next
        Dim itm As ListViewItem
        For Each itm In ModulesList.Items
            itm.Checked = True
            tcomModules.Add(itm.Tag, itm.Text)
        Next itm
    End Sub

    Private Sub DeselectAllBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeselectAllBtn.Click
        ' Removing a name that is not in tcomModules raises an error, which is skipped, so
        ' deselecting never fails part-way.
        On Error Resume Next
        Dim itm As ListViewItem
        For Each itm In ModulesList.Items
            itm.Checked = False
            tcomModules.Remove(itm.Text)
        Next itm
    End Sub

    Private Sub ModulesList_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ModulesList.ItemCheck
        Try
            Dim itm As ListViewItem = ModulesList.Items(e.Index)
            ' NewValue is a CheckState that is converted to Boolean under Option Strict Off:
            ' Unchecked gives False, and Checked or Indeterminate gives True.
            If e.NewValue Then
                ' The key is the list text and the value is the ProjectItem held in Tag. A
                ' repeated key throws, and the error is caught.
                tcomModules.Add(itm.Tag, itm.Text)
            Else
                tcomModules.Remove(itm.Text)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub updateModuleList()
        ModulesList.Clear()
        Dim pi As ProjectItem
        ' Rebuilds the list from every module that Settings.getAllModules returns for the active
        ' project's items.
        For Each pi In Settings.getAllModules(getActiveProject(VBInstance).ProjectItems)
            ' The Try sits inside the loop so that one item that fails does not stop the remaining
            ' items from being listed.
            Try
                Dim fcm As FileCodeModel = pi.FileCodeModel
                ' Only items that have a FileCodeModel, meaning items with parseable code, are
                ' shown.
                If fcm Is Nothing Then
                Else
                    Dim itm As ListViewItem = ModulesList.Items.Add(pi.Name)
                    itm.Tag = pi
                    ' The check marks restore whatever is already recorded in tcomModules.
                    If isInCollection(pi, tcomModules) Then
                        itm.Checked = True
                    Else
                        itm.Checked = False
                    End If
                End If
            Catch ex As Exception
            End Try
        Next pi
    End Sub

    Private Sub XMLprefixBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XMLprefixBox.TextChanged
        txmlCommentLinePrefix = XMLprefixBox.Text
    End Sub

    Private Sub XMLprefixBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles XMLprefixBox.Leave
        Try
            txmlCommentLinePrefix = XMLprefixBox.Text
            ' The prefix must begin with an apostrophe so that it remains a VB comment. For
            ' example, a padded ''' is trimmed and written back, while // is replaced by '''.
            txmlCommentLinePrefix = Trim(txmlCommentLinePrefix)
            If VB.Left(txmlCommentLinePrefix, 1) <> "'" Then
                XMLprefixBox.Text = "'''"
                txmlCommentLinePrefix = "'''"
            ElseIf txmlCommentLinePrefix <> XMLprefixBox.Text Then
                XMLprefixBox.Text = txmlCommentLinePrefix
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the trimmed name when every character is an ASCII letter or digit, and otherwise
    ''' returns userN. For example, ("Author", 2) gives Author, while ("my tag", 2) or an empty name
    ''' gives user2.
    ''' </summary>
    Private Function getValidatedTagName(ByVal tagName As String, ByVal tagNum As Integer) As String
        Try
            getValidatedTagName = "user" & tagNum
            tagName = Trim(tagName)
            If Len(tagName) = 0 Then
                Exit Function
            End If
            Dim i As Integer
            For i = 1 To Len(tagName)
                Dim t As Long = Asc(Mid(tagName, i, 1))
                ' Asc codes are checked against three ranges; a character outside all of them ends
                ' the function early with the userN result already set.
                If t < 97 Or t > 122 Then ' a-z -> 97-122
                    If t < 65 Or t > 90 Then ' A-Z -> 65-90
                        If t < 48 Or t > 57 Then ' 0-9 -> 48-57
                            Exit Function
                        End If
                    End If
                End If
            Next i
            getValidatedTagName = tagName
        Catch ex As Exception
        End Try
    End Function

    Private Sub User1NameBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles User1NameBox.Leave
        Try
            User1NameBox.Text = getValidatedTagName(User1NameBox.Text, 1)
            ' The stored name is taken from the box after validation, so the field and the box
            ' always agree. The boxes for tags 2 to 5 below follow the same pattern.
            tuser1Name = User1NameBox.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox3_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox3.Leave
        Try
            TextBox3.Text = getValidatedTagName(TextBox3.Text, 2)
            tuser2Name = TextBox3.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox6_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox6.Leave
        Try
            TextBox6.Text = getValidatedTagName(TextBox6.Text, 3)
            tuser3Name = TextBox6.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox9_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox9.Leave
        Try
            TextBox9.Text = getValidatedTagName(TextBox9.Text, 4)
            tuser4Name = TextBox9.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox12_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox12.Leave
        Try
            TextBox12.Text = getValidatedTagName(TextBox12.Text, 5)
            tuser5Name = TextBox12.Text
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The label and default handlers below copy their text on every change without validation. Tag
    ''' 1 uses the User1 boxes, and tags 2 to 5 use TextBox2, 5, 8 and 11 for labels and TextBox1,
    ''' 4, 7 and 10 for defaults.
    ''' </summary>
    Private Sub User1LabelBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles User1LabelBox.TextChanged
        Try
            tuser1Label = User1LabelBox.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox2.TextChanged
        Try
            tuser2Label = TextBox2.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox5_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox5.TextChanged
        Try
            tuser3Label = TextBox5.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox8_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox8.TextChanged
        Try
            tuser4Label = TextBox8.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox11_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox11.TextChanged
        Try
            tuser5Label = TextBox11.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub User1textBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles User1textBox.TextChanged
        Try
            tuser1Default = User1textBox.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        Try
            tuser2Default = TextBox1.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox4_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox4.TextChanged
        Try
            tuser3Default = TextBox4.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox7_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox7.TextChanged
        Try
            tuser4Default = TextBox7.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TextBox10_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox10.TextChanged
        Try
            tuser5Default = TextBox10.Text
        Catch ex As Exception
        End Try
    End Sub

    Private Sub disableLength()
        Label30.Enabled = False
        NumericUpDown1.Enabled = False
    End Sub

    Private Sub enableLength()
        Label30.Enabled = True
        NumericUpDown1.Enabled = True
    End Sub

    ''' <summary>
    ''' Clamps the length into the range MIN_LENGTH to MAX_LENGTH and returns in-range values
    ''' unchanged.
    ''' </summary>
    Private Function validateLineLength(ByVal length As Integer) As Integer
        validateLineLength = length
        If length < MIN_LENGTH Then
            validateLineLength = MIN_LENGTH
        ElseIf length > MAX_LENGTH Then
            validateLineLength = MAX_LENGTH
        End If
    End Function

    ''' <summary>
    ''' The length setting can be edited only while CheckBox38 is ticked.
    ''' </summary>
    Private Sub CheckBox38_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox38.CheckedChanged
        Try
            If CheckBox38.Checked Then
                enableLength()
            Else
                disableLength()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateIndentExample()
        On Error Resume Next
        Dim s As String
        ' Mode 1 shows one sample layout, and any other value shows the other. Label40 receives
        ' the multi-line sample, while Label44 and Label42 receive single-line variants.
        Select Case tindentMode
            Case 1
                s = "This is" & vbNewLine
                s = s & "  an example" & vbNewLine
                s = s & "  of current" & vbNewLine
                s = s & "      indent mode"
                Label44.Text = "This is an example of current indent mode"
                Label42.Text = "This is an example of current     indent mode"
            Case Else
                s = "This is" & vbNewLine
                s = s & "an example" & vbNewLine
                s = s & "     of current" & vbNewLine
                s = s & "'    indent mode"
                Label44.Text = "This is an example of current ' indent mode"
                Label42.Text = "This is an example      of current '    indent mode"
        End Select
        Label40.Text = s
    End Sub

    Private Sub RadioButton7_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton7.CheckedChanged
        Try
            ' Switching options raises this handler for both buttons. Only the newly checked
            ' button sets the mode, and both refresh the example, which is harmless.
            If RadioButton7.Checked Then tindentMode = 0
            UpdateIndentExample()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RadioButton8_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton8.CheckedChanged
        Try
            If RadioButton8.Checked Then tindentMode = 1
            UpdateIndentExample()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            With OpenFileDialog1
                .Title = "Find HxComp.exe"
                ' The display name and the pattern are both the exact file name, so the dialog
                ' lists only files with that name.
                .Filter = "HxComp.exe" & "|" & "HxComp.exe"
                .FileName = HxCompBox.Text
                Dim res As DialogResult = .ShowDialog
                ' Cancelling or choosing no file leaves the current path in place.
                If res = DialogResult.Cancel Or Len(.FileName) = 0 Then
                    Exit Sub
                End If
                HxCompBox.Text = .FileName
            End With
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        Try
            LinkLabel1.Links(LinkLabel1.Links.IndexOf(e.Link)).Visited = True
            ' LinkData is passed to the shell, which opens it with the default handler for its
            ' type. Failures are ignored.
            System.Diagnostics.Process.Start(e.Link.LinkData.ToString)
        Catch ex As Exception

        End Try
    End Sub

End Class
