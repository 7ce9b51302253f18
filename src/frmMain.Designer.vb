<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DownloadFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.ChangeDownloadDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
        Me.ChangeMonitoringDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuEnableMonitoringDir = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuOriginalFileHandling = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuShowLogWindow = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuAlwaysOnTop = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuPlaySounds = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.fsw = New System.IO.FileSystemWatcher
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.lnkCancel = New System.Windows.Forms.LinkLabel
        Me.pb = New System.Windows.Forms.ProgressBar
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.fsw, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DownloadFileToolStripMenuItem, Me.ToolStripMenuItem5, Me.ChangeDownloadDirectoryToolStripMenuItem, Me.ToolStripMenuItem2, Me.ChangeMonitoringDirectoryToolStripMenuItem, Me.mnuEnableMonitoringDir, Me.ToolStripMenuItem3, Me.mnuOriginalFileHandling, Me.ToolStripMenuItem4, Me.mnuShowLogWindow, Me.mnuAlwaysOnTop, Me.mnuPlaySounds, Me.ToolStripMenuItem1, Me.ExitToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(251, 254)
        '
        'DownloadFileToolStripMenuItem
        '
        Me.DownloadFileToolStripMenuItem.Name = "DownloadFileToolStripMenuItem"
        Me.DownloadFileToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.DownloadFileToolStripMenuItem.Text = "Download &File from the Internet..."
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(247, 6)
        '
        'ChangeDownloadDirectoryToolStripMenuItem
        '
        Me.ChangeDownloadDirectoryToolStripMenuItem.Name = "ChangeDownloadDirectoryToolStripMenuItem"
        Me.ChangeDownloadDirectoryToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.ChangeDownloadDirectoryToolStripMenuItem.Text = "&Change Download Directory..."
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(247, 6)
        '
        'ChangeMonitoringDirectoryToolStripMenuItem
        '
        Me.ChangeMonitoringDirectoryToolStripMenuItem.Name = "ChangeMonitoringDirectoryToolStripMenuItem"
        Me.ChangeMonitoringDirectoryToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.ChangeMonitoringDirectoryToolStripMenuItem.Text = "Change &Monitoring Directory..."
        '
        'mnuEnableMonitoringDir
        '
        Me.mnuEnableMonitoringDir.CheckOnClick = True
        Me.mnuEnableMonitoringDir.Name = "mnuEnableMonitoringDir"
        Me.mnuEnableMonitoringDir.Size = New System.Drawing.Size(250, 22)
        Me.mnuEnableMonitoringDir.Text = "Enable Monitoring &Directory"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(247, 6)
        '
        'mnuOriginalFileHandling
        '
        Me.mnuOriginalFileHandling.Name = "mnuOriginalFileHandling"
        Me.mnuOriginalFileHandling.Size = New System.Drawing.Size(250, 22)
        Me.mnuOriginalFileHandling.Text = "&Original File Handling Settings..."
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(247, 6)
        '
        'mnuShowLogWindow
        '
        Me.mnuShowLogWindow.CheckOnClick = True
        Me.mnuShowLogWindow.Name = "mnuShowLogWindow"
        Me.mnuShowLogWindow.ShortcutKeys = System.Windows.Forms.Keys.F4
        Me.mnuShowLogWindow.Size = New System.Drawing.Size(250, 22)
        Me.mnuShowLogWindow.Text = "&Show Log Window"
        '
        'mnuAlwaysOnTop
        '
        Me.mnuAlwaysOnTop.CheckOnClick = True
        Me.mnuAlwaysOnTop.Name = "mnuAlwaysOnTop"
        Me.mnuAlwaysOnTop.Size = New System.Drawing.Size(250, 22)
        Me.mnuAlwaysOnTop.Text = "Always on &Top"
        '
        'mnuPlaySounds
        '
        Me.mnuPlaySounds.CheckOnClick = True
        Me.mnuPlaySounds.Name = "mnuPlaySounds"
        Me.mnuPlaySounds.Size = New System.Drawing.Size(250, 22)
        Me.mnuPlaySounds.Text = "&Play Sounds"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(247, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.F4), System.Windows.Forms.Keys)
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(250, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'fsw
        '
        Me.fsw.EnableRaisingEvents = True
        Me.fsw.NotifyFilter = CType(((((((System.IO.NotifyFilters.FileName Or System.IO.NotifyFilters.DirectoryName) _
                    Or System.IO.NotifyFilters.Attributes) _
                    Or System.IO.NotifyFilters.Size) _
                    Or System.IO.NotifyFilters.LastWrite) _
                    Or System.IO.NotifyFilters.LastAccess) _
                    Or System.IO.NotifyFilters.CreationTime) _
                    Or System.IO.NotifyFilters.Security, System.IO.NotifyFilters)
        Me.fsw.SynchronizingObject = Me
        '
        'Panel1
        '
        Me.Panel1.AllowDrop = True
        Me.Panel1.BackgroundImage = My.Resources.Resources.Grassy_Hill
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.Panel1.Controls.Add(Me.RadioButton1)
        Me.Panel1.Controls.Add(Me.lnkCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(300, 189)
        Me.Panel1.TabIndex = 0
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.BackColor = System.Drawing.Color.Transparent
        Me.RadioButton1.Checked = True
        Me.RadioButton1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.RadioButton1.Location = New System.Drawing.Point(2, 2)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(14, 13)
        Me.RadioButton1.TabIndex = 1
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.UseVisualStyleBackColor = False
        '
        'lnkCancel
        '
        Me.lnkCancel.ActiveLinkColor = System.Drawing.Color.Silver
        Me.lnkCancel.AutoSize = True
        Me.lnkCancel.BackColor = System.Drawing.Color.Transparent
        Me.lnkCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lnkCancel.LinkColor = System.Drawing.Color.White
        Me.lnkCancel.Location = New System.Drawing.Point(248, 157)
        Me.lnkCancel.Name = "lnkCancel"
        Me.lnkCancel.Size = New System.Drawing.Size(39, 13)
        Me.lnkCancel.TabIndex = 0
        Me.lnkCancel.TabStop = True
        Me.lnkCancel.Text = "Cancel"
        Me.lnkCancel.Visible = False
        Me.lnkCancel.VisitedLinkColor = System.Drawing.Color.White
        '
        'pb
        '
        Me.pb.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pb.Location = New System.Drawing.Point(0, 173)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(300, 16)
        Me.pb.TabIndex = 2
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 189)
        Me.Controls.Add(Me.pb)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Sims 2 RoboFileMaid 3000"
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.fsw, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ChangeDownloadDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOriginalFileHandling As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuShowLogWindow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lnkCancel As System.Windows.Forms.LinkLabel
    Friend WithEvents mnuAlwaysOnTop As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuPlaySounds As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents fsw As System.IO.FileSystemWatcher
    Friend WithEvents ChangeMonitoringDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuEnableMonitoringDir As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DownloadFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents pb As System.Windows.Forms.ProgressBar

End Class
