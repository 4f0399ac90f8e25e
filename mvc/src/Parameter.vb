''' <summary>
''' One parameter of the chip model, a bit field of a register. Every member reads or writes the
''' native model at once, so two Parameter objects with the same index always agree.
''' </summary>
Public Class Parameter
    Private ReadOnly m_index As UInteger

    Public Sub New(ByVal index As UInteger)
        m_index = index
    End Sub

    Public ReadOnly Property Index() As UInteger
        Get
            Return m_index
        End Get
    End Property

    ''' <summary>
    ''' Reads one text of the model through a call that fills a 256-character StringBuilder; a failed
    ''' call gives an empty text.
    ''' </summary>
    Friend Shared Function ReadText(ByVal getter As Func(Of System.Text.StringBuilder, cm_result)) As String
        Dim str As New System.Text.StringBuilder(256)
        If getter(str) = cm_result.Ok Then
            Return str.ToString
        End If
        Return ""
    End Function

    Public ReadOnly Property Name() As String
        Get
            Return ReadText(Function(str) cm_getParameter_hidden(m_index, str, 256))
        End Get
    End Property

    Public ReadOnly Property Caption() As String
        Get
            Return ReadText(Function(str) cm_getCaption_hidden(m_index, str, 256))
        End Get
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return ReadText(Function(str) cm_getDescription_hidden(m_index, str, 256))
        End Get
    End Property

    Public ReadOnly Property Details() As String
        Get
            Return ReadText(Function(str) cm_getParamDetails_hidden(m_index, str, 256))
        End Get
    End Property

    Public ReadOnly Property Category() As cm_category
        Get
            Dim cat As cm_category
            cm_getParamCategory_hidden(m_index, cat)
            Return cat
        End Get
    End Property

    Public ReadOnly Property Group() As cm_group
        Get
            Dim grp As cm_group
            cm_getParamGroup_hidden(m_index, grp)
            Return grp
        End Get
    End Property

    Public ReadOnly Property GroupName() As String
        Get
            Return Model.GroupName(Group)
        End Get
    End Property

    ''' <summary>
    ''' The row of the parameter within its group, counted from 0.
    ''' </summary>
    Public ReadOnly Property GroupPosition() As UShort
        Get
            Dim position As UShort
            cm_getParamGroupPosition_hidden(m_index, position)
            Return position
        End Get
    End Property

    Public ReadOnly Property DisplayHint() As cm_displayHint
        Get
            Return cm_getDisplayHint_hidden(m_index)
        End Get
    End Property

    Public ReadOnly Property ValueCount() As UInteger
        Get
            Return cm_getValueCount_hidden(m_index)
        End Get
    End Property

    ''' <summary>
    ''' The text of value i, such as the entry a combo box shows for it.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal i As UInteger) As String
        Get
            Return ReadText(Function(str) cm_getParamValueText_hidden(m_index, i, str, 256))
        End Get
    End Property

    Public Property Value() As UInteger
        Get
            Dim v As UInteger
            cm_getParamCurValue_hidden(m_index, v)
            Return v
        End Get
        Set(ByVal value As UInteger)
            cm_setParamCurValue_hidden(m_index, value)
        End Set
    End Property

    Public Property Text() As String
        Get
            Return ReadText(Function(str) cm_getParamCurValueAsText_hidden(m_index, str, 256))
        End Get
        Set(ByVal value As String)
            cm_setParamCurValueAsText_hidden(m_index, value)
        End Set
    End Property

    Public ReadOnly Property DefaultValue() As UInteger
        Get
            Return cm_getDefaultValue_hidden(m_index)
        End Get
    End Property

    ''' <summary>
    ''' True while the value waits to be written to the chip.
    ''' </summary>
    Public ReadOnly Property Changed() As Boolean
        Get
            Return cm_getUpdateState_hidden(m_index)
        End Get
    End Property

    Public ReadOnly Property Readable() As Boolean
        Get
            Return cm_getReadable_hidden(m_index)
        End Get
    End Property

    Public ReadOnly Property Writable() As Boolean
        Get
            Return cm_getWritable_hidden(m_index)
        End Get
    End Property

    ''' <summary>
    ''' The name of the key, as Keys names it (such as "F2"), or "" when the parameter has none.
    ''' </summary>
    Public ReadOnly Property Shortcut() As String
        Get
            Dim modifier As UInteger
            Return GetShortcut(modifier)
        End Get
    End Property

    ''' <summary>
    ''' The modifier keys that go with Shortcut, in the bits of Keys.Shift and Keys.Control.
    ''' </summary>
    Public ReadOnly Property Modifier() As Keys
        Get
            Dim modifierBits As UInteger
            GetShortcut(modifierBits)
            Return CType(modifierBits, Keys)
        End Get
    End Property

    Private Function GetShortcut(ByRef modifier As UInteger) As String
        Dim str As New System.Text.StringBuilder(256)
        If cm_getShortcut_hidden(m_index, str, modifier) = cm_result.Ok Then
            Return str.ToString
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Moves the value on to the next one, from the last back to the first; a parameter with two
    ''' values flips between 0 and 1.
    ''' </summary>
    Public Sub Toggle()
        Value = (Value + 1UI) Mod ValueCount
    End Sub
End Class
