''' <summary>
''' Draws a speech-bubble window: a rounded rectangle plus a triangular arrow whose tip sits on one
''' corner of the form, and moves the form so that corner lands on PointTo. Title and message labels
''' sit inside the bubble, with optional Skip and extra labels on a row below that raise Skipped and
''' Extra_Clicked. Changing Direction or the message's size relays out the labels, and these and
''' PointTo recompute the location through CalcPos. OnPaint rebuilds the arrow and bubble paths from
''' the client rectangle on every paint. With None the form is centred on the point and no arrow
''' sides are drawn.
''' </summary>
Public Class frmTooltip
  Inherits Form

  ''' <summary>
  ''' Pixels kept free above or below the bubble for the arrow, and the arrow's horizontal reach
  ''' from its corner.
  ''' </summary>
  Private Const cArrowSz = 50

  Public Event Skipped()

  Public Enum ArrowDirection
    TopLeft
    TopRight
    BottomLeft
    BottomRight
    None
  End Enum

  Public Event Extra_Clicked()

  Public Sub New()
    ' ResizeRedraw makes every resize repaint, so the paths rebuilt in OnPaint always match the
    ' current size.
    SetStyle(ControlStyles.AllPaintingInWmPaint Or
          ControlStyles.OptimizedDoubleBuffer Or
          ControlStyles.UserPaint Or
          ControlStyles.ResizeRedraw, True)
    ' This call is required by the Windows Form Designer.
    InitializeComponent()
    ' Add any initialization after the InitializeComponent() call.
    Me.lblExtra.Text = ""

  End Sub

  Private Sub frmTooltip_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ' Any pixel left in WhiteSmoke is see-through, including the bubble fill while FillColor keeps
    ' its WhiteSmoke default.
    BackColor = Color.WhiteSmoke
    TransparencyKey = Color.WhiteSmoke
  End Sub

  Public WriteOnly Property WaitLeft As Integer
    Set(ByVal value As Integer)
      ' Does nothing while Skip is hidden. For example, 5 gives "Skip (5)", and 0 or less gives
      ' plain "Skip".
      If Me.lblSkip.Visible Then
        If value > 0 Then
          lblSkip.Text = "Skip (" & value & ")"
        Else
          lblSkip.Text = "Skip"
        End If

        ' Re-anchors the right edge at lblMsg.Width + 9 after the text change, just under the
        ' message.
        Me.lblSkip.Location = New Point(Me.lblMsg.Width + 9 - Me.lblSkip.Width, lblMsg.Top + lblMsg.Height)

        If Me.lblExtra.Visible Then
          ' Keeps the extra label 20 px left of Skip on the same row.
          Me.lblExtra.Location = New Point(lblSkip.Left - lblExtra.Width - 20, lblMsg.Top + lblMsg.Height)
        End If
      End If
    End Set

  End Property

  ''' <summary>
  ''' Places the form so the corner named by the direction lands on m_pointTo. For example,
  ''' BottomRight with point (500,400) and size 300x200 gives location (200,200).
  ''' </summary>
  Private Sub CalcPos()
    Select Case m_dir
      Case ArrowDirection.TopLeft
        Me.Location = m_pointTo
      Case ArrowDirection.TopRight
        Me.Location = New Point(m_pointTo.X - Me.Width, m_pointTo.Y)
      Case ArrowDirection.BottomLeft
        Me.Location = New Point(m_pointTo.X, m_pointTo.Y - Me.Height)
      Case ArrowDirection.BottomRight
        Me.Location = New Point(m_pointTo.X - Me.Width, m_pointTo.Y - Me.Height)
      Case ArrowDirection.None
        Me.Location = New Point(m_pointTo.X - Me.Width \ 2, m_pointTo.Y - Me.Height \ 2)
    End Select
    Me.Invalidate()
  End Sub

  Public Property ExtraButton As String
    Get
      Return lblExtra.Text
    End Get
    Set(ByVal value As String)
      lblExtra.Text = value
      ' An empty string hides the label.
      lblExtra.Visible = (value <> "")
      If lblExtra.Visible Then
        ' The label sits left of Skip when Skip shows, otherwise it takes Skip's right-aligned
        ' spot.
        If lblSkip.Visible Then
          Me.lblExtra.Location = New Point(lblSkip.Left - lblExtra.Width - 20, lblMsg.Top + lblMsg.Height)
        Else
          Me.lblExtra.Location = New Point(lblMsg.Width + 9 - Me.lblExtra.Width, lblMsg.Top + lblMsg.Height)
        End If
      End If
    End Set
  End Property
  Public Property AllowSkip As Boolean
    Get
      Return Me.lblSkip.Visible()
    End Get
    Set(ByVal value As Boolean)
      ' Does not resize the form; the extra height for the button row is added only by ReShape.
      Me.lblSkip.Visible = value
    End Set
  End Property
  Private m_pointTo As Point

  Public Property PointTo As Point
    Get
      Return m_pointTo
    End Get
    Set(ByVal value As Point)
      m_pointTo = value
      CalcPos()
    End Set
  End Property

  Private m_dir As ArrowDirection = ArrowDirection.TopLeft
  ''' <summary>
  ''' Resets the labels to their base spots first, so repeated sets don't keep adding the arrow
  ''' offset.
  ''' </summary>
  Public Property Direction As ArrowDirection
    Get
      Return m_dir
    End Get
    Set(ByVal value As ArrowDirection)
      m_dir = value
      Me.lblTitle.Location = New Point(12, 9)
      lblMsg.Location = New Point(12, 32)

      ' Upward arrows take the top cArrowSz pixels, so the text moves down by that much.
      If m_dir = ArrowDirection.TopLeft Or m_dir = ArrowDirection.TopRight Then
        lblMsg.Top += cArrowSz
        lblTitle.Top += cArrowSz
      End If
      lblSkip.Top = lblMsg.Top + lblMsg.Height
      lblExtra.Top = lblSkip.Top
      CalcPos()
    End Set
  End Property

  Public Property Title As String
    Get
      Return lblTitle.Text
    End Get
    Set(ByVal value As String)
      lblTitle.Text = value
      Me.Invalidate()
    End Set
  End Property

  Public Property Message As String
    Get
      Return lblMsg.Text
    End Get
    Set(ByVal value As String)
      lblMsg.Text = value
      Me.Invalidate()
    End Set
  End Property

  ''' <summary>
  ''' m_CurveAngle is used as the diameter in pixels of each corner arc. m_PenSizeOffset stays at
  ''' half the pen width.
  ''' </summary>
  Private m_PenSize As Single = 6.0F
  Private m_CurveAngle As Single = 60.0F
  Private m_PenSizeOffset As Single = 3.0F

  Public Property BorderSize() As Single
    Get
      Return m_PenSize
    End Get
    Set(value As Single)
      m_PenSize = value
      ' For example, 8 gives an offset of 4, which insets the inner border path.
      m_PenSizeOffset = value / 2.0
      Me.Invalidate()
    End Set
  End Property

  Private m_InternalBorderColor As Color = Color.White
  Public Property InternalBorderColor() As Color
    Get
      Return m_InternalBorderColor
    End Get
    Set(value As Color)
      m_InternalBorderColor = value
      Me.Invalidate()
    End Set
  End Property

  Private m_BorderColor As Color = Color.Red
  Private m_FillColor As Color = Color.WhiteSmoke

  Public Property FillColor() As Color
    Get
      Return m_FillColor
    End Get
    Set(value As Color)
      m_FillColor = value
      lblTitle.BackColor = value
      lblMsg.BackColor = value
      Me.Invalidate()
    End Set
  End Property

  Public Property CurveAngle() As Single
    Get
      Return m_CurveAngle
    End Get
    Set(value As Single)

      ' Clamped to 15–180: 200 becomes 180 and 10 becomes 15.
      m_CurveAngle = Math.Max(Math.Min(value, 180.0F), 15.0F)
      Me.Invalidate()
    End Set
  End Property

  Private m_pathRegion As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
  Private m_pathArrow As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Winding)
  Private m_pathBorder As New Drawing2D.GraphicsPath(Drawing2D.FillMode.Alternate)

  ''' <summary>
  ''' The outer path runs clockwise from the top-left arc. The inner border path is inset by half
  ''' the pen width and uses a diameter reduced by that half, so with defaults its arcs are 57 px
  ''' wide starting 3 px in.
  ''' </summary>
  Private Sub RoundedCornerRectangle(r As Rectangle)
    Dim curve As Single = m_CurveAngle - m_PenSizeOffset
    m_pathRegion.Reset()
    m_pathRegion.StartFigure()
    m_pathRegion.AddArc(r.X, r.Y, m_CurveAngle, m_CurveAngle, 180.0F, 90.0F)
    m_pathRegion.AddArc(r.Right - m_CurveAngle, r.Y, m_CurveAngle, m_CurveAngle, 270.0F, 90.0F)
    m_pathRegion.AddArc(r.Right - m_CurveAngle, r.Bottom - m_CurveAngle, m_CurveAngle, m_CurveAngle, 0.0F, 90.0F)
    m_pathRegion.AddArc(r.X, r.Bottom - m_CurveAngle, m_CurveAngle, m_CurveAngle, 90.0F, 90.0F)
    m_pathRegion.CloseFigure()

    m_pathBorder.Reset()
    m_pathBorder.StartFigure()
    m_pathBorder.AddArc(r.X + m_PenSizeOffset, r.Y + m_PenSizeOffset, curve, curve, 180.0F, 90.0F)
    m_pathBorder.AddArc(r.Right - curve - m_PenSizeOffset, r.Y + m_PenSizeOffset, curve, curve, 270.0F, 90.0F)
    m_pathBorder.AddArc(r.Right - curve - m_PenSizeOffset, r.Bottom - curve - m_PenSizeOffset, curve, curve, 0.0F, 90.0F)
    m_pathBorder.AddArc(r.X + m_PenSizeOffset, r.Bottom - curve - m_PenSizeOffset, curve, curve, 90.0F, 90.0F)
    m_pathBorder.CloseFigure()

  End Sub


  ''' <summary>
  ''' Kept as fields because OnPaint draws the arrow's two sides from m_tip to these points.
  ''' </summary>
  Private m_tip, m_st1, m_st2 As PointF

  ''' <summary>
  ''' Uses the full client rectangle, so the tip is an actual form corner. With BorderSize 6,
  ''' TopLeft gives tip (0,0), m_st1 (44,50), m_st2 (69,50), pt1 (50,56), pt2 (75,56). The filled
  ''' triangle reaches BorderSize past the side lines into the bubble to cover its border there. For
  ''' None no case matches, and pt1 and pt2 stay at (0,0).
  ''' </summary>
  Private Sub ArrowPath(r As Rectangle)
    Dim pt1, pt2 As PointF

    Select Case m_dir
      Case ArrowDirection.TopLeft
        'This path based on base point as Top Left
        m_tip = New PointF(0, 0)                             'Tip of arrowhead
        m_st1 = New PointF(cArrowSz - BorderSize, cArrowSz)
        pt1 = New PointF(cArrowSz, cArrowSz + BorderSize)
        m_st2 = New PointF(m_st1.X + cArrowSz / 2, m_st1.Y)
        pt2 = New PointF(m_st2.X + BorderSize, m_st2.Y + BorderSize)
      Case ArrowDirection.TopRight
        'This path based on base point as Top Right
        m_tip = New PointF(r.Right, 0)                             'Tip of arrowhead
        m_st1 = New PointF(r.Right - cArrowSz + BorderSize, cArrowSz)
        pt1 = New PointF(r.Right - cArrowSz, m_st1.Y + BorderSize)
        m_st2 = New PointF(m_st1.X - cArrowSz / 2, m_st1.Y)
        pt2 = New PointF(m_st2.X, pt1.Y)
      Case ArrowDirection.BottomLeft
        'This path based on base point as Bottom Left
        m_tip = New PointF(0, r.Bottom)                             'Tip of arrowhead
        m_st1 = New PointF(cArrowSz - BorderSize, r.Bottom - cArrowSz)
        pt1 = New PointF(cArrowSz, m_st1.Y - BorderSize)
        m_st2 = New PointF(m_st1.X + cArrowSz / 2, m_st1.Y)
        pt2 = New PointF(m_st2.X, pt1.Y)
      Case ArrowDirection.BottomRight
        'This path based on base point as Bottom Right
        m_tip = New PointF(r.Right, r.Bottom)                  'Tip of arrowhead
        m_st1 = New PointF(r.Right - cArrowSz + BorderSize, r.Bottom - cArrowSz)
        pt1 = New PointF(r.Right - cArrowSz, m_st1.Y - BorderSize)
        m_st2 = New PointF(m_st1.X - cArrowSz / 2, m_st1.Y)
        pt2 = New PointF(m_st2.X, pt1.Y)
    End Select
    m_pathArrow.Reset()
    m_pathArrow.StartFigure()
    m_pathArrow.AddLine(m_tip, pt1)
    m_pathArrow.AddLine(pt1, pt2)
    m_pathArrow.AddLine(pt2, m_tip)
    m_pathArrow.CloseFigure()

  End Sub

  Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)

    MyBase.OnPaint(e)

    Dim g As Graphics = e.Graphics


    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
    g.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half
    g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
    Dim r As Rectangle = Me.ClientRectangle

    'Draw arrow information
    ArrowPath(r)

    ' Bubble height is the client height minus the arrow space. Only upward arrows push the bubble
    ' down, so with None it stays at the top.
    r.Height -= cArrowSz
    If m_dir = ArrowDirection.TopLeft Or m_dir = ArrowDirection.TopRight Then r.Y += cArrowSz
    RoundedCornerRectangle(r)

    Dim pathBounds As RectangleF = Me.m_pathRegion.GetBounds()
    ' Shrinks the drawing by the pen width. Together with the half-pen translation below, this
    ' keeps the outer stroke inside the client area; for example, 300 px bounds with width 6 give
    ' scaleX 0.98.
    Dim scaleX As Single = 1.0F - Me.BorderSize / pathBounds.Width
    Dim scaleY As Single = 1.0F - Me.BorderSize / pathBounds.Height


    Using pen As New Pen(Me.ForeColor, BorderSize)
      Using internalPen As New Pen(InternalBorderColor, 2.0F)
        Using inrGrayPen As New Pen(Color.Black, 1.0F)
          Using fillBrush As New SolidBrush(m_FillColor)
            Using foreColorBrush = New SolidBrush(Me.ForeColor)
              ' Applies to every shape drawn below, arrow included.
              Using mx As New Drawing2D.Matrix(scaleX, 0.0F, 0.0F, scaleY, pen.Width / 2.0F, pen.Width / 2.0F)
                g.Transform = mx
                g.FillPath(fillBrush, Me.m_pathRegion)

                g.DrawPath(internalPen, Me.m_pathBorder)

                ' The outer border is drawn after the inner line, and the arrow fill comes next,
                ' so it hides the border where the arrow joins the bubble.
                g.DrawPath(pen, Me.m_pathRegion)

                'draw arrow
                g.FillPath(fillBrush, Me.m_pathArrow)

                If m_dir <> ArrowDirection.None Then
                  g.DrawLine(internalPen, m_tip, m_st1)
                  g.DrawLine(internalPen, m_tip, m_st2)
                End If
              End Using
            End Using
          End Using
        End Using
      End Using
    End Using
  End Sub

  Protected Overrides Sub OnPaintBackground(e As System.Windows.Forms.PaintEventArgs)
    MyBase.OnPaintBackground(e)
  End Sub

  ''' <summary>
  ''' Width adds 12 px margins on each side. Height adds title, 36 px, the arrow space and one
  ''' button row when either button shows; for example, message 200x40, title 20 and no buttons give
  ''' 224x146.
  ''' </summary>
  Private Sub ReShape()
    If lblSkip.Visible Or lblExtra.Visible Then
      Me.Size = New Size(lblMsg.Width + 24, lblMsg.Height + lblTitle.Height + 36 + cArrowSz + Me.lblSkip.Height)
    Else
      Me.Size = New Size(lblMsg.Width + 24, lblMsg.Height + lblTitle.Height + 36 + cArrowSz)
    End If
    Me.lblSkip.Location = New Point(lblMsg.Width + 9 - Me.lblSkip.Width, lblMsg.Top + lblMsg.Height)
    If lblSkip.Visible Then
      lblExtra.Location = New Point(lblSkip.Left - lblExtra.Width - 20, lblMsg.Top + lblMsg.Height)
    Else
      Me.lblExtra.Location = New Point(lblMsg.Width + 9 - Me.lblExtra.Width, lblMsg.Top + lblMsg.Height)
    End If
    ' The size changed, so the pointed corner is put back on m_pointTo.
    CalcPos()
  End Sub
  Private Sub lblMsg_SizeChanged(sender As Object, e As EventArgs) Handles lblMsg.SizeChanged
    ReShape()
  End Sub

  ''' <summary>
  ''' Also colours the outer border pen, but is passed only to the title and message labels.
  ''' </summary>
  Overrides Property ForeColor As System.Drawing.Color
    Get
      Return MyBase.ForeColor
    End Get
    Set(value As Color)
      MyBase.ForeColor = value
      Me.lblTitle.ForeColor = value
      Me.lblMsg.ForeColor = value
      Me.Invalidate()
    End Set
  End Property

  Private Sub lblSkip_Click(sender As Object, e As EventArgs) Handles lblSkip.Click
    ' Click events fire only while the label is visible.
    If Me.lblSkip.Visible Then
      RaiseEvent Skipped()
    End If

  End Sub

  Private Sub lblExtra_Click(sender As Object, e As EventArgs) Handles lblExtra.Click
    If Me.lblExtra.Visible Then
      RaiseEvent Extra_Clicked()
    End If
  End Sub
End Class
