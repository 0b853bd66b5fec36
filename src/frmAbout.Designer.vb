<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.lblTitle = New System.Windows.Forms.Label
    Me.lblVersion = New System.Windows.Forms.Label
    Me.btnOK = New System.Windows.Forms.Button
    Me.SuspendLayout()
    '
    'lblTitle
    '
    Me.lblTitle.AutoSize = True
    Me.lblTitle.Location = New System.Drawing.Point(12, 12)
    Me.lblTitle.Name = "lblTitle"
    '
    'lblVersion
    '
    Me.lblVersion.AutoSize = True
    Me.lblVersion.Location = New System.Drawing.Point(12, 35)
    Me.lblVersion.Name = "lblVersion"
    '
    'btnOK
    '
    Me.btnOK.Location = New System.Drawing.Point(187, 58)
    Me.btnOK.Name = "btnOK"
    Me.btnOK.Size = New System.Drawing.Size(75, 23)
    Me.btnOK.Text = "OK"
    '
    'frmAbout
    '
    Me.AcceptButton = Me.btnOK
    Me.ClientSize = New System.Drawing.Size(274, 93)
    Me.Controls.Add(Me.lblTitle)
    Me.Controls.Add(Me.lblVersion)
    Me.Controls.Add(Me.btnOK)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmAbout"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "About"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button

End Class
