<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAbout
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
        Me.lblCopyright = New System.Windows.Forms.Label()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblProd = New System.Windows.Forms.Label()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lllUsbIcons = New System.Windows.Forms.LinkLabel()
        Me.pcbLogo = New System.Windows.Forms.PictureBox()
        Me.lllOtherIcons = New System.Windows.Forms.LinkLabel()
        Me.btnUELA = New System.Windows.Forms.Button()
        CType(Me.pcbLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblCopyright
        '
        Me.lblCopyright.Location = New System.Drawing.Point(14, 171)
        Me.lblCopyright.Name = "lblCopyright"
        Me.lblCopyright.Size = New System.Drawing.Size(470, 19)
        Me.lblCopyright.TabIndex = 16
        Me.lblCopyright.Text = "copyright"
        Me.lblCopyright.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblVersion
        '
        Me.lblVersion.Location = New System.Drawing.Point(14, 152)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(470, 19)
        Me.lblVersion.TabIndex = 15
        Me.lblVersion.Text = "version"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblProd
        '
        Me.lblProd.Location = New System.Drawing.Point(14, 114)
        Me.lblProd.Name = "lblProd"
        Me.lblProd.Size = New System.Drawing.Size(470, 19)
        Me.lblProd.TabIndex = 14
        Me.lblProd.Text = "productname"
        Me.lblProd.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblDesc
        '
        Me.lblDesc.Location = New System.Drawing.Point(14, 133)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(470, 19)
        Me.lblDesc.TabIndex = 13
        Me.lblDesc.Text = "description"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Location = New System.Drawing.Point(409, 294)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 12
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblTitle
        '
        Me.lblTitle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(-455, 89)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(470, 23)
        Me.lblTitle.TabIndex = 11
        Me.lblTitle.Text = "NBM7100A / NBM7100B"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(14, 204)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(470, 19)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Acknowledgments"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lllUsbIcons
        '
        Me.lllUsbIcons.AutoEllipsis = True
        Me.lllUsbIcons.Location = New System.Drawing.Point(12, 228)
        Me.lllUsbIcons.Name = "lllUsbIcons"
        Me.lllUsbIcons.Size = New System.Drawing.Size(473, 23)
        Me.lllUsbIcons.TabIndex = 18
        Me.lllUsbIcons.TabStop = True
        Me.lllUsbIcons.Text = "Usb icons created by Roundicons - Flaticon"
        Me.lllUsbIcons.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'pcbLogo
        '
        Me.pcbLogo.Image = Global.Midevik.My.Resources.Resources.Mitania_logo
        Me.pcbLogo.Location = New System.Drawing.Point(12, 12)
        Me.pcbLogo.Name = "pcbLogo"
        Me.pcbLogo.Size = New System.Drawing.Size(472, 74)
        Me.pcbLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.pcbLogo.TabIndex = 10
        Me.pcbLogo.TabStop = False
        '
        'lllOtherIcons
        '
        Me.lllOtherIcons.AutoEllipsis = True
        Me.lllOtherIcons.Location = New System.Drawing.Point(12, 251)
        Me.lllOtherIcons.Name = "lllOtherIcons"
        Me.lllOtherIcons.Size = New System.Drawing.Size(473, 23)
        Me.lllOtherIcons.TabIndex = 19
        Me.lllOtherIcons.TabStop = True
        Me.lllOtherIcons.Text = "Other icons by icons8.com"
        Me.lllOtherIcons.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnUELA
        '
        Me.btnUELA.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUELA.DialogResult = System.Windows.Forms.DialogResult.None
        Me.btnUELA.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUELA.Location = New System.Drawing.Point(328, 293)
        Me.btnUELA.Name = "btnUELA"
        Me.btnUELA.Size = New System.Drawing.Size(75, 23)
        Me.btnUELA.TabIndex = 20
        Me.btnUELA.Text = "License..."
        Me.btnUELA.UseVisualStyleBackColor = True
        '
        'frmAbout
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(497, 328)
        Me.Controls.Add(Me.btnUELA)
        Me.Controls.Add(Me.lllOtherIcons)
        Me.Controls.Add(Me.lllUsbIcons)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblCopyright)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.lblProd)
        Me.Controls.Add(Me.lblDesc)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.pcbLogo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAbout"
        Me.Padding = New System.Windows.Forms.Padding(9)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.TopMost = True
        CType(Me.pcbLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblProd As System.Windows.Forms.Label
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pcbLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents lllUsbIcons As LinkLabel
    Friend WithEvents lllOtherIcons As LinkLabel
    Friend WithEvents btnUELA As Button
End Class
