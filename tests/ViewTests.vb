Imports mvc
Imports Midevik.My

''' <summary>
''' Editing, keys and help through the views that Builder makes in the main window.
''' </summary>
<TestFixture>
Public Class ViewTests
    Inherits MainWindowTest

    ''' <summary>
    ''' Drives one control of each kind that Builder makes and checks that each edit reaches the
    ''' model parameter with the same name as the control; a ticked check box stores 1 and is also
    ''' redrawn in blue italics.
    ''' </summary>
    <Test>
    Public Sub J6_EachViewKindTakesAnEdit()
        MySettings.Default.Automatic = False
        main = Connected(Start())
        Dim ewEna As CheckBox = CType(ControlOf("ewEna"), CheckBox)
        ewEna.Checked = True
        Assert.That(Model.Parameter("ewEna").Value, Iz.EqualTo(1), "ewEna")
        Assert.That(ewEna.ForeColor, Iz.EqualTo(Color.Blue))
        Assert.That(ewEna.Font.Italic, Iz.True)

        Dim vset As ComboBox = CType(ControlOf("Vset"), ComboBox)
        vset.SelectedIndex = 2
        ' In WinForms, setting SelectedIndex in code does not raise SelectionChangeCommitted, so
        ' the test raises it through CallOn to run the view's commit handler.
        CallOn(vset, "OnSelectionChangeCommitted", EventArgs.Empty)
        Assert.That(Model.Parameter("Vset").Value, Iz.EqualTo(2))

        CType(ControlOf("clrAlarm"), Button).PerformClick()
        Assert.That(Model.Parameter("clrAlarm").Value, Iz.EqualTo(1), "clrAlarm")
        ' The two buttons leave different values, 1 for clrAlarm and 0 for batConn, so a click
        ' does not store the same value for every button.
        CType(ControlOf("batConn"), Button).PerformClick()
        Assert.That(Model.Parameter("batConn").Value, Iz.EqualTo(0))

        Dim trim As FlatTextbox = CType(ControlOf("Vtrim"), FlatTextbox)
        ' Hex with a 0x prefix, the &H form and decimal all parse to 31, and the box rewrites each
        ' to 0x1F; resetting the parameter to 0 on each pass shows the new text was really parsed.
        For Each text As String In {"0x1F", "&H1F", "31"}
            Model.Parameter("Vtrim").Value = 0
            trim.Text = text
            Assert.That(Model.Parameter("Vtrim").Value, Iz.EqualTo(31), text)
            Assert.That(trim.Text, Iz.EqualTo("0x1F"), text)
        Next
        ' Text that does not parse leaves the stored 31 untouched.
        trim.Text = "zz"
        Assert.That(Model.Parameter("Vtrim").Value, Iz.EqualTo(31))
        ' While the box has the focus, only Enter puts the value back in its own form.
        trim.Focus()
        trim.Text = "32"
        Assert.That(trim.Text, Iz.EqualTo("32"))
        ' On Enter the box rewrites decimal 32 as its hex form 0x20.
        CallOn(trim, "OnKeyDown", New KeyEventArgs(Windows.Forms.Keys.Enter))
        Assert.That(trim.Text, Iz.EqualTo("0x20"))

        ' Display-only parameters show up in three ways: a read-only text box, a disabled control
        ' and an empty text.
        Assert.That(CType(ControlOf("actVcap"), FlatTextbox).ReadOnly, Iz.True)
        Assert.That(ControlOf("fuelGauge").Enabled, Iz.False)
        Assert.That(ControlOf("unlockKey").Text, Iz.Empty)
    End Sub

    <Test>
    Public Sub J9_AShortcutFocusesItsControlAndTogglesItsValue()
        MySettings.Default.Automatic = False
        main = Connected(Start())
        ' The window starts with focus on onDemand, so the later focus check shows that the
        ' shortcut moved it.
        Assert.That(main.ActiveControl, Iz.SameAs(ControlOf("onDemand")))
        Keys(main, "ctrl+F3")
        Assert.That(Model.Parameter("forceActState").Value, Iz.EqualTo(1))
        Assert.That(main.ActiveControl, Iz.SameAs(ControlOf("forceActState")))
        ' The modifier must be held; more modifiers still match.
        Keys(main, "F3")
        Assert.That(Model.Parameter("forceActState").Value, Iz.EqualTo(1))
        ' The same value goes from 1 to 0 on the second matching press, so the shortcut flips the
        ' value instead of setting it.
        Keys(main, "ctrl+shift+F3")
        Assert.That(Model.Parameter("forceActState").Value, Iz.EqualTo(0))
    End Sub

    <Test>
    Public Sub J10_HelpForAParameter()
        main = Connected(Start())
        Dim onDemand As Control = ControlOf("onDemand")
        CallOn(onDemand, "OnMouseEnter", EventArgs.Empty)
        ' Peek reads the tooltip's private tooltip_window field, whose text must be the
        ' parameter's Description after the mouse enters the control.
        Assert.That(CType(Peek(main.theTooltip, "tooltip_window"), Control).Text, Iz.EqualTo(Model.Parameter("onDemand").Description))

        Dim boxes As List(Of String) = MessageBoxes()
        Dim click As New MouseEventArgs(MouseButtons.Left, 1, 2, 2, 0)
        CallOn(onDemand, "OnMouseUp", click)
        Pump(200)
        ' A plain left click shows no box, even after 200 ms of pumping.
        Assert.That(boxes, Iz.Empty)
        ' The click runs inside Keys while ctrl is held, and only then does the Details text
        ' appear in a box.
        Keys(main, "ctrl", Sub() CallOn(onDemand, "OnMouseUp", click))
        Assert.That(boxes, Iz.EqualTo({Model.Parameter("onDemand").Details}))

        ' The info icon is found by the name inf plus the parameter name; unlockKey has none,
        ' while onDemand's icon carries the path of its HTML page in Tag.
        Assert.That(ControlOf("unlockKey").Parent.Controls("infunlockKey"), Iz.Null)
        Dim icon As Control = onDemand.Parent.Controls("infonDemand")
        Assert.That(CStr(icon.Tag), Does.EndWith("info\onDemand.html"))
        CallOn(icon, "OnClick", EventArgs.Empty)
        Assert.That(Pump(500, Function() InfoWindows.Count = 1), Iz.True)
        CallOn(ControlOf("Vset"), "OnKeyDown", New KeyEventArgs(Windows.Forms.Keys.F1))
        Assert.That(Pump(500, Function() InfoWindows.Count = 2), Iz.True)
        ' Escape (character 27) hides the info window instead of closing it, since it is still
        ' listed in OpenForms afterwards.
        CallOn(InfoWindows.Last(), "OnKeyPress", New KeyPressEventArgs(ChrW(27)))
        Assert.That(InfoWindows.Last().Visible, Iz.False)
    End Sub

    ''' <summary>
    ''' The list is rebuilt from Application.OpenForms on each read, so counts include hidden info
    ''' windows and reflect the moment of the call.
    ''' </summary>
    Private ReadOnly Property InfoWindows As List(Of frmInfo)
        Get
            Return Application.OpenForms.OfType(Of frmInfo)().ToList()
        End Get
    End Property
End Class
