''' <summary>
''' A text box with a flat single-line border, as the parameter views show hex values.
''' </summary>
Public Class FlatTextbox
    Inherits TextBox

    Public Sub New()
        MyBase.New()
        Me.BorderStyle = BorderStyle.FixedSingle
    End Sub

    ''' <summary>
    ''' The box that holds the text: this control itself.
    ''' </summary>
    Public ReadOnly Property TextBox() As TextBox
        Get
            Return Me
        End Get
    End Property
End Class
