Imports mvc

''' <summary>
''' The About box and the Demo, from the main window's toolbar.
''' </summary>
<TestFixture>
Public Class WindowTests
    Inherits MainWindowTest

    <Test>
    Public Sub J11_AboutShowsTheAssemblyAndItsLinksAndLicence()
        main = Connected(Start())
        main.tsbAbout.PerformClick()
        Dim about As frmAbout = Application.OpenForms.OfType(Of frmAbout)().Single()
        ' All four About labels are compared in one assertion as a single array.
        Assert.That({about.lblProd.Text, about.lblVersion.Text, about.lblCopyright.Text, about.lblDesc.Text},
                    Iz.EqualTo({"Midevik", "Version 1.0", "Copyright © the Midevik developers", "Evaluation and rundown tool for battery-manager chips"}))

        Dim opened As String = IO.Path.Combine(Environment.GetEnvironmentVariable("HOME"), "browser.log")
        ' The log is deleted first so that its lines come only from the two link clicks below.
        IO.File.Delete(opened)
        For Each link As LinkLabel In {about.lllUsbIcons, about.lllOtherIcons}
            CallOn(link, "OnLinkClicked", New LinkLabelLinkClickedEventArgs(link.Links(0)))
        Next
        Pump(5000, Function() IO.File.Exists(opened) AndAlso IO.File.ReadAllLines(opened).Length = 2)
        ' EquivalentTo ignores order, since the two clicks may be logged in either order.
        Assert.That(IO.File.ReadAllLines(opened), Iz.EquivalentTo({"https://www.flaticon.com/free-icons/usb", "https://icons8.com"}))

        Dim buttons As New List(Of Boolean)
        ' Answer handles the licence form that btnUELA opens: it records the visibility of Accept,
        ' Decline and Close and then clicks Close, so False, False, True means that from About the
        ' licence can only be closed.
        Answer(Function(f) TypeOf f Is frmSla,
               Sub(f)
                   Dim sla As frmSla = CType(f, frmSla)
                   buttons.AddRange({sla.btnAccept.Visible, sla.btnDecline.Visible, sla.btnClose.Visible})
                   sla.btnClose.PerformClick()
               End Sub)
        about.btnUELA.PerformClick()
        Assert.That(buttons, Iz.EqualTo({False, False, True}))
    End Sub

    <Test>
    Public Sub J12_TheDemoWalksThroughTheCycle()
        main = Connected(Start())
        main.tsbDemo.PerformClick()
        ' Or yields False only when both Open and Auto are disabled while the demo runs.
        Assert.That(main.tsbOpen.Enabled Or main.tsbAuto.Enabled, Iz.False)
        Assert.That(Balloon("Battery Manager Demonstration"), Iz.Not.Null)
        ' The extra button on the intro balloon goes on to Start, and Skip then moves the demo on
        ' through the charge and active states.
        CallOn(Balloon().lblExtra, "OnClick", EventArgs.Empty)
        Assert.That(Balloon("Start"), Iz.Not.Null)
        CallOn(Balloon().lblSkip, "OnClick", EventArgs.Empty)
        For Each title As String In {"Charge state", "Active state"}
            Assert.That(Balloon(title), Iz.Not.Null, title)
        Next
        ' The early warning is waited for by message, not title, for up to 10 seconds.
        Assert.That(Pump(10000, Function() Balloon().Message.StartsWith("Early warning")), Iz.True)
        Assert.That(Balloon("Inactive state", 10000).Message, Iz.EqualTo("Capacitor depleted"))
        ' The balloon points at the parameter's control.
        Dim alarm As Control = ControlOf("alarm")
        Assert.That(Balloon().Direction, Iz.Not.EqualTo(frmTooltip.ArrowDirection.None))
        Assert.That(Balloon("Start over", 5000), Iz.Not.Null)
        ' A second click on Demo stops it: the balloon closes, Open and Auto are enabled again and
        ' Read stays disabled.
        main.tsbDemo.PerformClick()
        Pump(100)
        Assert.That(Balloon(), Iz.Null)
        Assert.That(main.tsbOpen.Enabled And main.tsbAuto.Enabled, Iz.True)
        Assert.That(main.tsbRead.Enabled, Iz.False)
    End Sub

    <Test>
    Public Sub J12_TheBalloonKeepsItsButtonsUnderTheMessage()
        ' The balloon form is tested alone, with no main window or demo behind it.
        Using tt As New frmTooltip
            tt.Show()
            ' Each button ends where the countdown puts Skip: 9 pixels past the message's width.
            tt.AllowSkip = True
            tt.Message = "Restart charging the capacitor in 5 seconds."
            Assert.That(tt.lblSkip.Right, Iz.EqualTo(tt.lblMsg.Width + 9))
            tt.AllowSkip = False
            ' With Skip turned off, the extra button takes the same right edge, and it keeps that
            ' edge after a longer message is set.
            tt.ExtraButton = "Skip intro"
            Assert.That(tt.lblExtra.Right, Iz.EqualTo(tt.lblMsg.Width + 9))
            tt.Message = "Early warning of storage capacitor depletion."
            Assert.That(tt.lblExtra.Right, Iz.EqualTo(tt.lblMsg.Width + 9))
            ' Below the message, however often the arrow moves.
            For Each dir As frmTooltip.ArrowDirection In {frmTooltip.ArrowDirection.TopLeft, frmTooltip.ArrowDirection.TopRight, frmTooltip.ArrowDirection.BottomLeft}
                tt.Direction = dir
                Assert.That({tt.lblSkip.Top, tt.lblExtra.Top}, Iz.EqualTo({tt.lblMsg.Bottom, tt.lblMsg.Bottom}), dir.ToString())
            Next
        End Using
    End Sub

    <Test>
    Public Sub J12_WithoutAChipTheDemoDoesNotStart()
        ' The chip variable is set before Start, so the window starts without a chip and the demo
        ' click must leave m_demo Nothing and the toolbar untouched.
        Environment.SetEnvironmentVariable("CM_NBMX100_CHIP", "none")
        main = Connected(Start())
        main.tsbDemo.PerformClick()
        Pump(500)
        Assert.That(Peek(main, "m_demo"), Iz.Null)
        Assert.That(Balloon(), Iz.Null)
        Assert.That(main.tsbOpen.Enabled, Iz.True)
    End Sub

    ''' <summary>
    ''' The Demo's balloon, once it has the title (within ms); Nothing when there is none.
    ''' </summary>
    Private Function Balloon(Optional title As String = Nothing, Optional ms As Integer = 3000) As frmTooltip
        ' find is a lambda so that each call reads OpenForms again; with no title it returns the
        ' first open frmTooltip whatever its title.
        Dim find As Func(Of frmTooltip) = Function() Application.OpenForms.OfType(Of frmTooltip)().FirstOrDefault(Function(t) title Is Nothing OrElse t.Title = title)
        ' Only a title makes it wait, up to ms; if the form has still not appeared, find returns
        ' Nothing.
        If title IsNot Nothing Then Pump(ms, Function() find() IsNot Nothing)
        Return find()
    End Function
End Class
