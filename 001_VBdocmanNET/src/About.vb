''' <summary>
''' Shows the product name, its version and to whom it is registered, or that it is not.
''' </summary>
Partial Public Class About
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub About_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        VersionLabel.Text = "Version " & CStr(License.getMajorVersionNumber()) & "." & CStr(License.getMinorVersionNumber())
        If License.isRegistered() Then
            RegisteredLabel.Text = "Registered to: " & License.licensedTo
        Else
            RegisteredLabel.Text = "Unregistered copy"
        End If
    End Sub

End Class
