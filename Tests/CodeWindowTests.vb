Imports VBdocmanNET

''' <summary>
''' The code window's commands, clicked in the host on the sample's files.
''' </summary>
Public Class CodeWindowTests

    <Fact>
    Public Sub AddCommentInsertsAVBdocmanCommentAboveTheMember()
        Using host As New SampleHost(file:="Sample/Tools.vb")
            VBdocmanNET.Globals.commentStyleProduce = VBdocmanNET.Globals.commentStyle.vbdocmanComment
            host.caretAt("Public Sub Reset()")
            host.click("Add VBdocman Comment")
            ' The expected block is a '** opener, an empty summary line and an '@return tag, each
            ' indented eight spaces like the member and ended by vbLf, directly above the Sub.
            Assert.Contains("        '**" & vbLf & "        '" & vbLf & "        '@return" & vbLf & "        Public Sub Reset()", host.fileText("Sample/Tools.vb"))
        End Using
    End Sub

    <Fact>
    Public Sub AddCommentInXmlStyleAndNothingOutsideAMember()
        Using host As New SampleHost(file:="Sample/Tools.vb")
            VBdocmanNET.Globals.commentStyleProduce = VBdocmanNET.Globals.commentStyle.xmlComment
            ' The prefix ends in a space, and that space shows in every expected line below.
            VBdocmanNET.Globals.xmlCommentLinePrefix = "''' "
            host.caretAt("Public Function Add(")
            host.click("Add VBdocman Comment")
            ' The XML skeleton has an empty summary, one param element per parameter in
            ' declaration order (a, then b) and an empty returns, directly above the Function.
            Assert.Contains("        ''' <summary></summary>" & vbLf & "        ''' <param name=""a""></param>" & vbLf & "        ''' <param name=""b""></param>" & vbLf & "        ''' <returns></returns>" & vbLf & "        Public Function Add(", host.fileText("Sample/Tools.vb"))
            ' This snapshot is taken after the first insertion, so the second click is compared
            ' against it.
            Dim before As String = host.fileText("Sample/Tools.vb")
            ' A zero-length selection at the text's end lies after End Namespace, outside any
            ' member.
            host.document.Selection.moveTo(host.document.text.Length, host.document.text.Length)
            host.click("Add VBdocman Comment")
            ' With no member under the caret, the command must leave the file exactly as it was.
            Assert.Equal(before, host.fileText("Sample/Tools.vb"))
        End Using
    End Sub

    ''' <summary>
    ''' The editor as the command opens it, shown without blocking.
    ''' </summary>
    Private Shared Function openEditor(ByVal host As SampleHost, ByVal member As String) As CommentEditor
        ' The caret is placed before the editor is built and given the DTE, and the editor then
        ' shows the comment of the member under the caret, as the next test checks.
        host.caretAt(member)
        Dim editor As New CommentEditor
        editor.VBInstance = CType(host.dte.proxy, EnvDTE.DTE)
        editor.Show()
        Return editor
    End Function

    ''' <summary>
    ''' What the user's leaving a field does: its text is taken into the comment.
    ''' </summary>
    Private Shared Sub leave(ByVal field As Control)
        ' OnLeave is protected, so it is reached by reflection with NonPublic and Instance, and it
        ' raises Leave without any real focus change.
        GetType(Control).GetMethod("OnLeave", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(field, New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub CommentEditorShowsTheCommentAndWritesItBack()
        Using host As New SampleHost()
            VBdocmanNET.Globals.commentStyleProduce = VBdocmanNET.Globals.commentStyle.vbdocmanComment
            ' Without a file argument, the file edited and read back below is Shapes.vb, whose
            ' Grow has a '** comment with summary, param, return, see and example.
            Dim editor As CommentEditor = openEditor(host, "Public Function Grow(")
            ' The fields are compared trimmed, so only their words are checked.
            Assert.Equal("Grows the circle.", editor.SummaryText.Text.Trim())
            ' Item 0 is factor, Grow's only parameter.
            Assert.Equal("factor", editor.ParamList.GetItemText(editor.ParamList.Items(0)))
            Assert.Equal("The new radius.", editor.ReturnsText.Text.Trim())
            editor.RemarksText.Text = "Edited remark."
            ' Leave is raised before OK, so the edited remark is taken in before the comment is
            ' written.
            leave(editor.RemarksText)
            editor.OKButton.PerformClick()
            Dim text As String = host.fileText("Sample/Shapes.vb")
            ' The rewritten block keeps the order summary, @rem, @param, @return, and " +" lets
            ' any padding follow each tag.
            Assert.Matches("'\*\*\n        ' Grows the circle\.\n        '@rem +Edited remark\.\n        '@param +factor How many times larger\.\n        '@return +The new radius\.\n", text)
            ' Exactly one match shows the old comment was replaced, not kept beside a new copy.
            Assert.Single(System.Text.RegularExpressions.Regex.Matches(text, "Grows the circle"))
        End Using
        ' An ordinary comment above a member is no doc comment and stays.
        Using host As New SampleHost(file:="Sample/Links.vb")
            ' Noted has only an ordinary ' note above it.
            Dim editor As CommentEditor = openEditor(host, "Public Sub Noted()")
            editor.SummaryText.Text = "Noted."
            leave(editor.SummaryText)
            editor.OKButton.PerformClick()
            ' The note stays directly above the new '** block.
            Assert.Matches("' An ordinary note\.\n        '\*\*\n        'Noted\.\n", host.fileText("Sample/Links.vb"))
        End Using
    End Sub

    <Fact>
    Public Sub CommentEditorWrapsLongLinesAndCancelChangesNothing()
        Using host As New SampleHost()
            ' Each trimmed comment line, apostrophe included, is then checked to be at most 31
            ' characters, one over this wrap length.
            VBdocmanNET.Globals.wordWrapLength = 30
            Dim editor As CommentEditor = openEditor(host, "Public Function Grow(")
            editor.SummaryText.Text = "This summary is much longer than thirty characters."
            leave(editor.SummaryText)
            editor.OKButton.PerformClick()
            Dim text As String = host.fileText("Sample/Shapes.vb")
            ' The text from the mRadius field up to Grow's declaration holds just Grow's rewritten
            ' comment.
            Dim block As String = text.Substring(text.IndexOf("mRadius As Double"), text.IndexOf("Public Function Grow(") - text.IndexOf("mRadius As Double"))
            ' The sample files end lines with vbLf, so splitting on it gives one entry per line.
            For Each line As String In block.Split(CChar(vbLf))
                If line.TrimStart().StartsWith("'") Then Assert.True(line.Trim().Length <= 31, line)
            Next
            ' The first break falls after "longer": those words are 27 characters, and adding "
            ' than" would make 32, past 30.
            Assert.True(block.Contains("This summary is much longer" & vbLf), block)
            ' This snapshot is taken after the saved edit, so the cancelled one is compared
            ' against it.
            Dim before As String = host.fileText("Sample/Shapes.vb")
            editor = openEditor(host, "Public Function Grow(")
            editor.SummaryText.Text = "Not kept."
            leave(editor.SummaryText)
            ' Cancel comes after the field was left, so the field's text was taken in, yet the
            ' file must stay unchanged.
            editor.CancelBtn.PerformClick()
            Assert.Equal(before, host.fileText("Sample/Shapes.vb"))
        End Using
    End Sub

    <Fact>
    Public Sub ReferenceDialogSelectsTheDefaultMemberOrNone()
        Using host As New SampleHost()
            ' One reference names a real member and the other a name with no member.
            For Each reference As String In {"Sample.Geometry.Circle.Grow", "Sample.Geometry.NoSuchMember"}
                Dim dlg As New ReferenceSelectDlg
                dlg.VBInstance = CType(host.dte.proxy, EnvDTE.DTE)
                ' selected holds the reference to preselect on the way in and the chosen one after
                ' OK.
                dlg.selected = reference
                dlg.initMember()
                dlg.Show()
                ' The tree is filled and the default chosen when the dialog becomes active.
                GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dlg, New Object() {EventArgs.Empty})
                ' OK takes whatever the tree selected by default.
                dlg.cmdOK.PerformClick()
                ' A found member comes back with its parameter types appended, giving
                ' Grow(System.Double), and an unknown name gives an empty string.
                Assert.Equal(If(reference.EndsWith("Grow"), reference & "(System.Double)", ""), dlg.selected)
                ' OK also hides the dialog.
                Assert.False(dlg.Visible)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub CopySelectionAsXmlCodeEscapesIt()
        Using host As New SampleHost(file:="Sample/Tools.vb")
            VBdocmanNET.Globals.commentStyleProduce = VBdocmanNET.Globals.commentStyle.xmlComment
            VBdocmanNET.Globals.xmlCommentLinePrefix = "''' "
            ' The selection is the trailing comment on Multiply's line, which holds the
            ' XML-special characters < and &.
            Dim start As Integer = host.document.text.IndexOf("a < b & c")
            host.document.Selection.moveTo(start, start + "a < b & c".Length)
            host.click("Copy Selection as Code")
            ' In XML style the code sits between prefixed <code> lines, with < written as &lt; and
            ' & as &amp;, and the lines joined by vbCrLf, not the file's vbLf.
            Assert.Equal("''' <code>" & vbCrLf & "''' a &lt; b &amp; c" & vbCrLf & "''' </code>", Clipboard.GetText())
        End Using
    End Sub

    <Fact>
    Public Sub CopySelectionAsCodePutsCommentedCodeOnTheClipboard()
        Using host As New SampleHost(file:="Sample/Tools.vb")
            VBdocmanNET.Globals.commentStyleProduce = VBdocmanNET.Globals.commentStyle.vbdocmanComment
            ' This statement is the body of Add.
            Dim start As Integer = host.document.text.IndexOf("Return a + b")
            host.document.Selection.moveTo(start, start + "Return a + b".Length)
            host.click("Copy Selection as Code")
            ' In VBdocman style the code is framed by '$CODE$ and '$END-CODE$, and every line
            ' starts with an apostrophe and ends with vbCrLf.
            Assert.Equal("'$CODE$" & vbCrLf & "'Return a + b" & vbCrLf & "'$END-CODE$", Clipboard.GetText())
        End Using
    End Sub
End Class
