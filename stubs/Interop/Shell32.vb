' Stand-in for the Shell32 COM library, which cannot be had here: BrowseForFolder shows Windows
' Forms' folder dialog and, like Shell32, gives Nothing when the choice is cancelled.
Namespace Shell32

    Public Class Shell
        Public Function BrowseForFolder(ByVal hwnd As Integer, ByVal title As String, ByVal options As Integer) As Folder
            Dim dlg As New FolderBrowserDialog
            dlg.Description = title
            If dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
            Return New Folder(dlg.SelectedPath)
        End Function
    End Class

    ''' <summary>
    ''' A chosen folder; its Items.Item is the folder itself.
    ''' </summary>
    Public Class Folder
        Private ReadOnly folderItem As FolderItem

        Public Sub New(ByVal path As String)
            folderItem = New FolderItem(path)
        End Sub

        Public Function Items() As FolderItems
            Return New FolderItems(folderItem)
        End Function
    End Class

    Public Class FolderItems
        Private ReadOnly folderItem As FolderItem

        Public Sub New(ByVal item As FolderItem)
            folderItem = item
        End Sub

        Public Function Item() As FolderItem
            Return folderItem
        End Function
    End Class

    Public Class FolderItem
        Public ReadOnly Path As String

        Public Sub New(ByVal path As String)
            Me.Path = path
        End Sub
    End Class

End Namespace
