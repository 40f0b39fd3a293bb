''' <summary>
''' Takes a registration name and code. Only a pair that License.validateRegCode accepts is stored;
''' anything else is refused with a message and nothing is stored.
''' </summary>
Partial Public Class RegisterDlg
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub OkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim name As String = Trim(NameBox.Text)
        Dim code As String = Trim(CodeBox.Text)
        If name = "" Or code = "" OrElse Not License.validateRegCode(name, code) Then
            MsgBox("The registration name or code is not valid.", MsgBoxStyle.Exclamation, "VBdocman .NET")
            Exit Sub
        End If
        License.licensedTo = name
        License.registrationCode = New RegCode
        License.registrationCode.code = code
        License.registrationCode.majorVersionIssued = License.getMajorVersionNumber()
        License.registrationCode.minorVersionIssued = License.getMinorVersionNumber()
        License.saveLicenseInfo()
        MsgBox("Thank you for registering VBdocman .NET.", MsgBoxStyle.Information, "VBdocman .NET")
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
