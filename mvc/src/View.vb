' Binds one Windows Forms control, or no control at all, to a Parameter that is created from the
' number given to the constructor. Each constructor sets up the control, wires its events, shows
' the current value through UpdateControl and then registers the view with Model. Data moves in
' two directions. Control events write Parameter.Value or Parameter.Text, and the Friend
' notification methods refresh the control and raise the public events. The m_updating flag is
' raised while the control is being refreshed from the parameter, so that handlers fired by that
' refresh do not write the value back. The setter methods re-enter themselves on the control's
' thread when they are called from another thread.
Imports System.Globalization

Public Class View
    ''' <summary>
    ''' These delegates have the same signatures as the setter methods, so each setter can hand
    ''' itself to Invoke or BeginInvoke and run again on the control's thread.
    ''' </summary>
    Private Delegate Sub chkboxCheck(ByVal ctrl As CheckBox)
    Private Delegate Sub cmbboxValue(ByVal ctrl As ComboBox)
    Private Delegate Sub RadioBtnVal(ByVal rbt As RadioButton)
    Private Delegate Sub TrackbarValue(ByVal trb As TrackBar)
    Private Delegate Sub textboxText(ByVal ctrl As TextBox, ByVal force As Boolean)
    Private Delegate Sub labelText(ByVal lbl As Label)

    ''' <summary>
    ''' ViewType members at or above this threshold are text-based views, and IsTextBasedControl
    ''' tests against it. A new text view must be numbered from here, and any other new view must be
    ''' numbered below it.
    ''' </summary>
    Private Const textbased As Integer = 256

    ''' <summary>
    ''' Identifies the kind of bound control, which decides the setter UpdateControl uses. With none
    ''' there is no control, and the notification methods only raise events.
    ''' </summary>
    Private Enum ViewType
        none = 0
        chkbox = 1
        button = 2
        led = 3
        dropdownlist = 4
        slider = 5
        radio = 6

        label = textbased + 0
        textbox = textbased + 1
        flattextbox = textbased + 2
    End Enum

    ''' <summary>
    ''' Decides how a text box shows and parses the value: as Parameter.Text, as Value in decimal,
    ''' or as Value in hexadecimal with a 0x prefix.
    ''' </summary>
    Public Enum TextType
        ttValueText
        ttDecimal
        ttHexadecimal
    End Enum

    ''' <summary>
    ''' A combo box entry that pairs a value name with the parameter value it stands for. ToString
    ''' supplies the displayed name, and ItemData is the number written back to the parameter.
    ''' </summary>
    Private Class ComboBoxItem
        Private m_Name As String = ""
        Private m_data As UInteger = 0

        Public Sub New()

        End Sub

        Public Sub New(ByVal Name As String, ByVal ID As UInteger)
            m_Name = Name
            m_data = ID
        End Sub

        Public Property Name() As String
            Get
                Return m_Name
            End Get
            Set(ByVal value As String)
                m_Name = value
            End Set
        End Property

        Public Property ItemData() As UInteger
            Get
                Return m_data
            End Get
            Set(ByVal value As UInteger)
                m_data = value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return m_Name
        End Function
    End Class

    ''' <summary>
    ''' Holds the bound control. It is Nothing for a view of type none.
    ''' </summary>
    Private m_ctrl As Control
    Private m_lbl As Windows.Forms.Label
    Private m_data As Parameter
    Private m_type As ViewType
    ''' <summary>
    ''' Used only by radio views: the parameter value that this radio button stands for.
    ''' </summary>
    Private m_value As UInteger = 0
    Private m_texttype As TextType = TextType.ttValueText
    ''' <summary>
    ''' Set by UpdateControl and cleared by the setter once it has run on the UI thread. If the
    ''' setter was queued with BeginInvoke, the flag stays set until the queued call runs. The event
    ''' handlers check it so that programmatic changes are not treated as user input.
    ''' </summary>
    Private m_updating As Boolean = False

    ''' <summary>
    ''' An optional info label. Its visibility follows the control, and it is passed to
    ''' Globals.lblInfo_Click when F1 is pressed or a led info click occurs.
    ''' </summary>
    Friend m_infoIcon As Windows.Forms.Label = Nothing
    Public Delegate Sub DataHasChangedEventHandler(ByVal Sender As View)
    Public Event DataHasChanged As DataHasChangedEventHandler
    Public Delegate Sub ReadabilityHasChangedEventHandler(ByVal Sender As View, ByVal readable As Boolean)
    Public Event ReadabilityHasChanged As ReadabilityHasChangedEventHandler
    Public Delegate Sub WritabilityHasChangedEventHandler(ByVal Sender As View, ByVal writable As Boolean)
    Public Event WritabilityHasChanged As WritabilityHasChangedEventHandler

    Public ReadOnly Property Parameter() As Parameter
        Get
            Return Me.m_data
        End Get
    End Property

    Public ReadOnly Property Ctrl() As Control
        Get
            Return Me.m_ctrl
        End Get
    End Property

    Public ReadOnly Property Label() As Windows.Forms.Label
        Get
            Return Me.m_lbl
        End Get
    End Property

    Public ReadOnly Property Readable() As Boolean
        Get
            Return Me.m_data.Readable
        End Get
    End Property

    Public ReadOnly Property Writable() As Boolean
        Get
            Return Me.m_data.Writable
        End Get
    End Property

    ''' <summary>
    ''' True for label, textbox and flattextbox, because these are the only ViewType members
    ''' numbered from textbased upward.
    ''' </summary>
    Private ReadOnly Property IsTextBasedControl() As Boolean
        Get
            Return (Me.m_type >= textbased)
        End Get
    End Property

    ''' <summary>
    ''' Off the UI thread, this queues itself with BeginInvoke and returns, and nothing is queued if
    ''' the control's handle is not yet created. On the UI thread, the text is replaced only when
    ''' the box is not focused or force is set, so text the user is typing is not overwritten. For
    ''' example, Value 255 shows as "255" with ttDecimal and as "0xFF" with ttHexadecimal.
    ''' </summary>
    Private Sub SetTextboxText(ByVal ctrl As TextBox, Optional ByVal force As Boolean = False)
        If ctrl.InvokeRequired Then
            ' A Static local in an instance method is kept per instance, so the delegate is built
            ' only once.
            Static d As textboxText = AddressOf Me.SetTextboxText
            If ctrl.Created Then
                ctrl.BeginInvoke(d, ctrl, force)
            End If
        Else
            If Not ctrl Is Nothing AndAlso (Not ctrl.Focused Or force) Then
                Dim txt As String = ""
                If Me.m_texttype = TextType.ttValueText Then
                    txt = Me.m_data.Text
                Else
                    If Me.m_texttype = TextType.ttDecimal Then
                        txt = Me.m_data.Value.ToString()
                    Else
                        txt = "0x" + Hex(Me.m_data.Value)
                    End If
                End If
                ' Assigning only when the text differs avoids raising an extra TextChanged.
                If (txt <> ctrl.Text) Then
                    ctrl.Text = txt
                End If
            End If
            ' A blue foreground marks a parameter whose Changed flag is set. Separately, an italic
            ' font marks a value that differs from the default.
            If m_data.Changed Then
                ctrl.ForeColor = Color.Blue
            Else
                ctrl.ForeColor = Control.DefaultForeColor
            End If
            If m_data.Value = m_data.DefaultValue Then
                ctrl.Font = Control.DefaultFont
            ElseIf Not ctrl.Font.Italic Then
                ctrl.Font = New Font(Control.DefaultFont.Name, Control.DefaultFont.Size, FontStyle.Italic)
            End If
            Me.m_updating = False
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other setters, this one marshals with Invoke, so a caller on another thread waits
    ''' until the check box has been updated. Any nonzero value means checked.
    ''' </summary>
    Private Sub SetCheckboxCheck(ByVal ctrl As CheckBox)
        If ctrl.InvokeRequired Then
            Static d As chkboxCheck = AddressOf Me.SetCheckboxCheck
            If ctrl.Created Then
                ctrl.Invoke(d, ctrl)
            End If
        Else
            Dim v As UInteger = Me.m_data.Value
            ' Checked = (v = 0) means the box disagrees with the value, so it is toggled. For v =
            ' 0 and Checked = True the box is unchecked. For v = 5 and Checked = False the box is
            ' checked.
            If (Not ctrl Is Nothing AndAlso ctrl.Checked = (v = 0)) Then
                ctrl.Checked = Not ctrl.Checked
            End If
            If m_data.Changed Then
                ctrl.ForeColor = Color.Blue
            Else
                ctrl.ForeColor = Control.DefaultForeColor
            End If
            If v = m_data.DefaultValue Then
                ctrl.Font = Control.DefaultFont
            ElseIf Not ctrl.Font.Italic Then
                ctrl.Font = New Font(Control.DefaultFont.Name, Control.DefaultFont.Size, FontStyle.Italic)
            End If
            Me.m_updating = False
        End If
    End Sub

    ''' <summary>
    ''' Keeps the info icon shown or hidden together with the control.
    ''' </summary>
    Public Sub Ctrl_VisibleChanged(sender As Object, e As EventArgs)
        If Me.m_infoIcon IsNot Nothing Then
            Me.m_infoIcon.Visible = Me.Ctrl.Visible
        End If
    End Sub

    ''' <summary>
    ''' Returns the value carried by the selected ComboBoxItem, or -1 when no combo box is given,
    ''' nothing is selected or the item is not a ComboBoxItem.
    ''' </summary>
    Private ReadOnly Property ItemData(ByVal cmb As ComboBox) As Integer
        Get
            Dim result As Integer = -1
            If Not cmb Is Nothing AndAlso cmb.SelectedIndex >= 0 Then
                Dim item As ComboBoxItem = TryCast(cmb.SelectedItem, ComboBoxItem)
                If item IsNot Nothing Then
                    result = item.ItemData
                End If
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Selects the entry whose value matches the parameter, then repaints, so that the owner-drawn
    ''' colours and fonts follow the current Changed and default state.
    ''' </summary>
    Private Sub SetCmbboxVal(ByVal ctrl As ComboBox)
        If ctrl.InvokeRequired Then
            Dim d As cmbboxValue = AddressOf Me.SetCmbboxVal
            If ctrl.Created Then
                ctrl.BeginInvoke(d, ctrl)
            End If
        Else
            Dim v As UInteger = Me.m_data.Value
            ' Comparing the Integer -1 with a UInteger widens both to Long, so an empty selection
            ' never matches and always leads to a search.
            If (Not ctrl Is Nothing AndAlso Me.ItemData(ctrl) <> v) Then
                ' The list is searched by ItemData rather than by index, because FillComboBox
                ' skips entries with empty names and a list index can therefore differ from
                ' the value. If no item carries the value, the current selection is left as it
                ' is; a value past the parameter's values clears it.
                If m_data.Value < m_data.ValueCount Then
                    For i As Integer = 0 To ctrl.Items.Count - 1 Step 1
                        Dim item As ComboBoxItem = TryCast(ctrl.Items.Item(i), ComboBoxItem)
                        If item IsNot Nothing AndAlso item.ItemData = v Then
                            ctrl.SelectedIndex = i
                            Exit For
                        End If
                    Next
                Else
                    ctrl.SelectedIndex = -1
                End If
            End If
            ctrl.Refresh()
            Me.m_updating = False
        End If
    End Sub

    ''' <summary>
    ''' Shows Parameter.Text in the label and applies the blue and italic marks in the same way as
    ''' the text box setter.
    ''' </summary>
    Private Sub SetLabelText(ByVal lbl As Label)
        If lbl.InvokeRequired Then
            Static d As labelText = AddressOf Me.SetLabelText
            lbl.BeginInvoke(d, lbl)
        Else
            Dim txt As String = Me.m_data.Text
            If (Not lbl Is Nothing AndAlso txt <> lbl.Text) Then
                lbl.Text = txt
            End If
            If m_data.Changed Then
                Me.Ctrl.ForeColor = Color.Blue
            Else
                Me.Ctrl.ForeColor = Control.DefaultForeColor
            End If
            If m_data.Value = m_data.DefaultValue Then
                lbl.Font = Control.DefaultFont
            ElseIf Not lbl.Font.Italic Then
                lbl.Font = New Font(Control.DefaultFont.Name, Control.DefaultFont.Size, FontStyle.Italic)
            End If
            Me.m_updating = False
        End If
    End Sub

    ''' <summary>
    ''' Moves the slider to the parameter value. TrackBar.Value accepts only values inside the range
    ''' set by InitTrackBar, which is 0 to ValueCount - 1. This view applies no colour or font
    ''' marks.
    ''' </summary>
    Private Sub SetTrackbarValue(ByVal trb As TrackBar)
        If trb.InvokeRequired Then
            Static d As TrackbarValue = AddressOf Me.SetTrackbarValue
            trb.BeginInvoke(d, trb)
        Else
            Dim v As UInteger = Me.m_data.Value
            If Not trb Is Nothing Then
                If v <> trb.Value Then
                    trb.Value = v
                End If
            End If
            Me.m_updating = False
        End If
    End Sub

    ''' <summary>
    ''' Checks the button when the parameter equals this button's own value. The italic mark here
    ''' depends on the button's value rather than the current value. For example, with default 2 and
    ''' buttons for 0, 1 and 2, the buttons for 0 and 1 are always italic and the button for 2 is
    ''' always regular.
    ''' </summary>
    Private Sub SetRadioButton(ByVal rbt As RadioButton)
        If rbt.InvokeRequired Then
            Static d As RadioBtnVal = AddressOf Me.SetRadioButton
            rbt.BeginInvoke(d, rbt)
        Else
            If Not rbt Is Nothing Then
                ' Assigning Checked can raise CheckedChanged. RadioBtn_CheckChanged ignores it
                ' because m_updating is still set.
                rbt.Checked = (Me.m_data.Value = Me.m_value)
            End If
            If m_data.Changed Then
                Me.Ctrl.ForeColor = Color.Blue
            Else
                Me.Ctrl.ForeColor = Control.DefaultForeColor
            End If
            If m_value <> m_data.DefaultValue Then
                If Not rbt.Font.Italic Then rbt.Font = New Font(Control.DefaultFont.Name, Control.DefaultFont.Size, FontStyle.Italic)
            Else
                rbt.Font = Control.DefaultFont
            End If
            Me.m_updating = False
        End If
    End Sub

    ''' <summary>
    ''' Pushes the parameter into the control, but only when the parameter is readable; otherwise
    ''' the control and m_updating are left as they are. The force flag reaches only the text box
    ''' setters.
    ''' </summary>
    Private Sub UpdateControl(Optional ByVal force As Boolean = False)
        If Me.m_data.Readable Then
            Me.m_updating = True
            Select Case Me.m_type
                Case ViewType.flattextbox
                    ' A FlatTextbox is refreshed through the TextBox it exposes.
                    Dim txt As FlatTextbox = TryCast(Me.m_ctrl, FlatTextbox)
                    Me.SetTextboxText(txt.TextBox, force)
                Case ViewType.textbox
                    Dim txt As TextBox = TryCast(Me.m_ctrl, TextBox)
                    Me.SetTextboxText(txt, force)

                Case ViewType.chkbox
                    Dim chk As CheckBox = TryCast(Me.m_ctrl, CheckBox)
                    Me.SetCheckboxCheck(chk)

                Case ViewType.led
                    Dim chk As led = TryCast(Me.m_ctrl, led)
                    Me.SetCheckboxCheck(chk)

                Case ViewType.dropdownlist
                    Dim cmb As ComboBox = TryCast(Me.m_ctrl, ComboBox)
                    Me.SetCmbboxVal(cmb)

                Case ViewType.label
                    Dim lbl As Label = TryCast(Me.m_ctrl, Label)
                    Me.SetLabelText(lbl)

                Case ViewType.slider
                    Dim slider As TrackBar = TryCast(Me.m_ctrl, TrackBar)
                    ' SetTrackbarValue moves the slider only when its position differs from the
                    ' value.
                    If Not slider Is Nothing Then Me.SetTrackbarValue(slider)

                Case ViewType.radio
                    Dim rbt As RadioButton = TryCast(Me.m_ctrl, RadioButton)
                    If Not rbt Is Nothing Then Me.SetRadioButton(rbt)

                Case ViewType.button
                    ' A button shows no value, so it is ready for the next click at once.
                    Me.m_updating = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' An unreadable parameter shows an empty text view, and a combo box loses its selection;
    ''' the other views keep their caption or value name. Becoming readable again re-reads the
    ''' value.
    ''' </summary>
    Private Sub SetReadability(ByVal readable As Boolean)
        If Not readable Then
            If Me.IsTextBasedControl() Then Me.m_ctrl.Text = ""
            If Me.m_type = ViewType.dropdownlist Then
                Dim combo As ComboBox = TryCast(Me.m_ctrl, ComboBox)
                If Not combo Is Nothing Then
                    combo.SelectedIndex = -1
                End If
            End If
        Else
            Me.UpdateControl()
        End If
    End Sub

    ''' <summary>
    ''' Led views are never changed here. A flat text box becomes read-only rather than disabled. A
    ''' combo box is only repainted, because DrawCmbboxItem greys its items when the parameter is
    ''' not writable and ComboBox_ChangeCommitted restores the selection. Any other control is
    ''' enabled or disabled.
    ''' </summary>
    Private Sub SetWritability(ByVal writable As Boolean)
        If Me.m_type <> ViewType.led Then
            If Not Me.m_ctrl Is Nothing Then
                Dim flat As FlatTextbox = TryCast(Me.m_ctrl, FlatTextbox)
                If Not flat Is Nothing Then
                    flat.ReadOnly = Not writable
                Else
                    Dim cmb As ComboBox = TryCast(Me.m_ctrl, ComboBox)
                    If cmb Is Nothing Then
                        Me.m_ctrl.Enabled = writable
                    Else
                        cmb.Refresh()
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the current readability, updates the control unless there is none, and raises
    ''' ReadabilityHasChanged even for views without a control.
    ''' </summary>
    Friend Sub ReadabilityChanged()
        Dim readable As Boolean = Me.m_data.Readable
        If Me.m_type <> ViewType.none Then
            Me.SetReadability(readable)
        End If
        RaiseEvent ReadabilityHasChanged(Me, readable)
    End Sub

    ''' <summary>
    ''' Works like ReadabilityChanged, but for writability.
    ''' </summary>
    Friend Sub WritabilityChanged()
        Dim writable As Boolean = Me.m_data.Writable
        If Me.m_type <> ViewType.none Then
            Me.SetWritability(writable)
        End If
        RaiseEvent WritabilityHasChanged(Me, writable)
    End Sub

    ''' <summary>
    ''' Refreshes the control without force, so a focused text box keeps what the user is typing,
    ''' and then raises DataHasChanged.
    ''' </summary>
    Friend Sub DataChanged()
        If Me.m_type <> ViewType.none Then
            Me.UpdateControl()
        End If
        RaiseEvent DataHasChanged(Me)
    End Sub

    ''' <summary>
    ''' Same as DataChanged, except that force also overwrites a focused text box.
    ''' </summary>
    Friend Sub DataChangedPrio()
        If Me.m_type <> ViewType.none Then
            Me.UpdateControl(True)
        End If
        RaiseEvent DataHasChanged(Me)
    End Sub

    ''' <summary>
    ''' Refreshes the control so the italic default mark follows the new default value. It raises no
    ''' event.
    ''' </summary>
    Friend Sub DefaultChanged()
        Me.UpdateControl()
    End Sub

    ''' <summary>
    ''' Refreshes the control so the displayed state follows the parameter. Like DefaultChanged, it
    ''' raises no event.
    ''' </summary>
    Friend Sub UpdatedChanged()
        Me.UpdateControl()
    End Sub

    ''' <summary>
    ''' Refills the combo list first, because names and value count may have changed and
    ''' SetCmbboxVal can select only items that are present. It then re-reads the value, readability
    ''' and writability in that order, and the last two calls raise their events.
    ''' </summary>
    Friend Sub DefinitionChanged()
        Dim cmb As ComboBox = TryCast(Me.m_ctrl, ComboBox)
        If Not cmb Is Nothing Then
            Me.FillComboBox(cmb)
        End If
        Me.UpdateControl()
        Me.ReadabilityChanged()
        Me.WritabilityChanged()
    End Sub

    ''' <summary>
    ''' Writes the box's text into the parameter unless m_updating shows that the text was put there
    ''' by SetTextboxText. In the numeric modes, "0x1F" and "&amp;H1F" are read as hexadecimal 31
    ''' and plain digits are read as decimal, so typing "10" in hexadecimal mode gives Value 10,
    ''' shown as "0xA". The prefix check is case-sensitive, so "0X1F" fails to parse. Input that
    ''' fails to parse leaves Value unchanged.
    ''' </summary>
    Private Sub TextBoxUpdated()
        Dim txt As TextBox = TryCast(Me.m_ctrl, TextBox)
        If Not Me.m_updating AndAlso txt IsNot Nothing Then
            If Me.m_texttype = TextType.ttValueText Then
                Me.m_data.Text = txt.Text
            Else
                If Me.m_texttype <> TextType.ttValueText Then
                    Dim s As String = Trim(txt.Text)
                    If s.StartsWith("0x") Then
                        s = "&H" + s.Substring(2)
                    End If
                    Dim number As UInteger
                    Dim parsed As Boolean
                    If s.StartsWith("&H") Then
                        parsed = UInt32.TryParse(s.Substring(2), NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, number)
                    Else
                        ' Without a hexadecimal prefix the text is parsed with the current
                        ' culture's integer rules. A negative number or one above
                        ' UInteger.MaxValue fails.
                        parsed = UInt32.TryParse(s, number)
                    End If
                    If parsed Then
                        Me.m_data.Value = number
                    End If
                End If
            End If
            ' Re-displays the parameter. A focused box keeps its text until focus leaves or Enter
            ' forces a rewrite.
            Me.UpdateControl()
        End If
    End Sub

    ''' <summary>
    ''' Handles both SelectionChangeCommitted and LostFocus. When the parameter is not writable, the
    ''' user's pick is undone by reselecting the current value. An empty selection is ignored.
    ''' </summary>
    Private Sub ComboBox_ChangeCommitted(ByVal Sender As Object, ByVal e As EventArgs)
        Dim cmb As ComboBox = TryCast(Me.m_ctrl, ComboBox)
        If Not Me.m_updating AndAlso Not cmb Is Nothing AndAlso cmb.SelectedIndex >= 0 Then
            If Me.m_data.Writable Then
                Dim item As ComboBoxItem = TryCast(cmb.SelectedItem, ComboBoxItem)
                If item IsNot Nothing Then
                    Me.m_data.Value = item.ItemData
                End If
            Else
                Me.UpdateControl()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shared by the CheckedChanged events of the check box and led views and by the Click event of
    ''' the button view. A check box writes 1 or 0, and a button writes its own caption as the
    ''' parameter Text.
    ''' </summary>
    Private Sub ChkBox_CheckChanged(ByVal Sender As Object, ByVal e As EventArgs)
        Dim chk As CheckBox = TryCast(Me.m_ctrl, CheckBox)
        If Not Me.m_updating Then
            If Not chk Is Nothing Then
                Me.m_data.Value = IIf(chk.Checked, 1, 0)
            Else
                Dim btn As Button = TryCast(Me.m_ctrl, Button)
                If Not btn Is Nothing Then
                    Me.m_data.Text = btn.Text
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' In a radio group, both the button being cleared and the one being set raise CheckedChanged.
    ''' Only the button that became checked writes its value.
    ''' </summary>
    Private Sub RadioBtn_CheckChanged(ByVal Sender As Object, ByVal e As EventArgs)
        Dim rbt As RadioButton = TryCast(Me.m_ctrl, RadioButton)
        If Not Me.m_updating AndAlso Not rbt Is Nothing AndAlso rbt.Checked Then
            Me.m_data.Value = Me.m_value
        End If
    End Sub

    ''' <summary>
    ''' Writes only when the slider position differs from the parameter, so the same value is not
    ''' written back again.
    ''' </summary>
    Private Sub TrackBar_ValueChanged(ByVal Sender As Object, ByVal e As EventArgs)
        Dim trb As TrackBar = TryCast(Me.m_ctrl, TrackBar)
        If Not Me.m_updating AndAlso Not trb Is Nothing AndAlso trb.Value <> Me.m_data.Value Then
            Me.m_data.Value = trb.Value
        End If
    End Sub

    Private Sub Textbox_LostFocus(ByVal Sender As Object, ByVal e As EventArgs)
        Me.TextBoxUpdated()
    End Sub

    ''' <summary>
    ''' Enter commits the text at once and then rewrites the focused box with force, which shows the
    ''' normalised form. For example, "0x00ff" in hexadecimal mode becomes "0xFF". SuppressKeyPress
    ''' stops the key from reaching the box as a character.
    ''' </summary>
    Private Sub Textbox_KeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs)
        Dim txt As TextBox = TryCast(Me.m_ctrl, TextBox)
        If txt IsNot Nothing Then
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                e.SuppressKeyPress = True
                Me.TextBoxUpdated()
                Me.SetTextboxText(txt, True)
            ElseIf e.KeyCode = Keys.F1 Then
                ' F1 opens the same info view as clicking the info icon.
                Globals.lblInfo_Click(Me.m_infoIcon, EventArgs.Empty)
            End If
        End If
    End Sub

    Private Sub Combobox_KeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs)
        Dim cmb As ComboBox = TryCast(m_ctrl, ComboBox)
        If Not cmb Is Nothing Then
            If e.KeyCode = Keys.F1 Then
                Globals.lblInfo_Click(Me.m_infoIcon, EventArgs.Empty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each edit of a plain TextBox is parsed right away, so valid input reaches the parameter
    ''' while the user is still typing.
    ''' </summary>
    Private Sub Textbox_TextChanged(ByVal Sender As Object, ByVal e As EventArgs)
        If TypeOf m_ctrl Is TextBox Then
            Me.TextBoxUpdated()
        End If
    End Sub

    ''' <summary>
    ''' Owner-draws each entry. Entries are grey on the control background when the combo box is
    ''' disabled or the parameter is not writable, blue when the parameter is Changed, and the
    ''' normal text colour otherwise. An index of -1 means there is no item to draw, so only the
    ''' background and focus rectangle are drawn.
    ''' </summary>
    Private Sub DrawCmbboxItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs)
        Dim cmb As ComboBox = TryCast(Me.m_ctrl, ComboBox)
        If Not cmb Is Nothing Then
            e.DrawBackground()
            If e.Index >= 0 Then
                Dim brush As Brush
                If Not cmb.Enabled Or Not Me.m_data.Writable Then
                    brush = SystemBrushes.GrayText
                    e.Graphics.FillRectangle(SystemBrushes.Control, e.Bounds)
                Else
                    brush = If(Me.m_data.Changed, Brushes.Blue, SystemBrushes.ControlText)
                End If
                Dim font As Font
                ' Italic marks entries whose value is not the default value.
                If TryCast(cmb.Items.Item(e.Index), ComboBoxItem).ItemData = Me.m_data.DefaultValue Then
                    font = Control.DefaultFont
                Else
                    font = New Font(Control.DefaultFont.Name, Control.DefaultFont.Size, FontStyle.Regular Or FontStyle.Italic)
                End If
                e.Graphics.DrawString(cmb.Items.Item(e.Index).ToString(), font, brush, e.Bounds, StringFormat.GenericDefault)
                ' Only a font created here is disposed; the shared default font is kept.
                If font IsNot Control.DefaultFont Then font.Dispose()
            End If
            e.DrawFocusRectangle()
        End If
    End Sub

    ''' <summary>
    ''' Adds one ComboBoxItem for each value name that is not empty and keeps the value number as
    ''' ItemData. For example, names "A", "", "C" give items A(0) and C(2), so value 2 sits at list
    ''' index 1.
    ''' </summary>
    Private Sub FillComboBox(ByVal cmb As ComboBox)
        cmb.Items.Clear()
        cmb.BeginUpdate()
        Dim vc As UInteger = Me.m_data.ValueCount
        ' The vc > 0 guard matters because vc - 1 on a UInteger of 0 would overflow.
        If vc > 0 Then
            For i As UInteger = 0 To vc - 1
                Dim s As String = Me.m_data(i)
                If s.Length > 0 Then
                    cmb.Items.Add(New ComboBoxItem(s, i))
                End If
            Next
        End If
        cmb.EndUpdate()
    End Sub

    ''' <summary>
    ''' DropDownList limits the user to the listed entries, and OwnerDrawFixed is required for
    ''' DrawItem to be raised. LostFocus is routed to the commit handler, so a selection also counts
    ''' when focus leaves.
    ''' </summary>
    Private Sub InitComboBox(ByVal cmb As ComboBox)
        cmb.DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler cmb.DrawItem, New System.Windows.Forms.DrawItemEventHandler(AddressOf DrawCmbboxItem)
        cmb.DrawMode = DrawMode.OwnerDrawFixed
        cmb.FlatStyle = FlatStyle.Popup
        cmb.ValueMember = "ItemData"
        Me.FillComboBox(cmb)
        AddHandler cmb.SelectionChangeCommitted, New EventHandler(AddressOf ComboBox_ChangeCommitted)
        AddHandler cmb.LostFocus, New EventHandler(AddressOf ComboBox_ChangeCommitted)
    End Sub

    ''' <summary>
    ''' Sets the range to 0 to ValueCount - 1, so ValueCount must be at least 1. TickFrequency grows
    ''' until vc * 4 \ frequency fits the client width. For example, with vc = 100 and a width of
    ''' 150 it stops at 3, because 400 \ 3 = 133. LargeChange is a tenth of vc, so 100 gives 10, and
    ''' any vc of 10 or less gives 1.
    ''' </summary>
    Private Sub InitTrackBar(ByVal tb As TrackBar)
        Dim vc As UInteger = Me.m_data.ValueCount
        tb.SetRange(0, vc - 1)
        tb.TickFrequency = 1
        While ((vc * 4) \ tb.TickFrequency) > tb.ClientSize.Width
            tb.TickFrequency += 1
        End While
        tb.SmallChange = 1
        tb.LargeChange = IIf(vc > 10, vc \ 10, 1)
        AddHandler tb.ValueChanged, New EventHandler(AddressOf TrackBar_ValueChanged)
    End Sub

    ''' <summary>
    ''' Removes all other tooltips first, then shows the parameter's description offset by the
    ''' control's width and height, just past its lower-right corner.
    ''' </summary>
    Public Sub ShowTooltip()
        If Not Model.Tooltip Is Nothing Then
            Model.Tooltip.RemoveAll()
            Model.Tooltip.Show(Me.m_data.Description, Me.Ctrl, Me.Ctrl.Width, Me.Ctrl.Height)
        End If
    End Sub

    Public Sub MouseEnter(ByVal Sender As Object, ByVal e As EventArgs)
        Me.ShowTooltip()
    End Sub

    ''' <summary>
    ''' Hides the tooltip for whichever control the mouse left, either the bound control or its
    ''' caption label, and clears the title.
    ''' </summary>
    Public Sub MouseLeave(ByVal Sender As Object, ByVal e As EventArgs)
        Dim ctrl As Control = TryCast(Sender, Control)
        If ctrl IsNot Nothing And Not Model.Tooltip Is Nothing Then
            Model.Tooltip.ToolTipTitle = ""
            Model.Tooltip.Hide(ctrl)
        End If
    End Sub

    ''' <summary>
    ''' Matches the led's info-click signature and opens the same info view as F1.
    ''' </summary>
    Public Sub LedInfo_Click(ByVal sender As led, ByVal active As Boolean)
        Globals.lblInfo_Click(Me.m_infoIcon, EventArgs.Empty)
    End Sub

    Public ReadOnly Property HasControl() As Boolean
        Get
            Return Not (Me.Ctrl Is Nothing)
        End Get
    End Property

    Public ReadOnly Property HasLabel() As Boolean
        Get
            Return Not (Me.Label Is Nothing)
        End Get
    End Property

    Private Function ContextInValid(ByVal ctrl As Control, ByVal param As UInteger) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' When allowAll is set, the context check is skipped. The box loses its border and is fixed at
    ''' 22 pixels high. The control is filled before the optional caption label is set up, and the
    ''' view registers with Model last. The control and the label both carry the parameter number in
    ''' Tag.
    ''' </summary>
    Public Sub New(ByVal ctrl As TextBox, ByVal param As UInteger, Optional ByVal lbl As Label = Nothing, Optional ByVal t As TextType = TextType.ttValueText, Optional ByVal allowAll As Boolean = False)
        If allowAll OrElse Not Me.ContextInValid(ctrl, param) Then
            Me.m_ctrl = ctrl
            ctrl.Tag = param
            ctrl.BorderStyle = BorderStyle.None
            ctrl.MinimumSize = New Size(ctrl.Width, 22)
            ctrl.Height = 22
            Me.m_texttype = t
            Me.m_type = ViewType.textbox
            Me.m_data = New Parameter(param)
            AddHandler ctrl.LostFocus, New EventHandler(AddressOf Me.Textbox_LostFocus)
            AddHandler ctrl.KeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf Textbox_KeyDown)
            AddHandler ctrl.TextChanged, New EventHandler(AddressOf Me.Textbox_TextChanged)
            AddHandler ctrl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
            AddHandler ctrl.MouseLeave, New EventHandler(AddressOf Me.MouseLeave)
            AddHandler ctrl.VisibleChanged, New System.EventHandler(AddressOf Ctrl_VisibleChanged)
            UpdateControl()
            If Not lbl Is Nothing Then
                Me.m_lbl = lbl
                lbl.Text = Me.m_data.Caption
                lbl.Tag = param
                AddHandler lbl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
                AddHandler lbl.MouseLeave, New System.EventHandler(AddressOf Me.MouseLeave)
            End If
            Model.Register(Me)
        End If
    End Sub

    ''' <summary>
    ''' Same setup as the TextBox constructor, except that the border style is left unchanged.
    ''' </summary>
    Public Sub New(ByVal ctrl As FlatTextbox, ByVal param As UInteger, Optional ByVal lbl As Label = Nothing, Optional ByVal t As TextType = TextType.ttValueText, Optional ByVal allowAll As Boolean = False)
        If allowAll OrElse Not Me.ContextInValid(ctrl, param) Then
            Me.m_ctrl = ctrl
            ctrl.AccessibleRole = AccessibleRole.Text
            ctrl.Tag = param
            ctrl.MinimumSize = New Size(ctrl.Width, 22)
            ctrl.Height = 22
            Me.m_texttype = t
            Me.m_type = ViewType.flattextbox
            Me.m_data = New Parameter(param)
            AddHandler ctrl.LostFocus, New EventHandler(AddressOf Me.Textbox_LostFocus)
            AddHandler ctrl.KeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf Textbox_KeyDown)
            AddHandler ctrl.TextChanged, New EventHandler(AddressOf Me.Textbox_TextChanged)
            AddHandler ctrl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
            AddHandler ctrl.MouseLeave, New EventHandler(AddressOf Me.MouseLeave)
            AddHandler ctrl.VisibleChanged, New System.EventHandler(AddressOf Ctrl_VisibleChanged)
            UpdateControl()
            If Not lbl Is Nothing Then
                Me.m_lbl = lbl
                lbl.Text = Me.m_data.Caption
                lbl.Tag = param
                AddHandler lbl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
                AddHandler lbl.MouseLeave, New System.EventHandler(AddressOf Me.MouseLeave)
            End If
            Model.Register(Me)
        End If
    End Sub

    ''' <summary>
    ''' normOpen chooses the caption: the name of value 1 when true, otherwise the name of value 0.
    ''' Clicking the button writes that caption as the parameter Text.
    ''' </summary>
    Public Sub New(ByVal btn As Windows.Forms.Button, ByVal param As UInteger, ByVal normOpen As Boolean, Optional ByVal lbl As Label = Nothing, Optional ByVal allowAll As Boolean = False)
        If allowAll OrElse Not Me.ContextInValid(Me.Ctrl, param) Then
            Me.m_ctrl = btn
            btn.AccessibleRole = AccessibleRole.PushButton
            Me.Ctrl.Tag = param
            Me.m_type = ViewType.button
            Me.m_data = New Parameter(param)
            If normOpen Then
                btn.Text = Me.m_data(1)
            Else
                btn.Text = Me.m_data(0)
            End If
            AddHandler btn.Click, New System.EventHandler(AddressOf ChkBox_CheckChanged)
            AddHandler Me.Ctrl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
            AddHandler Me.Ctrl.MouseLeave, New EventHandler(AddressOf Me.MouseLeave)
            AddHandler Me.Ctrl.VisibleChanged, New System.EventHandler(AddressOf Ctrl_VisibleChanged)
            btn.FlatStyle = FlatStyle.Flat
            btn.FlatAppearance.BorderSize = 1
            Me.UpdateControl()
            If Not lbl Is Nothing Then
                Me.m_lbl = lbl
                lbl.Text = Me.m_data.Caption
                lbl.Tag = param
                AddHandler lbl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
                AddHandler lbl.MouseLeave, New System.EventHandler(AddressOf Me.MouseLeave)
            End If
            Model.Register(Me)
        End If
    End Sub

    ''' <summary>
    ''' A check box view. Its CheckedChanged event writes 1 or 0 to the parameter.
    ''' </summary>
    Public Sub New(ByVal ctrl As CheckBox, ByVal param As UInteger, Optional ByVal lbl As Label = Nothing, Optional ByVal allowAll As Boolean = False)
        If allowAll OrElse Not Me.ContextInValid(ctrl, param) Then
            Me.m_ctrl = ctrl
            ctrl.AccessibleRole = AccessibleRole.CheckButton
            ctrl.Tag = param
            Me.m_type = ViewType.chkbox
            Me.m_data = New Parameter(param)
            AddHandler ctrl.CheckedChanged, New System.EventHandler(AddressOf ChkBox_CheckChanged)
            AddHandler ctrl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
            AddHandler ctrl.MouseLeave, New EventHandler(AddressOf Me.MouseLeave)
            AddHandler ctrl.VisibleChanged, New System.EventHandler(AddressOf Ctrl_VisibleChanged)
            ctrl.FlatStyle = FlatStyle.Flat
            Me.UpdateControl()
            If Not lbl Is Nothing Then
                Me.m_lbl = lbl
                lbl.Text = Me.m_data.Caption
                lbl.Tag = param
                AddHandler lbl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
                AddHandler lbl.MouseLeave, New System.EventHandler(AddressOf Me.MouseLeave)
            End If
            Model.Register(Me)
        End If
    End Sub

    ''' <summary>
    ''' Sets up a ChkboxSizable exactly like a CheckBox, as a chkbox view.
    ''' </summary>
    Public Sub New(ByVal ctrl As ChkboxSizable, ByVal param As UInteger, Optional ByVal lbl As Label = Nothing, Optional ByVal allowAll As Boolean = False)
        If allowAll OrElse Not Me.ContextInValid(ctrl, param) Then
            Me.m_ctrl = ctrl
            ctrl.AccessibleRole = AccessibleRole.CheckButton
            ctrl.Tag = param
            Me.m_type = ViewType.chkbox
            Me.m_data = New Parameter(param)
            AddHandler ctrl.CheckedChanged, New System.EventHandler(AddressOf ChkBox_CheckChanged)
            AddHandler ctrl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
            AddHandler ctrl.MouseLeave, New EventHandler(AddressOf Me.MouseLeave)
            AddHandler ctrl.VisibleChanged, New System.EventHandler(AddressOf Ctrl_VisibleChanged)
            ctrl.FlatStyle = FlatStyle.Flat
            Me.UpdateControl()
            If Not lbl Is Nothing Then
                Me.m_lbl = lbl
                lbl.Text = Me.m_data.Caption
                lbl.Tag = param
                AddHandler lbl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
                AddHandler lbl.MouseLeave, New System.EventHandler(AddressOf Me.MouseLeave)
            End If
            Model.Register(Me)
        End If
    End Sub

    ''' <summary>
    ''' The led shows the parameter's caption as its own text. DisplayHint picks Color and, for the
    ''' two-colour hints, Color2nd. The three Orange hints set only Color.
    ''' </summary>
    Public Sub New(ByVal ctrl As led, ByVal param As UInteger, Optional ByVal lbl As Label = Nothing, Optional ByVal allowAll As Boolean = False)
        Dim yellow As Color
        Dim red As Color
        Dim green As Color
        yellow = Color.FromArgb(-2707183)
        red = Color.FromArgb(-6024943)
        green = Color.FromArgb(-16755123)
        If allowAll OrElse Not Me.ContextInValid(ctrl, param) Then
            Me.m_ctrl = ctrl
            ctrl.Tag = param
            Me.m_type = ViewType.led
            Me.m_data = New Parameter(param)
            AddHandler ctrl.CheckedChanged, New System.EventHandler(AddressOf ChkBox_CheckChanged)
            AddHandler ctrl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
            AddHandler ctrl.MouseLeave, New EventHandler(AddressOf Me.MouseLeave)
            AddHandler ctrl.VisibleChanged, New System.EventHandler(AddressOf Ctrl_VisibleChanged)
            ctrl.Text = Me.m_data.Caption
            ctrl.FlatStyle = FlatStyle.Flat
            Select Case Me.m_data.DisplayHint
                Case nbm_types.cm_displayHint.LedGreenRed
                    ctrl.Color = red
                    ctrl.Color2nd = green
                    Exit Select
                Case nbm_types.cm_displayHint.LedGreenYellow
                    ctrl.Color = yellow
                    ctrl.Color2nd = green
                    Exit Select
                Case nbm_types.cm_displayHint.LedOrangeGreen
                    ctrl.Color = green
                    Exit Select
                Case nbm_types.cm_displayHint.LedOrangeRed
                    ctrl.Color = red
                    Exit Select
                Case nbm_types.cm_displayHint.LedOrangeYellow
                    ctrl.Color = yellow
                    Exit Select
                Case nbm_types.cm_displayHint.LedRedGreen
                    ctrl.Color = green
                    ctrl.Color2nd = red
                    Exit Select
                Case nbm_types.cm_displayHint.LedRedYellow
                    ctrl.Color = yellow
                    ctrl.Color2nd = red
                    Exit Select
                Case nbm_types.cm_displayHint.LedYellowGreen
                    ctrl.Color = green
                    ctrl.Color2nd = yellow
                    Exit Select
                Case nbm_types.cm_displayHint.LedYellowRed
                    ctrl.Color = red
                    ctrl.Color2nd = yellow
                    Exit Select
            End Select
            Me.UpdateControl()
            If Not Me.m_infoIcon Is Nothing Then
                Me.m_infoIcon.Visible = True
                ctrl.DrawInfo = False
            Else
                ctrl.DrawInfo = True
            End If
            If Not lbl Is Nothing Then
                Me.m_lbl = lbl
                lbl.Text = Me.m_data.Caption
                lbl.Tag = param
                AddHandler lbl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
                AddHandler lbl.MouseLeave, New System.EventHandler(AddressOf Me.MouseLeave)
            End If
            Model.Register(Me)
            ctrl.Top += 3
        End If
    End Sub

    ''' <summary>
    ''' After registering, this is the only constructor that applies readability and writability at
    ''' once, which also raises both events.
    ''' </summary>
    Public Sub New(ByVal ctrl As ComboBox, ByVal param As UInteger, Optional ByVal lbl As Label = Nothing, Optional ByVal allowAll As Boolean = False)
        If allowAll OrElse Not Me.ContextInValid(ctrl, param) Then
            Me.m_ctrl = ctrl
            ctrl.AccessibleRole = AccessibleRole.DropList
            ctrl.Tag = param
            Me.m_type = ViewType.dropdownlist
            Me.m_data = New Parameter(param)
            Me.InitComboBox(ctrl)
            Me.UpdateControl()
            AddHandler ctrl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
            AddHandler ctrl.MouseLeave, New EventHandler(AddressOf Me.MouseLeave)
            AddHandler ctrl.KeyDown, New System.Windows.Forms.KeyEventHandler(AddressOf Combobox_KeyDown)
            AddHandler ctrl.VisibleChanged, New System.EventHandler(AddressOf Ctrl_VisibleChanged)
            If Not lbl Is Nothing Then
                Me.m_lbl = lbl
                lbl.Text = Me.m_data.Caption
                lbl.Tag = param
                AddHandler lbl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
                AddHandler lbl.MouseLeave, New System.EventHandler(AddressOf Me.MouseLeave)
            End If
            Model.Register(Me)
            Me.ReadabilityChanged()
            Me.WritabilityChanged()
        End If
    End Sub

    ''' <summary>
    ''' The bound label shows Parameter.Text, and the optional lbl receives the caption.
    ''' </summary>
    Public Sub New(ByVal ctrl As System.Windows.Forms.Label, ByVal param As UInteger, Optional ByVal lbl As Label = Nothing, Optional ByVal allowAll As Boolean = False)
        If allowAll OrElse Not Me.ContextInValid(ctrl, param) Then
            Me.m_ctrl = ctrl
            ctrl.AccessibleRole = AccessibleRole.StaticText
            ctrl.Tag = param
            Me.m_type = ViewType.label
            Me.m_data = New Parameter(param)
            Me.UpdateControl()
            AddHandler ctrl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
            AddHandler ctrl.MouseLeave, New EventHandler(AddressOf Me.MouseLeave)
            AddHandler ctrl.VisibleChanged, New System.EventHandler(AddressOf Ctrl_VisibleChanged)
            If Not lbl Is Nothing Then
                Me.m_lbl = lbl
                lbl.Text = Me.m_data.Caption
                lbl.Tag = param
                AddHandler lbl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
                AddHandler lbl.MouseLeave, New System.EventHandler(AddressOf Me.MouseLeave)
            End If
            Model.Register(Me)
        End If
    End Sub

    ''' <summary>
    ''' InitTrackBar runs before UpdateControl so the range is in place before the value is
    ''' assigned. This view has no caption label.
    ''' </summary>
    Public Sub New(ByVal ctrl As System.Windows.Forms.TrackBar, ByVal param As UInteger, Optional ByVal allowAll As Boolean = False)
        If allowAll OrElse Not Me.ContextInValid(ctrl, param) Then
            Me.m_ctrl = ctrl
            ctrl.AccessibleRole = AccessibleRole.Slider
            ctrl.Tag = param
            Me.m_type = ViewType.slider
            Me.m_data = New Parameter(param)
            Me.InitTrackBar(ctrl)
            Me.UpdateControl()
            AddHandler ctrl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
            AddHandler ctrl.MouseLeave, New EventHandler(AddressOf Me.MouseLeave)
            AddHandler ctrl.VisibleChanged, New System.EventHandler(AddressOf Ctrl_VisibleChanged)
            Model.Register(Me)
        End If
    End Sub

    ''' <summary>
    ''' value is the parameter value this button stands for. It is stored before UpdateControl so
    ''' the first checked state is correct, and the button's text is that value's name.
    ''' </summary>
    Public Sub New(ByVal ctrl As System.Windows.Forms.RadioButton, ByVal param As UInteger, ByVal value As UInteger, Optional ByVal allowAll As Boolean = False)
        If allowAll OrElse Not Me.ContextInValid(ctrl, param) Then
            Me.m_ctrl = ctrl
            ctrl.AccessibleRole = AccessibleRole.RadioButton
            ctrl.Tag = param
            Me.m_type = ViewType.radio
            Me.m_data = New Parameter(param)
            Me.m_value = value
            AddHandler ctrl.CheckedChanged, New System.EventHandler(AddressOf RadioBtn_CheckChanged)
            AddHandler ctrl.MouseEnter, New EventHandler(AddressOf Me.MouseEnter)
            AddHandler ctrl.MouseLeave, New EventHandler(AddressOf Me.MouseLeave)
            AddHandler ctrl.VisibleChanged, New System.EventHandler(AddressOf Ctrl_VisibleChanged)
            ctrl.Text = Me.m_data(value)
            Me.UpdateControl()
            Model.Register(Me)
        End If
    End Sub

    ''' <summary>
    ''' A view without a control. Because its type is none, the notification methods only raise the
    ''' public events, so code can follow a parameter without binding a control.
    ''' </summary>
    Public Sub New(ByVal param As UInteger)
        Me.m_ctrl = Nothing
        Me.m_data = New Parameter(param)
        Me.m_type = ViewType.none
        Model.Register(Me)
    End Sub
End Class
