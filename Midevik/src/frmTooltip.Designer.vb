<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmTooltip
  Inherits System.Windows.Forms.Form

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()>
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
  <System.Diagnostics.DebuggerStepThrough()>
  Private Sub InitializeComponent()
    Me.lblTitle = New System.Windows.Forms.Label()
    Me.lblMsg = New System.Windows.Forms.Label()
    Me.lblSkip = New System.Windows.Forms.Label()
    Me.lblExtra = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'lblTitle
    '
    Me.lblTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblTitle.BackColor = System.Drawing.Color.Transparent
    Me.lblTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblTitle.Location = New System.Drawing.Point(12, 9)
    Me.lblTitle.Name = "lblTitle"
    Me.lblTitle.Size = New System.Drawing.Size(669, 23)
    Me.lblTitle.TabIndex = 0
    Me.lblTitle.Text = "Title"
    '
    'lblMsg
    '
    Me.lblMsg.AutoSize = True
    Me.lblMsg.BackColor = System.Drawing.Color.Transparent
    Me.lblMsg.Location = New System.Drawing.Point(12, 32)
    Me.lblMsg.Name = "lblMsg"
    Me.lblMsg.Size = New System.Drawing.Size(50, 13)
    Me.lblMsg.TabIndex = 1
    Me.lblMsg.Text = "Message"
    '
    'lblSkip
    '
    Me.lblSkip.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.lblSkip.AutoSize = True
    Me.lblSkip.BackColor = System.Drawing.Color.Transparent
    Me.lblSkip.Cursor = System.Windows.Forms.Cursors.Hand
    Me.lblSkip.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblSkip.Location = New System.Drawing.Point(559, 357)
    Me.lblSkip.Name = "lblSkip"
    Me.lblSkip.Size = New System.Drawing.Size(35, 15)
    Me.lblSkip.TabIndex = 2
    Me.lblSkip.Text = "Skip"
    Me.lblSkip.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.lblSkip.Visible = False
    '
    'lblExtra
    '
    Me.lblExtra.Anchor = System.Windows.Forms.AnchorStyles.None
    Me.lblExtra.AutoSize = True
    Me.lblExtra.BackColor = System.Drawing.Color.Transparent
    Me.lblExtra.Cursor = System.Windows.Forms.Cursors.Hand
    Me.lblExtra.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblExtra.Location = New System.Drawing.Point(623, 357)
    Me.lblExtra.Name = "lblExtra"
    Me.lblExtra.Size = New System.Drawing.Size(40, 15)
    Me.lblExtra.TabIndex = 3
    Me.lblExtra.Text = "Extra"
    Me.lblExtra.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.lblExtra.Visible = False
    '
    'frmTooltip
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.AutoValidate = System.Windows.Forms.AutoValidate.Disable
    Me.CausesValidation = False
    Me.ClientSize = New System.Drawing.Size(693, 389)
    Me.ControlBox = False
    Me.Controls.Add(Me.lblExtra)
    Me.Controls.Add(Me.lblSkip)
    Me.Controls.Add(Me.lblMsg)
    Me.Controls.Add(Me.lblTitle)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmTooltip"
    Me.ShowIcon = False
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
    Me.Text = " "
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub

  Friend WithEvents lblTitle As System.Windows.Forms.Label
  Friend WithEvents lblMsg As System.Windows.Forms.Label
  Friend WithEvents lblSkip As System.Windows.Forms.Label
  Friend WithEvents lblExtra As System.Windows.Forms.Label
End Class
