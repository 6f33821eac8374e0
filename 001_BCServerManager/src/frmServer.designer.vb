<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmServer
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmServer))
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.gbServerPorts = New System.Windows.Forms.GroupBox()
        Me.txtConsolePort = New System.Windows.Forms.TextBox()
        Me.txtClientPort = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnStopService = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnChange = New System.Windows.Forms.Button()
        Me.cmnuPUIcon = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuService = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.mnuExit = New System.Windows.Forms.ToolStripMenuItem()
        Me.NotifyIconBC = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TmrService = New System.Windows.Forms.Timer(Me.components)
        Me.ilsIcon = New System.Windows.Forms.ImageList(Me.components)
        Me.gbBCMode = New System.Windows.Forms.GroupBox()
        Me.rbUser = New System.Windows.Forms.RadioButton()
        Me.rbComputer = New System.Windows.Forms.RadioButton()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.gbServerPorts.SuspendLayout()
        Me.cmnuPUIcon.SuspendLayout()
        Me.gbBCMode.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(177, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Crimson
        Me.lblTitle.Location = New System.Drawing.Point(61, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(234, 18)
        Me.lblTitle.TabIndex = 7
        Me.lblTitle.Text = "BrowseControl Server Manager"
        '
        'gbServerPorts
        '
        Me.gbServerPorts.Controls.Add(Me.txtConsolePort)
        Me.gbServerPorts.Controls.Add(Me.txtClientPort)
        Me.gbServerPorts.Controls.Add(Me.Label3)
        Me.gbServerPorts.Controls.Add(Me.Label2)
        Me.gbServerPorts.Location = New System.Drawing.Point(8, 81)
        Me.gbServerPorts.Name = "gbServerPorts"
        Me.gbServerPorts.Size = New System.Drawing.Size(353, 91)
        Me.gbServerPorts.TabIndex = 8
        Me.gbServerPorts.TabStop = False
        Me.gbServerPorts.Text = "Server Ports"
        '
        'txtConsolePort
        '
        Me.txtConsolePort.Location = New System.Drawing.Point(141, 55)
        Me.txtConsolePort.MaxLength = 5
        Me.txtConsolePort.Name = "txtConsolePort"
        Me.txtConsolePort.ReadOnly = True
        Me.txtConsolePort.Size = New System.Drawing.Size(142, 20)
        Me.txtConsolePort.TabIndex = 6
        '
        'txtClientPort
        '
        Me.txtClientPort.Location = New System.Drawing.Point(141, 24)
        Me.txtClientPort.MaxLength = 5
        Me.txtClientPort.Name = "txtClientPort"
        Me.txtClientPort.ReadOnly = True
        Me.txtClientPort.Size = New System.Drawing.Size(142, 20)
        Me.txtClientPort.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(70, 58)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(67, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Console Port"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(70, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Client Port"
        '
        'btnStopService
        '
        Me.btnStopService.Location = New System.Drawing.Point(99, 179)
        Me.btnStopService.Name = "btnStopService"
        Me.btnStopService.Size = New System.Drawing.Size(106, 21)
        Me.btnStopService.TabIndex = 3
        Me.btnStopService.Text = "Stop Ser&vice"
        Me.btnStopService.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnStopService.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(288, 179)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 21)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "&Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnChange
        '
        Me.btnChange.Location = New System.Drawing.Point(8, 179)
        Me.btnChange.Name = "btnChange"
        Me.btnChange.Size = New System.Drawing.Size(87, 21)
        Me.btnChange.TabIndex = 1
        Me.btnChange.Text = "Chan&ge"
        Me.btnChange.UseVisualStyleBackColor = True
        '
        'cmnuPUIcon
        '
        Me.cmnuPUIcon.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen, Me.ToolStripSeparator1, Me.mnuService, Me.ToolStripSeparator2, Me.mnuExit})
        Me.cmnuPUIcon.Name = "cmnuPUIcon"
        Me.cmnuPUIcon.Size = New System.Drawing.Size(134, 82)
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.Size = New System.Drawing.Size(133, 22)
        Me.mnuOpen.Text = "Open"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(130, 6)
        '
        'mnuService
        '
        Me.mnuService.Name = "mnuService"
        Me.mnuService.Size = New System.Drawing.Size(133, 22)
        Me.mnuService.Text = "Stop service"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(130, 6)
        '
        'mnuExit
        '
        Me.mnuExit.Name = "mnuExit"
        Me.mnuExit.Size = New System.Drawing.Size(133, 22)
        Me.mnuExit.Text = "Exit"
        '
        'NotifyIconBC
        '
        Me.NotifyIconBC.ContextMenuStrip = Me.cmnuPUIcon
        Me.NotifyIconBC.Text = "NotifyIconBC"
        Me.NotifyIconBC.Visible = True
        '
        'TmrService
        '
        Me.TmrService.Interval = 3000
        '
        'ilsIcon
        '
        Me.ilsIcon.ImageStream = CType(resources.GetObject("ilsIcon.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilsIcon.TransparentColor = System.Drawing.Color.Transparent
        Me.ilsIcon.Images.SetKeyName(0, "BC2.ICO")
        '
        'gbBCMode
        '
        Me.gbBCMode.Controls.Add(Me.rbUser)
        Me.gbBCMode.Controls.Add(Me.rbComputer)
        Me.gbBCMode.Location = New System.Drawing.Point(8, 41)
        Me.gbBCMode.Name = "gbBCMode"
        Me.gbBCMode.Size = New System.Drawing.Size(353, 38)
        Me.gbBCMode.TabIndex = 9
        Me.gbBCMode.TabStop = False
        Me.gbBCMode.Text = "Server Mode"
        '
        'rbUser
        '
        Me.rbUser.AutoSize = True
        Me.rbUser.Location = New System.Drawing.Point(196, 13)
        Me.rbUser.Name = "rbUser"
        Me.rbUser.Size = New System.Drawing.Size(47, 17)
        Me.rbUser.TabIndex = 1
        Me.rbUser.TabStop = True
        Me.rbUser.Text = "User"
        Me.rbUser.UseVisualStyleBackColor = True
        '
        'rbComputer
        '
        Me.rbComputer.AutoSize = True
        Me.rbComputer.Location = New System.Drawing.Point(74, 13)
        Me.rbComputer.Name = "rbComputer"
        Me.rbComputer.Size = New System.Drawing.Size(70, 17)
        Me.rbComputer.TabIndex = 0
        Me.rbComputer.TabStop = True
        Me.rbComputer.Text = "Computer"
        Me.rbComputer.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(209, 179)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 21)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'frmServer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 203)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.gbBCMode)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.gbServerPorts)
        Me.Controls.Add(Me.btnStopService)
        Me.Controls.Add(Me.btnChange)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmServer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "BrowseControl Server Manager"
        Me.gbServerPorts.ResumeLayout(False)
        Me.gbServerPorts.PerformLayout()
        Me.cmnuPUIcon.ResumeLayout(False)
        Me.gbBCMode.ResumeLayout(False)
        Me.gbBCMode.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents gbServerPorts As System.Windows.Forms.GroupBox
    Friend WithEvents btnStopService As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnChange As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtConsolePort As System.Windows.Forms.TextBox
    Friend WithEvents txtClientPort As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmnuPUIcon As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuService As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NotifyIconBC As System.Windows.Forms.NotifyIcon
    Friend WithEvents TmrService As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ilsIcon As System.Windows.Forms.ImageList
    Friend WithEvents gbBCMode As System.Windows.Forms.GroupBox
    Friend WithEvents rbUser As System.Windows.Forms.RadioButton
    Friend WithEvents rbComputer As System.Windows.Forms.RadioButton
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
