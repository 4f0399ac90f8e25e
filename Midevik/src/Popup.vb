' Shows a text tooltip over a parent form and finds where the controls bound to the given
' parameters sit on that form. The constructor copies the parameters and runs FindSpot before
' showing the tooltip. Hide hides and disposes that same ToolTip, so nothing can be shown after
' it.
Imports System.Windows.Forms

Public Class Popup
  Private Class divider
    Public Occupied As Boolean
    Public Rect As Rectangle
    Public Sub New(l As Integer, t As Integer, w As Integer, h As Integer)
      Occupied = False

      Me.Rect.X = l
      Me.Rect.Y = t
      Me.Rect.Height = h
      Me.Rect.Width = w
    End Sub
  End Class

  Dim m_tt As ToolTip
  Dim m_params As List(Of mvc.Parameter)
  Dim m_parent As Form

  Public ReadOnly Property Parameters As ObjectModel.ReadOnlyCollection(Of mvc.Parameter)
    Get
      Return m_params.AsReadOnly
    End Get
  End Property
  Private Sub FindSpot()
    Dim ypts As New List(Of Integer)
    For Each param In m_params
      For Each v In mvc.Model.Find(param.Name)
        If v.HasControl Then
          ' Goes from the control's parent coordinates to screen coordinates, then to the form's
          ' client coordinates, so nested controls share one Y axis.
          ypts.Add(m_parent.PointToClient(v.Ctrl.Parent.PointToScreen(v.Ctrl.Location)).Y)
        End If
      Next
    Next
    Dim w As Integer = m_parent.ClientSize.Width \ 2
    Dim h As Integer = 0
    Dim dividers As New List(Of divider)
    For Each altitude In ypts
      ' Each Y value closes a band that starts at the previous one, split into left and right
      ' halves of the form's width.
      dividers.Add(New divider(0, h, w, altitude - h))
      dividers.Add(New divider(w, h, w, altitude - h))
      h = altitude
    Next

  End Sub
  Public Sub Hide()
    m_tt.Hide(m_parent)
    m_tt.Dispose()
  End Sub
  Public Sub New(parent As Form, txt As String, params() As mvc.Parameter)
    m_parent = parent
    m_tt = New ToolTip()
    m_params = params.ToList()
    FindSpot()
    m_tt.UseAnimation = True
    m_tt.UseFading = True

    m_tt.ShowAlways = True
    m_tt.Show(txt, m_parent)
  End Sub
End Class
