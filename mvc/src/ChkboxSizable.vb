''' <summary>
''' A check box whose size the layout sets, with no automatic sizing to its text.
''' </summary>
Public Class ChkboxSizable
    Inherits CheckBox

    Public Sub New()
        MyBase.New()
        Me.AutoSize = False
    End Sub
End Class
