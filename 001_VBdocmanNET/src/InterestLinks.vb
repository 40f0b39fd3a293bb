' Shows a wrapper's interesting links in a checked list and returns the ones the user keeps. The
' caller sets wrapper before the form loads. Load fills the list with every item checked and
' clears result. OK copies the checked items into result and closes, and Cancel closes with result
' left empty.
Imports VBdocmanNET.Link

Partial Public Class InterestLinks
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only OK fills this. Load replaces it, so a Cancel after loading yields an empty collection.
    ''' </summary>
    Public result As New Collection
    Public VBInstance As EnvDTE.DTE
    Public wrapper As Wrapper

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub CancelButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButtn.Click
        Try
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim foundItem As ListItem
        Try
            ' Process all items in the CheckedListBox.
            Dim listItemobj As Object
            For Each listItemobj In Me.List1.CheckedItems
                ' Cast the current list item to the ListItem type.
                foundItem = CType(listItemobj, ListItem)
                result.Add(foundItem)
            Next listItemobj
            Me.Close()
        Catch
        End Try
    End Sub

    Private Sub InterestLinks_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.List1.BeginUpdate()
            Me.List1.Items.Clear()
            Me.List1.DisplayMember = "toStringAsInteresting"
            Dim i As Integer
            For Each item As ListItem In wrapper.getInterestingLinks
                item.dontAutoGenerateLabelIfEmpty = True
                i = Me.List1.Items.Add(item)
            Next
            ' Every item starts checked, so pressing OK without changes returns all links.
            For i = 0 To Me.List1.Items.Count - 1
                Me.List1.SetItemCheckState(i, CheckState.Checked)
            Next
            Me.List1.EndUpdate()
            Me.result = New Collection
        Catch
        End Try
    End Sub

End Class
