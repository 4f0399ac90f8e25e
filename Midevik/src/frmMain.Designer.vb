<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.sstConnection = New System.Windows.Forms.StatusStrip()
        Me.tslUSB = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslIfxIcon = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslIfxInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslChipIcon = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslChipStat = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslChipInfo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tstButtons = New System.Windows.Forms.ToolStrip()
        Me.tsbWrite = New System.Windows.Forms.ToolStripButton()
        Me.tsbRead = New System.Windows.Forms.ToolStripButton()
        Me.tsbOpen = New System.Windows.Forms.ToolStripButton()
        Me.tsbSave = New System.Windows.Forms.ToolStripButton()
        Me.tsbAbout = New System.Windows.Forms.ToolStripButton()
        Me.tsbAuto = New System.Windows.Forms.ToolStripButton()
        Me.tsbDemo = New System.Windows.Forms.ToolStripButton()
        Me.tslAuto = New System.Windows.Forms.ToolStripLabel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.theTooltip = New System.Windows.Forms.ToolTip(Me.components)
        Me.pcbLogo = New System.Windows.Forms.PictureBox()
        Me.sfd = New System.Windows.Forms.SaveFileDialog()
        Me.ofd = New System.Windows.Forms.OpenFileDialog()
        Me.pnl = New System.Windows.Forms.Panel()
        Me.sstConnection.SuspendLayout()
        Me.tstButtons.SuspendLayout()
        CType(Me.pcbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl.SuspendLayout()
        Me.SuspendLayout()
        '
        'sstConnection
        '
        Me.sstConnection.AccessibleDescription = "Showing connection info"
        Me.sstConnection.AccessibleName = "Staus strip"
        Me.sstConnection.AccessibleRole = System.Windows.Forms.AccessibleRole.StatusBar
        Me.sstConnection.GripStyle = System.Windows.Forms.ToolStripGripStyle.Visible
        Me.sstConnection.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tslUSB, Me.tslIfxIcon, Me.tslIfxInfo, Me.tslChipIcon, Me.tslChipStat, Me.tslChipInfo})
        Me.sstConnection.Location = New System.Drawing.Point(0, 364)
        Me.sstConnection.Name = "sstConnection"
        Me.sstConnection.Padding = New System.Windows.Forms.Padding(1, 0, 24, 0)
        Me.sstConnection.Size = New System.Drawing.Size(710, 22)
        Me.sstConnection.TabIndex = 0
        Me.sstConnection.Text = "StatusStrip1"
        '
        'tslUSB
        '
        Me.tslUSB.AccessibleDescription = "Icon to illustrate that the info on the right is about the hardware interface"
        Me.tslUSB.AccessibleName = "USB-cable icon"
        Me.tslUSB.BackColor = System.Drawing.Color.Transparent
        Me.tslUSB.Image = My.Resources.Resources.cable
        Me.tslUSB.Margin = New System.Windows.Forms.Padding(20, 3, 0, 2)
        Me.tslUSB.Name = "tslUSB"
        Me.tslUSB.Size = New System.Drawing.Size(16, 17)
        Me.tslUSB.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'tslIfxIcon
        '
        Me.tslIfxIcon.AccessibleDescription = "Checked if connected"
        Me.tslIfxIcon.AccessibleName = "Interface checkbox"
        Me.tslIfxIcon.BackColor = System.Drawing.Color.Transparent
        Me.tslIfxIcon.Image = My.Resources.Resources.round
        Me.tslIfxIcon.Name = "tslIfxIcon"
        Me.tslIfxIcon.Size = New System.Drawing.Size(16, 17)
        Me.tslIfxIcon.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'tslIfxInfo
        '
        Me.tslIfxInfo.AccessibleDescription = "Name and serial number of the interface. Version numbers of library and driver."
        Me.tslIfxInfo.AccessibleName = "Interface info"
        Me.tslIfxInfo.BackColor = System.Drawing.Color.Transparent
        Me.tslIfxInfo.Name = "tslIfxInfo"
        Me.tslIfxInfo.Size = New System.Drawing.Size(327, 17)
        Me.tslIfxInfo.Spring = True
        Me.tslIfxInfo.Text = "Disconnected"
        Me.tslIfxInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tslChipIcon
        '
        Me.tslChipIcon.AccessibleDescription = "Icon to illustrate the info on the right is about the chip"
        Me.tslChipIcon.AccessibleName = "chip icon"
        Me.tslChipIcon.BackColor = System.Drawing.Color.Transparent
        Me.tslChipIcon.Image = My.Resources.Resources.processor
        Me.tslChipIcon.Name = "tslChipIcon"
        Me.tslChipIcon.Size = New System.Drawing.Size(16, 17)
        Me.tslChipIcon.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'tslChipStat
        '
        Me.tslChipStat.AccessibleDescription = "Checked if connected"
        Me.tslChipStat.AccessibleName = "Chip checkbox"
        Me.tslChipStat.BackColor = System.Drawing.Color.Transparent
        Me.tslChipStat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tslChipStat.Image = My.Resources.Resources.round
        Me.tslChipStat.Name = "tslChipStat"
        Me.tslChipStat.Size = New System.Drawing.Size(16, 17)
        Me.tslChipStat.Text = "Chip stat"
        Me.tslChipStat.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'tslChipInfo
        '
        Me.tslChipInfo.AccessibleDescription = "Type number, protocol and address (in case of I²C)"
        Me.tslChipInfo.AccessibleName = "Chip info"
        Me.tslChipInfo.AutoSize = False
        Me.tslChipInfo.BackColor = System.Drawing.Color.Transparent
        Me.tslChipInfo.Name = "tslChipInfo"
        Me.tslChipInfo.Size = New System.Drawing.Size(274, 17)
        Me.tslChipInfo.Text = "No device connected"
        Me.tslChipInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.tslChipInfo.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay
        '
        'tstButtons
        '
        Me.tstButtons.AccessibleDescription = "Toolbar showing buton icons"
        Me.tstButtons.AccessibleName = "Toolbar"
        Me.tstButtons.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.tstButtons.CanOverflow = False
        Me.tstButtons.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tstButtons.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbWrite, Me.tsbRead, Me.tsbOpen, Me.tsbSave, Me.tsbAbout, Me.tsbAuto, Me.tsbDemo, Me.tslAuto})
        Me.tstButtons.Location = New System.Drawing.Point(0, 0)
        Me.tstButtons.Name = "tstButtons"
        Me.tstButtons.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.tstButtons.Size = New System.Drawing.Size(710, 31)
        Me.tstButtons.TabIndex = 1
        Me.tstButtons.Text = "ToolStrip"
        '
        'tsbWrite
        '
        Me.tsbWrite.AccessibleDescription = "Write all registers with pending changes"
        Me.tsbWrite.AccessibleName = "Write"
        Me.tsbWrite.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbWrite.Image = My.Resources.Resources.download
        Me.tsbWrite.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbWrite.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbWrite.Name = "tsbWrite"
        Me.tsbWrite.Size = New System.Drawing.Size(28, 28)
        Me.tsbWrite.Text = "Write changes to the chip (F6)"
        '
        'tsbRead
        '
        Me.tsbRead.AccessibleDescription = "Read all registers"
        Me.tsbRead.AccessibleName = "Read"
        Me.tsbRead.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRead.Image = My.Resources.Resources.upload
        Me.tsbRead.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbRead.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRead.Margin = New System.Windows.Forms.Padding(0, 1, 20, 2)
        Me.tsbRead.Name = "tsbRead"
        Me.tsbRead.Size = New System.Drawing.Size(28, 28)
        Me.tsbRead.Text = "Read all registers from the chip (F5)"
        '
        'tsbOpen
        '
        Me.tsbOpen.AccessibleDescription = "Open a memory initialization file"
        Me.tsbOpen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbOpen.Image = My.Resources.Resources.folder
        Me.tsbOpen.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbOpen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOpen.Margin = New System.Windows.Forms.Padding(20, 1, 0, 2)
        Me.tsbOpen.Name = "tsbOpen"
        Me.tsbOpen.Size = New System.Drawing.Size(28, 28)
        Me.tsbOpen.Text = "Open a Memory Initialization File (Ctrl + O)"
        '
        'tsbSave
        '
        Me.tsbSave.AccessibleDescription = "Store all registers in a memory initialization file"
        Me.tsbSave.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbSave.Image = My.Resources.Resources.file
        Me.tsbSave.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbSave.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbSave.Margin = New System.Windows.Forms.Padding(0, 1, 20, 2)
        Me.tsbSave.Name = "tsbSave"
        Me.tsbSave.Size = New System.Drawing.Size(28, 28)
        Me.tsbSave.Text = "Save the registers content in a Memory Initailzation File (Ctrl + S)"
        '
        'tsbAbout
        '
        Me.tsbAbout.AccessibleDescription = "Info about this application"
        Me.tsbAbout.AccessibleName = "Aboout"
        Me.tsbAbout.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbAbout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAbout.Image = My.Resources.Resources.about
        Me.tsbAbout.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbAbout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAbout.Margin = New System.Windows.Forms.Padding(20, 1, 0, 2)
        Me.tsbAbout.Name = "tsbAbout"
        Me.tsbAbout.Size = New System.Drawing.Size(28, 28)
        Me.tsbAbout.Text = "About"
        Me.tsbAbout.ToolTipText = "About this program (?)"
        '
        'tsbAuto
        '
        Me.tsbAuto.AccessibleDescription = "Automatically write changes to the chip and periodically read the chip."
        Me.tsbAuto.AccessibleName = "Auto write and read"
        Me.tsbAuto.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tsbAuto.Checked = True
        Me.tsbAuto.CheckOnClick = True
        Me.tsbAuto.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsbAuto.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbAuto.Image = CType(resources.GetObject("tsbAuto.Image"), System.Drawing.Image)
        Me.tsbAuto.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbAuto.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbAuto.Margin = New System.Windows.Forms.Padding(0, 1, 20, 2)
        Me.tsbAuto.Name = "tsbAuto"
        Me.tsbAuto.Size = New System.Drawing.Size(28, 28)
        Me.tsbAuto.Text = "Write changes automatically and read periodically (F8) "
        '
        'tsbDemo
        '
        Me.tsbDemo.CheckOnClick = True
        Me.tsbDemo.Image = My.Resources.Resources.play
        Me.tsbDemo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbDemo.Margin = New System.Windows.Forms.Padding(20, 1, 0, 2)
        Me.tsbDemo.Name = "tsbDemo"
        Me.tsbDemo.Size = New System.Drawing.Size(67, 28)
        Me.tsbDemo.Text = "Demo"
        Me.tsbDemo.ToolTipText = "Demonstrates the operation of On Demand mode. "
        '
        'tslAuto
        '
        Me.tslAuto.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.tslAuto.BackColor = System.Drawing.Color.Transparent
        Me.tslAuto.Name = "tslAuto"
        Me.tslAuto.Size = New System.Drawing.Size(146, 28)
        Me.tslAuto.Text = "Synchronize automatically"
        '
        'lblTitle
        '
        Me.lblTitle.AccessibleDescription = "The two type numbers this program is designed for."
        Me.lblTitle.AccessibleName = "Typenumbers"
        Me.lblTitle.AccessibleRole = System.Windows.Forms.AccessibleRole.StaticText
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTitle.Location = New System.Drawing.Point(413, 20)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(292, 25)
        Me.lblTitle.TabIndex = 3
        Me.lblTitle.Text = "Battery Manager"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'theTooltip
        '
        '
        'pcbLogo
        '
        Me.pcbLogo.AccessibleDescription = "Company logo"
        Me.pcbLogo.AccessibleName = "Mitania logo"
        Me.pcbLogo.AccessibleRole = System.Windows.Forms.AccessibleRole.Graphic
        Me.pcbLogo.Image = My.Resources.Resources.Mitania_logo
        Me.pcbLogo.ImageLocation = ""
        Me.pcbLogo.Location = New System.Drawing.Point(10, 10)
        Me.pcbLogo.Margin = New System.Windows.Forms.Padding(0)
        Me.pcbLogo.Name = "pcbLogo"
        Me.pcbLogo.Size = New System.Drawing.Size(201, 48)
        Me.pcbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pcbLogo.TabIndex = 2
        Me.pcbLogo.TabStop = False
        '
        'sfd
        '
        Me.sfd.DefaultExt = "mif"
        Me.sfd.FileName = "nmbx100AB.mif"
        Me.sfd.Filter = "MIF files|*.mif|All files|*.*"
        Me.sfd.SupportMultiDottedExtensions = True
        Me.sfd.Title = "Save to MIF"
        '
        'ofd
        '
        Me.ofd.DefaultExt = "mif"
        Me.ofd.Filter = "MIF files|*.mif|All files|*.*"
        Me.ofd.ReadOnlyChecked = True
        Me.ofd.SupportMultiDottedExtensions = True
        Me.ofd.Title = "Open a MIF"
        '
        'pnl
        '
        Me.pnl.AccessibleDescription = "Window background"
        Me.pnl.AllowDrop = True
        Me.pnl.AutoScroll = True
        Me.pnl.BackColor = System.Drawing.SystemColors.Window
        Me.pnl.CausesValidation = False
        Me.pnl.Controls.Add(Me.lblTitle)
        Me.pnl.Controls.Add(Me.pcbLogo)
        Me.pnl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl.Location = New System.Drawing.Point(0, 31)
        Me.pnl.Margin = New System.Windows.Forms.Padding(0)
        Me.pnl.Name = "pnl"
        Me.pnl.Size = New System.Drawing.Size(710, 333)
        Me.pnl.TabIndex = 4
        '
        'frmMain
        '
        Me.AccessibleDescription = "Showing chip parameters in a textual way, divived in groups"
        Me.AccessibleName = "Main window"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.BackColor = System.Drawing.Color.LightCyan
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(710, 386)
        Me.Controls.Add(Me.pnl)
        Me.Controls.Add(Me.tstButtons)
        Me.Controls.Add(Me.sstConnection)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(5)
        Me.MaximizeBox = False
        Me.Name = "frmMain"
        Me.Text = "Battery-manager Evaluation and Rundown Tool"
        Me.sstConnection.ResumeLayout(False)
        Me.sstConnection.PerformLayout()
        Me.tstButtons.ResumeLayout(False)
        Me.tstButtons.PerformLayout()
        CType(Me.pcbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents sstConnection As System.Windows.Forms.StatusStrip
    Friend WithEvents tstButtons As System.Windows.Forms.ToolStrip
    Friend WithEvents pcbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblTitle As Label
    Friend WithEvents theTooltip As ToolTip
    Friend WithEvents tslUSB As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslIfxIcon As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslIfxInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslChipIcon As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslChipStat As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslChipInfo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tsbAuto As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbWrite As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbRead As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbOpen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbSave As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbAbout As System.Windows.Forms.ToolStripButton
    Friend WithEvents sfd As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ofd As System.Windows.Forms.OpenFileDialog
    Friend WithEvents pnl As System.Windows.Forms.Panel
    Friend WithEvents tsbDemo As System.Windows.Forms.ToolStripButton
    Friend WithEvents tslAuto As System.Windows.Forms.ToolStripLabel
End Class
