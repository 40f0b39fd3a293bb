Partial Public Class TrialDlg

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RegisterButton As System.Windows.Forms.Button
    Friend WithEvents ContinueButton As System.Windows.Forms.Button

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.RegisterButton = New System.Windows.Forms.Button
        Me.ContinueButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(320, 80)
        Me.Label1.TabIndex = 0
        '
        'RegisterButton
        '
        Me.RegisterButton.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.RegisterButton.Location = New System.Drawing.Point(132, 100)
        Me.RegisterButton.Name = "RegisterButton"
        Me.RegisterButton.Size = New System.Drawing.Size(96, 28)
        Me.RegisterButton.TabIndex = 1
        Me.RegisterButton.Text = "Register..."
        '
        'ContinueButton
        '
        Me.ContinueButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ContinueButton.Location = New System.Drawing.Point(236, 100)
        Me.ContinueButton.Name = "ContinueButton"
        Me.ContinueButton.Size = New System.Drawing.Size(96, 28)
        Me.ContinueButton.TabIndex = 2
        Me.ContinueButton.Text = "Continue"
        '
        'TrialDlg
        '
        Me.AcceptButton = Me.RegisterButton
        Me.CancelButton = Me.ContinueButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(344, 140)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ContinueButton, Me.RegisterButton, Me.Label1})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TrialDlg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VBdocman .NET - trial version"
        Me.ResumeLayout(False)

    End Sub

End Class
