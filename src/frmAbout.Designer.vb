Partial Class frmAbout
  Inherits System.Windows.Forms.Form

  Private components As System.ComponentModel.IContainer

  <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    Me.lblTitle = New System.Windows.Forms.Label
    Me.lblVersion = New System.Windows.Forms.Label
    Me.cmdOK = New System.Windows.Forms.Button
    Me.SuspendLayout()
    '
    'lblTitle
    '
    Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
    Me.lblTitle.Location = New System.Drawing.Point(12, 12)
    Me.lblTitle.Name = "lblTitle"
    Me.lblTitle.Size = New System.Drawing.Size(256, 24)
    Me.lblTitle.TabIndex = 0
    '
    'lblVersion
    '
    Me.lblVersion.Location = New System.Drawing.Point(12, 44)
    Me.lblVersion.Name = "lblVersion"
    Me.lblVersion.Size = New System.Drawing.Size(256, 16)
    Me.lblVersion.TabIndex = 1
    '
    'cmdOK
    '
    Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.cmdOK.Location = New System.Drawing.Point(193, 72)
    Me.cmdOK.Name = "cmdOK"
    Me.cmdOK.Size = New System.Drawing.Size(75, 23)
    Me.cmdOK.TabIndex = 2
    Me.cmdOK.Text = "OK"
    '
    'frmAbout
    '
    Me.AcceptButton = Me.cmdOK
    Me.ClientSize = New System.Drawing.Size(280, 107)
    Me.Controls.Add(Me.lblTitle)
    Me.Controls.Add(Me.lblVersion)
    Me.Controls.Add(Me.cmdOK)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmAbout"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "About"
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents lblTitle As System.Windows.Forms.Label
  Friend WithEvents lblVersion As System.Windows.Forms.Label
  Friend WithEvents cmdOK As System.Windows.Forms.Button

End Class
