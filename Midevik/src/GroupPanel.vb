''' <summary>
''' A panel that shows its Text as a title in its top left corner, in TextColor. Builder makes one
''' for each category and each group and finds them again by that Text.
''' </summary>
Public Class GroupPanel
    Inherits Panel

    Private m_textColor As Color = SystemColors.ControlText

    Public Property TextColor As Color
        Get
            Return m_textColor
        End Get
        Set(value As Color)
            m_textColor = value
            Me.Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnTextChanged(e As EventArgs)
        MyBase.OnTextChanged(e)
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Using titleFont As New Font(Me.Font.FontFamily, 9.75!, FontStyle.Bold)
            TextRenderer.DrawText(e.Graphics, Me.Text, titleFont, New Point(6, 6), m_textColor)
        End Using
    End Sub
End Class
