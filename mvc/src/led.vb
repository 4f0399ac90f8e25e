' A checkbox-derived indicator that paints itself as a filled rectangle instead of a check mark.
' OnCheckedChanged turns Checked, optionally inverted by Invert, into the private Active flag, and
' OnPaint picks the fill from Active and BiColor. An inactive single-colour LED shows BackColor,
' an inactive bicolour LED a gradient of Color2nd, and an active LED a gradient of Color. A plain
' click raises OnInfoClick with the current Active state, and a border drawn on top shows whether
' the mouse is over the control.
Imports System.Drawing.Drawing2D

''' <summary>
''' Dieses Control soll die digitalen Eingänge darstellen.
''' </summary>
Public Class led

    Inherits CheckBox

    ''' <summary>
    ''' Set on mouse enter and cleared on leave; DrawBorder uses it to choose the active or inactive
    ''' border colour.
    ''' </summary>
    Private m_hasMouse As Boolean = False

    Public Delegate Sub OnInfoClickEventHandler(Sender As led, active As Boolean)
    Public Event OnInfoClick As OnInfoClickEventHandler

    Public Shadows Property Enabled() As Boolean
        Get
            Return True
        End Get
        Set(value As Boolean)
        End Set
    End Property

    Private m_invert As Boolean = False
    Public Property Invert() As Boolean
        Get
            Return m_invert
        End Get
        Set(value As Boolean)
            ' Changing Invert repaints but does not recompute Active; the new value takes effect
            ' at the next CheckedChanged.
            m_invert = value
            Me.Refresh()
        End Set

    End Property

    Private Sub DrawBorder(ByVal g As Graphics)
        ' Shrunk by one pixel in each dimension because DrawRectangle outlines width+1 by height+1
        ' pixels; for a 20x20 control the border runs from 0,0 to 19,19 and stays inside the
        ' client area.
        Dim rc_border As Rectangle = Me.DisplayRectangle
        rc_border.Height -= 1
        rc_border.Width -= 1
        Dim pn As Pen
        If m_hasMouse Then
            pn = New Pen(SystemPens.ActiveBorder.Color)
        Else
            pn = New Pen(SystemPens.InactiveBorder.Color)
        End If
        g.DrawRectangle(pn, rc_border)
        pn.Dispose()
    End Sub

    Protected Overrides Sub OnMouseEnter(e As EventArgs)
        MyBase.OnMouseEnter(e)
        m_hasMouse = True
        Me.Refresh()
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        m_hasMouse = False
        Me.Invalidate()
    End Sub

    Private m_colorZero As Color = Color.IndianRed
    Private m_colorOne As Color = Color.Olive

    Private Sub CalcColorOne()

        m_co_light = ControlPaint.Light(m_colorOne, 0.85)
        m_co_dark = m_colorOne
    End Sub

    Private Sub CalcColorZero()
        m_cz_light = ControlPaint.Light(m_colorZero, 0.85)
        m_cz_dark = m_colorZero
    End Sub

    Private m_active As Boolean = False

    Private Property Active() As Boolean
        Get
            Return m_active
        End Get
        Set(value As Boolean)
            m_active = value
        End Set
    End Property

    Private m_timer As Timer = Nothing

    Public Sub New()
        MyBase.New()
        Me.BackColor = Color.Firebrick

        Me.Margin = New Padding(0)
        Me.Padding = New Padding(0)
        Me.Enabled = True
        ' With AutoCheck off, clicks never toggle Checked; the state changes only when code sets
        ' Checked.
        Me.AutoCheck = False
        Me.Cursor = Cursors.Hand

        CalcColorOne()
        CalcColorZero()
        Me.TabStop = False
    End Sub

    Protected Overrides Sub OnGotFocus(e As System.EventArgs)
        MyBase.OnGotFocus(e)
    End Sub

    Public Property Color() As Color
        Get
            Return Me.m_colorZero
        End Get
        Set(value As Color)
            m_colorZero = value
            CalcColorZero()
            Me.Invalidate()
        End Set
    End Property

    Public Property Color2nd() As Color
        Get
            Return Me.m_colorOne
        End Get
        Set(value As Color)
            m_colorOne = value
            CalcColorOne()
            Me.Invalidate()
        End Set
    End Property

    Private m_dualcolor As Boolean = False

    Public Property BiColor() As Boolean
        Get
            Return m_dualcolor
        End Get
        Set(value As Boolean)
            m_dualcolor = value
        End Set
    End Property

    Protected Overrides Sub OnClick(e As EventArgs)
        MyBase.OnClick(e)

        ' Clicks with Shift, Ctrl or Alt held raise no OnInfoClick.
        If Control.ModifierKeys = 0 Then
            RaiseEvent OnInfoClick(Me, Active)
        End If
    End Sub

    Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
        MyBase.OnCheckedChanged(e)

        ' Active is Checked XOR Invert: Checked=True with Invert=False gives Active=True, while
        ' Checked=True with Invert=True gives Active=False.
        If Not (Checked Xor m_invert) Then
            Active = False
        Else
            Active = True
        End If

    End Sub

    ''' <summary>
    ''' Clears Active and repaints without touching Checked, so the LED shows its inactive look
    ''' until the next CheckedChanged sets Active again.
    ''' </summary>
    Public Sub Reset()
        If Active = True Then
            Active = False
            Me.Invalidate()
        End If
    End Sub

    Private m_drawInfo As Boolean = False

    Friend Property DrawInfo() As Boolean
        Get
            Return m_drawInfo
        End Get
        Set(value As Boolean)
            m_drawInfo = value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' These initializers run before the constructor, whose CalcColorOne and CalcColorZero calls
    ''' replace the light colours with lighter tints of the defaults.
    ''' </summary>
    Private m_co_light As Color = Me.m_colorOne
    Private m_co_dark As Color = Me.m_colorOne
    Private m_cz_light As Color = Me.m_colorZero
    Private m_cz_dark As Color = Me.m_colorZero

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)

        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias

        If Me.m_dualcolor = False Then
            'Single Color LED
            If Active Then
                Dim path As New GraphicsPath
                path.AddRectangle(Me.ClientRectangle)
                ' The gradient runs from the light tint at the rectangle's centre to the full
                ' colour at its edges.
                Dim gradient As New PathGradientBrush(path)
                gradient.CenterColor = m_cz_light
                gradient.SurroundColors = New Color() {Me.m_colorZero}
                e.Graphics.FillRectangle(gradient, Me.ClientRectangle)
                path.Dispose()
                gradient.Dispose()
            Else
                Dim sb As New SolidBrush(Me.BackColor)
                e.Graphics.FillRectangle(sb, Me.ClientRectangle)
                sb.Dispose()
            End If
        Else
            'Dual Color LED
            If Active Then
                Dim path As New GraphicsPath
                path.AddRectangle(Me.ClientRectangle)
                Dim gradient As New PathGradientBrush(path)
                gradient.CenterColor = m_cz_light
                gradient.SurroundColors = New Color() {Me.m_colorZero}
                e.Graphics.FillRectangle(gradient, Me.ClientRectangle)
                path.Dispose()
                gradient.Dispose()
            Else
                ' In bicolour mode an inactive LED uses Color2nd instead of BackColor.
                Dim path As New GraphicsPath
                path.AddRectangle(Me.ClientRectangle)
                Dim gradient As New PathGradientBrush(path)
                gradient.CenterColor = m_co_light
                gradient.SurroundColors = New Color() {Me.m_colorOne}
                e.Graphics.FillRectangle(gradient, Me.ClientRectangle)
                path.Dispose()
                gradient.Dispose()
            End If

        End If

        ' The border is drawn last so it stays visible over every fill.
        DrawBorder(e.Graphics)
    End Sub

End Class
