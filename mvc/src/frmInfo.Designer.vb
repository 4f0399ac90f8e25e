<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInfo
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.wbr = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'wbr
        '
        Me.wbr.AllowWebBrowserDrop = False
        Me.wbr.CausesValidation = False
        Me.wbr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.wbr.IsWebBrowserContextMenuEnabled = False
        Me.wbr.Location = New System.Drawing.Point(0, 0)
        Me.wbr.MinimumSize = New System.Drawing.Size(20, 20)
        Me.wbr.Name = "wbr"
        Me.wbr.ScriptErrorsSuppressed = True
        Me.wbr.Size = New System.Drawing.Size(747, 411)
        Me.wbr.TabIndex = 2
        Me.wbr.WebBrowserShortcutsEnabled = False
        '
        'frmInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Info
        Me.CausesValidation = False
        Me.ClientSize = New System.Drawing.Size(747, 411)
        Me.Controls.Add(Me.wbr)
        Me.DoubleBuffered = True
        Me.KeyPreview = True
        Me.Name = "frmInfo"
        Me.ShowIcon = False
        Me.Text = "Info"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents wbr As System.Windows.Forms.WebBrowser
End Class
