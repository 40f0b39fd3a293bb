Partial Public Class About

    Private components As System.ComponentModel.IContainer

    Friend WithEvents ProductLabel As System.Windows.Forms.Label
    Friend WithEvents VersionLabel As System.Windows.Forms.Label
    Friend WithEvents RegisteredLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ProductLabel = New System.Windows.Forms.Label
        Me.VersionLabel = New System.Windows.Forms.Label
        Me.RegisteredLabel = New System.Windows.Forms.Label
        Me.OkButton = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ProductLabel
        '
        Me.ProductLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.ProductLabel.Location = New System.Drawing.Point(12, 12)
        Me.ProductLabel.Name = "ProductLabel"
        Me.ProductLabel.Size = New System.Drawing.Size(280, 24)
        Me.ProductLabel.TabIndex = 0
        Me.ProductLabel.Text = "VBdocman .NET"
        '
        'VersionLabel
        '
        Me.VersionLabel.Location = New System.Drawing.Point(12, 44)
        Me.VersionLabel.Name = "VersionLabel"
        Me.VersionLabel.Size = New System.Drawing.Size(280, 16)
        Me.VersionLabel.TabIndex = 1
        '
        'RegisteredLabel
        '
        Me.RegisteredLabel.Location = New System.Drawing.Point(12, 68)
        Me.RegisteredLabel.Name = "RegisteredLabel"
        Me.RegisteredLabel.Size = New System.Drawing.Size(280, 16)
        Me.RegisteredLabel.TabIndex = 2
        '
        'OkButton
        '
        Me.OkButton.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OkButton.Location = New System.Drawing.Point(212, 96)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(80, 28)
        Me.OkButton.TabIndex = 3
        Me.OkButton.Text = "OK"
        '
        'About
        '
        Me.AcceptButton = Me.OkButton
        Me.CancelButton = Me.OkButton
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(304, 136)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.OkButton, Me.RegisteredLabel, Me.VersionLabel, Me.ProductLabel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "About"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "About VBdocman .NET"
        Me.ResumeLayout(False)

    End Sub

End Class
