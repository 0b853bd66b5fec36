<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRTCWMapDownloader
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRTCWMapDownloader))
    Me.fswMaps = New System.IO.FileSystemWatcher
    Me.gpbDownloads = New System.Windows.Forms.GroupBox
    Me.lblFile = New System.Windows.Forms.Label
    Me.lblBTotal = New System.Windows.Forms.Label
    Me.lblBDownloaded = New System.Windows.Forms.Label
    Me.pbStatus = New System.Windows.Forms.ProgressBar
    Me.niTray = New System.Windows.Forms.NotifyIcon(Me.components)
    Me.cmsTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
    Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
    Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
    Me.tmrProcessScanner = New System.Windows.Forms.Timer(Me.components)
    CType(Me.fswMaps, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.gpbDownloads.SuspendLayout()
    Me.cmsTray.SuspendLayout()
    Me.SuspendLayout()
    '
    'fswMaps
    '
    Me.fswMaps.EnableRaisingEvents = True
    Me.fswMaps.Filter = "*.pk3.tmp"
    Me.fswMaps.SynchronizingObject = Me
    '
    'gpbDownloads
    '
    Me.gpbDownloads.Controls.Add(Me.lblFile)
    Me.gpbDownloads.Controls.Add(Me.lblBTotal)
    Me.gpbDownloads.Controls.Add(Me.lblBDownloaded)
    Me.gpbDownloads.Controls.Add(Me.pbStatus)
    Me.gpbDownloads.Location = New System.Drawing.Point(12, 12)
    Me.gpbDownloads.Name = "gpbDownloads"
    Me.gpbDownloads.Size = New System.Drawing.Size(311, 89)
    Me.gpbDownloads.TabIndex = 3
    Me.gpbDownloads.TabStop = False
    Me.gpbDownloads.Text = "Downloads"
    '
    'lblFile
    '
    Me.lblFile.AutoSize = True
    Me.lblFile.Location = New System.Drawing.Point(53, 16)
    Me.lblFile.Name = "lblFile"
    Me.lblFile.Size = New System.Drawing.Size(26, 13)
    Me.lblFile.TabIndex = 3
    Me.lblFile.Text = "File:"
    '
    'lblBTotal
    '
    Me.lblBTotal.AutoSize = True
    Me.lblBTotal.Location = New System.Drawing.Point(24, 42)
    Me.lblBTotal.Name = "lblBTotal"
    Me.lblBTotal.Size = New System.Drawing.Size(55, 13)
    Me.lblBTotal.TabIndex = 2
    Me.lblBTotal.Text = "Total size:"
    '
    'lblBDownloaded
    '
    Me.lblBDownloaded.AutoSize = True
    Me.lblBDownloaded.Location = New System.Drawing.Point(9, 29)
    Me.lblBDownloaded.Name = "lblBDownloaded"
    Me.lblBDownloaded.Size = New System.Drawing.Size(70, 13)
    Me.lblBDownloaded.TabIndex = 1
    Me.lblBDownloaded.Text = "Downloaded:"
    '
    'pbStatus
    '
    Me.pbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.pbStatus.Location = New System.Drawing.Point(6, 60)
    Me.pbStatus.Name = "pbStatus"
    Me.pbStatus.Size = New System.Drawing.Size(299, 23)
    Me.pbStatus.TabIndex = 0
    '
    'niTray
    '
    Me.niTray.ContextMenuStrip = Me.cmsTray
    Me.niTray.Icon = CType(resources.GetObject("niTray.Icon"), System.Drawing.Icon)
    Me.niTray.Text = "RTCW Map Downloader"
    Me.niTray.Visible = True
    '
    'cmsTray
    '
    Me.cmsTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.ExitToolStripMenuItem})
    Me.cmsTray.Name = "cmsTray"
    Me.cmsTray.ShowImageMargin = False
    Me.cmsTray.ShowItemToolTips = False
    Me.cmsTray.Size = New System.Drawing.Size(90, 48)
    '
    'AboutToolStripMenuItem
    '
    Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
    Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(89, 22)
    Me.AboutToolStripMenuItem.Text = "About"
    '
    'ExitToolStripMenuItem
    '
    Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
    Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(89, 22)
    Me.ExitToolStripMenuItem.Text = "Exit"
    '
    'tmrProcessScanner
    '
    Me.tmrProcessScanner.Enabled = True
    Me.tmrProcessScanner.Interval = 1000
    '
    'frmRTCWMapDownloader
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(335, 113)
    Me.Controls.Add(Me.gpbDownloads)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmRTCWMapDownloader"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "Downloading PK3 file..."
    CType(Me.fswMaps, System.ComponentModel.ISupportInitialize).EndInit()
    Me.gpbDownloads.ResumeLayout(False)
    Me.gpbDownloads.PerformLayout()
    Me.cmsTray.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
    Friend WithEvents fswMaps As System.IO.FileSystemWatcher
    Friend WithEvents gpbDownloads As System.Windows.Forms.GroupBox
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents lblBTotal As System.Windows.Forms.Label
    Friend WithEvents lblBDownloaded As System.Windows.Forms.Label
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents niTray As System.Windows.Forms.NotifyIcon
    Friend WithEvents cmsTray As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tmrProcessScanner As System.Windows.Forms.Timer
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
