''' <summary>
''' Shows the shell folder picker through Shell32 COM interop.
''' </summary>
Module FolderBrowser
    ' Flags that control the options of the FolderBrowserDialog.
    Private Const BIF_BROWSEFORCOMPUTER As Integer = &H1000 ' Version 5 or greater
    Private Const BIF_BROWSEFORPRINTER As Integer = &H2000 ' Version 5 or greater
    Private Const BIF_BROWSEINCLUDEFILES As Integer = &H4000 ' Version 6 or greater
    Private Const BIF_DONTGOBELOWDOMAIN As Integer = &H2
    Private Const BIF_EDITBOX As Integer = &H10 '' Version 4.71 or greater
    Private Const BIF_RETURNFSANCESTORS As Integer = &H8
    Private Const BIF_RETURNONLYFSDIRS As Integer = &H1
    Private Const BIF_STATUSTEXT As Integer = &H4
    Private Const BIF_VALIDATE As Integer = &H20 ' Version 4.71 or greater

    ' Private member variables that contain the option values.
    Private bComputer As Boolean
    Private bPrinter As Boolean
    Private bFiles As Boolean
    Private bNotBelowDomain As Boolean
    Private bEdit As Boolean
    Private bAncestors As Boolean
    Private bDirectories As Boolean
    Private bValidate As Boolean

    ' Combines all the option values into a single integer to pass to the
    ' FolderBrowserDialog.
    Private Function GetFlags() As Integer
        If bComputer = True Then GetFlags = GetFlags + BIF_BROWSEFORCOMPUTER
        If bPrinter = True Then GetFlags = GetFlags + BIF_BROWSEFORPRINTER
        If bFiles = True Then GetFlags = GetFlags + BIF_BROWSEINCLUDEFILES
        If bNotBelowDomain = True Then GetFlags = GetFlags + BIF_DONTGOBELOWDOMAIN
        If bEdit = True Then GetFlags = GetFlags + BIF_EDITBOX
        If bAncestors = True Then GetFlags = GetFlags + BIF_RETURNFSANCESTORS
        If bDirectories = True Then GetFlags = GetFlags + BIF_RETURNONLYFSDIRS
        If bValidate = True Then GetFlags = GetFlags + BIF_VALIDATE
    End Function

    ' Resets the values to the defaults.
    Private Sub SetDefaults()
        bComputer = False
        bPrinter = False
        bFiles = False
        bNotBelowDomain = False
        bEdit = False
        bAncestors = False
        bDirectories = True
        bValidate = True
    End Sub

    'Press the func to browse for a specific folder under a specific location. 
    Public Function BrowseForFolder(ByVal hWndOwner As Integer) As Object
        Dim shell As New Shell32.Shell()
        Dim iFlags As Integer
        ' Defaults are reset on every call, so only BIF_RETURNONLYFSDIRS and BIF_VALIDATE are set:
        ' &H1 + &H20 = &H21.
        SetDefaults()
        iFlags = GetFlags()
        ' The dialog is shown with an empty title.
        Dim f As Shell32.Folder = shell.BrowseForFolder(hWndOwner, "", iFlags)
        ' Cancel gives no folder, and then an empty path.
        If f Is Nothing Then Return ""
        Return f.Items.Item.Path
    End Function

End Module
