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
            Assert.Contains("        '**" & vbLf & "        '" & vbLf & "        '@return" & vbLf & "        Public Sub Reset()", host.fileText("Sample/Tools.vb"))
        End Using
    End Sub

    <Fact>
    Public Sub CopySelectionAsCodePutsCommentedCodeOnTheClipboard()
        Using host As New SampleHost(file:="Sample/Tools.vb")
            VBdocmanNET.Globals.commentStyleProduce = VBdocmanNET.Globals.commentStyle.vbdocmanComment
            Dim start As Integer = host.document.text.IndexOf("Return a + b")
            host.document.Selection.moveTo(start, start + "Return a + b".Length)
            host.click("Copy Selection as Code")
            Assert.Equal("'$CODE$" & vbCrLf & "'Return a + b" & vbCrLf & "'$END-CODE$", Clipboard.GetText())
        End Using
    End Sub
End Class
