''' <summary>
''' The licence agreement. Accept returns DialogResult.OK; Decline, Close and the window's own
''' close button return anything else.
''' </summary>
Public Class frmSla

    ''' <summary>
    ''' True shows the licence for reading only, with a Close button in place of Accept and
    ''' Decline.
    ''' </summary>
    Public WriteOnly Property CloseButtonOnly As Boolean
        Set(value As Boolean)
            btnClose.Visible = value
            btnAccept.Visible = Not value
            btnDecline.Visible = Not value
            Me.AcceptButton = If(value, btnClose, btnAccept)
            Me.CancelButton = If(value, btnClose, btnDecline)
        End Set
    End Property
End Class
