''' <summary>
''' Holds one lazily created notification delegate that forwards each notification to
''' Model.OnNotify, and opens a modeless frmInfo window for an address at a screen point.
''' </summary>
Module Globals

    Private m_callback As cm_notify_function_t = Nothing

    Friend ReadOnly Property GetCallBack() As cm_notify_function_t
        Get
            If m_callback Is Nothing Then
                m_callback = AddressOf OnNotify
            End If
            Return m_callback
        End Get
    End Property

    Private Sub OnNotify(param As UInt32, evt As nbm_types.cm_notify)
        Model.OnNotify(param, evt)
    End Sub

    Friend Sub ShowInfoWindow(ByVal file As String, ByVal pos As Point)
        Dim frm As New frmInfo
        frm.File = file
        frm.StartPosition = FormStartPosition.Manual
        frm.Location = pos
        frm.Show()
    End Sub

    Friend Sub lblInfo_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim lbl As Label = TryCast(sender, Label)
        If Not lbl Is Nothing Then
            ' The label's Tag must hold an absolute address; the window's top-left corner is
            ' placed on the label's top-left corner on screen.
            ShowInfoWindow(lbl.Tag, lbl.PointToScreen(New Point(0, 0)))
        End If
    End Sub

End Module
