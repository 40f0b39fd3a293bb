' Part of VSHost, the stand-in for Visual Studio .NET: its window. The Tools menu, the Standard tool
' bar and the code window's context menu are drawn from the command bars of those names, so the
' add-in's buttons appear where it added them; the code window shows the active document.
Imports Microsoft.Office.Core

Public Class MainForm
    Inherits Form

    Private ReadOnly dte As HostDTE
    Private ReadOnly menu As New MenuStrip
    Private ReadOnly tools As New ToolStripMenuItem("Tools")
    Private ReadOnly standard As New ToolStrip
    Private ReadOnly codeMenu As New ContextMenuStrip
    Friend ReadOnly code As New RichTextBox
    Private syncing As Boolean

    Public Sub New(ByVal dte As HostDTE)
        Me.dte = dte
        Text = "VSHost - " & IO.Path.GetFileName(dte.Solution.fullPath)
        Size = New Size(900, 650)
        code.Dock = DockStyle.Fill
        code.ReadOnly = True
        code.BackColor = Color.White
        code.WordWrap = False
        code.Font = New Font(FontFamily.GenericMonospace, 10)
        code.ContextMenuStrip = codeMenu
        menu.Items.Add(tools)
        Controls.Add(code)
        Controls.Add(standard)
        Controls.Add(menu)
        MainMenuStrip = menu
        For Each bar As CommandBar In dte.CommandBars
            AddHandler bar.Controls.Changed, AddressOf drawBars
        Next
        drawBars()
        If Not dte.ActiveDocument Is Nothing Then
            Dim doc As HostDocument = dte.ActiveDocument
            Text &= " - " & doc.item.Name
            code.Text = doc.text
            AddHandler doc.Changed, AddressOf showText
            AddHandler doc.Selection.Moved, AddressOf showSelection
            AddHandler code.SelectionChanged, AddressOf caretMoved
        End If
    End Sub

    Private Sub drawBars()
        fill(tools.DropDownItems, "Tools")
        fill(standard.Items, "Standard")
        fill(codeMenu.Items, "Code Window")
    End Sub

    Private Sub fill(ByVal items As ToolStripItemCollection, ByVal barName As String)
        items.Clear()
        For Each ctl As CommandBarControl In dte.CommandBars(barName).Controls
            Dim control As CommandBarControl = ctl
            Dim item As ToolStripItem
            If items Is standard.Items Then
                item = New ToolStripButton(control.Caption, control.Face)
            Else
                item = New ToolStripMenuItem(control.Caption, control.Face)
            End If
            item.ToolTipText = control.TooltipText
            AddHandler item.Click, Sub()
                                       dte.click(control)
                                       ' Mono leaves the owner disabled when a modal dialog ends with Hide().
                                       Enabled = True
                                   End Sub
            items.Add(item)
        Next
    End Sub

    Private Sub showText()
        syncing = True
        ' Mono's TextBoxBase throws when its text is replaced under a selection.
        code.Select(code.SelectionStart, 0)
        code.Text = dte.ActiveDocument.text
        syncing = False
        showSelection()
    End Sub

    Private Sub showSelection()
        If syncing Then Exit Sub
        syncing = True
        Dim sel As HostSelection = dte.ActiveDocument.Selection
        code.Select(Math.Min(sel.anchor, sel.ActivePoint.offset), Math.Abs(sel.ActivePoint.offset - sel.anchor))
        syncing = False
    End Sub

    Private Sub caretMoved(ByVal sender As Object, ByVal e As EventArgs)
        If syncing Then Exit Sub
        syncing = True
        ' Mono's RichTextBox counts a line break twice in SelectionLength; SelectedText does not.
        dte.ActiveDocument.Selection.moveTo(code.SelectionStart, code.SelectionStart + code.SelectedText.Length)
        syncing = False
        dte.Events.SelectionEvents.raiseOnChange()
    End Sub
End Class
