''' <summary>
''' Tells how many days of the trial were used and offers to register. The register button ends
''' the dialog with DialogResult.Yes, the other button with Cancel.
''' </summary>
Partial Public Class TrialDlg
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub TrialDlg_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim days As Integer = DateProcessor.getActualUsingDays()
        Label1.Text = "This is an unregistered copy of VBdocman .NET." & vbCrLf & vbCrLf & _
                      "You have used it for " & CStr(days) & " of " & CStr(License.trialPeriod) & " days of the trial period."
        If days > License.trialPeriod Then
            Label1.Text &= vbCrLf & "The trial period has ended. Please register."
        End If
    End Sub

End Class
