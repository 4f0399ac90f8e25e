Imports mvc
Imports Midevik.My

''' <summary>
''' Each test starts the main window as the program does and closes it again.
''' </summary>
Public MustInherit Class MainWindowTest
    ''' <summary>
    ''' This is the window of the running test: each test sets it through Start, and TearDown closes
    ''' it and clears it.
    ''' </summary>
    Protected main As frmMain

    ''' <summary>
    ''' Each test begins in automatic mode with no_chip as the kept model, so a test that needs
    ''' manual mode sets Automatic to False before it calls Start.
    ''' </summary>
    <SetUp>
    Public Sub Arrange()
        MySettings.Default.Automatic = True
        MySettings.Default.Model = nbm_types.cm_chipType.no_chip
    End Sub

    ''' <summary>
    ''' CloseAll closes every window, stops the answering timers and resets the connection flags and
    ''' the chip variable, so the next test starts from nothing.
    ''' </summary>
    <TearDown>
    Public Sub CloseWindows()
        CloseAll(main)
        main = Nothing
    End Sub

    ''' <summary>
    ''' This reads the main window's private timer through reflection; the tests expect 35 while a
    ''' chip is connected and 500 without one.
    ''' </summary>
    Protected ReadOnly Property Interval As Integer
        Get
            Return CType(Peek(main, "m_tmr"), Timer).Interval
        End Get
    End Property
End Class

''' <summary>
''' The program's start, connection, modes, files and end, through frmMain.
''' </summary>
<TestFixture>
Public Class ProgramTests
    Inherits MainWindowTest

    ''' <summary>
    ''' Decline is clicked from inside the dialog's modal loop, and Pump(100) gives the dialog time
    ''' to appear and be answered; exactly one dialog must show, and the setting must stay False.
    ''' </summary>
    <Test>
    Public Sub J1_DecliningTheLicenceClosesTheProgram()
        MySettings.Default.UELA_accepted = False
        Dim declined As List(Of String) = Answer(Function(f) TypeOf f Is frmSla, Sub(f) CType(f, frmSla).btnDecline.PerformClick())
        main = New frmMain
        main.Show()
        Pump(100)
        Assert.That(declined, Has.Count.EqualTo(1))
        Assert.That(main.IsDisposed, Iz.True)
        Assert.That(MySettings.Default.UELA_accepted, Iz.False)
    End Sub

    ''' <summary>
    ''' The second Start comes after CloseAll without resetting the setting, so no dialog is
    ''' expected once the licence has been accepted.
    ''' </summary>
    <Test>
    Public Sub J1_AcceptingTheLicenceIsKept()
        MySettings.Default.UELA_accepted = False
        Dim asked As Boolean
        main = Start(asked)
        Assert.That(asked, Iz.True)
        Assert.That(main.Visible, Iz.True)
        Assert.That(MySettings.Default.UELA_accepted, Iz.True)
        CloseAll(main)
        main = Start(asked)
        Assert.That(asked, Iz.False)
        Assert.That(main.Visible, Iz.True)
    End Sub

    ''' <summary>
    ''' The loop starts at index 1, so index 0 is not checked. A control's parent must be the panel
    ''' titled with its group, and that panel's parent the panel titled with its category.
    ''' </summary>
    <Test>
    Public Sub J2_EveryParameterHasItsControlInItsGroup()
        main = Start()
        For i As UInteger = 1 To Model.ParameterCount - 1
            Dim p As Parameter = Model.Parameter(i)
            Dim ctrl As Control = ControlOf(p.Name)
            Assert.That(ctrl.Parent.Text, Iz.EqualTo(p.GroupName), p.Name)
            Assert.That(ctrl.Parent.Parent.Text, Iz.EqualTo(Model.CategoryName(p.Category)), p.Name)
            Dim kind As Type
            Select Case p.DisplayHint
                Case nbm_types.cm_displayHint.dh_number : kind = GetType(FlatTextbox)
                ' This range relies on the enum's order: every hint from LedOrangeGreen to
                ' LedRedYellow expects a led.
                Case nbm_types.cm_displayHint.LedOrangeGreen To nbm_types.cm_displayHint.LedRedYellow : kind = GetType(led)
                Case nbm_types.cm_displayHint.dh_label : kind = GetType(Label)
                Case nbm_types.cm_displayHint.dh_checkbox : kind = GetType(ChkboxSizable)
                Case nbm_types.cm_displayHint.dh_buttonNO, nbm_types.cm_displayHint.dh_buttonNC : kind = GetType(Button)
                Case Else : kind = GetType(ComboBox)
            End Select
            Assert.That(ctrl, Iz.InstanceOf(kind), p.Name)
            ' A parameter shown as a label has no caption label of its own; every other one needs
            ' a sibling named "lbl" plus its name, holding its caption.
            If p.DisplayHint <> nbm_types.cm_displayHint.dh_label Then
                Assert.That(ctrl.Parent.Controls("lbl" & p.Name).Text, Iz.EqualTo(p.Caption), p.Name)
            End If
        Next
        ' The window can grow only in width and shrink only in height, since its maximum height
        ' and minimum width equal its current size.
        Assert.That(main.MaximumSize.Height, Iz.EqualTo(main.Height))
        Assert.That(main.MinimumSize.Width, Iz.EqualTo(main.Width))
    End Sub

    <Test>
    Public Sub J3_ConnectingAndUnpluggingShowInTheStatusStripAndTitle()
        ' Connected waits for the first poll, and the status texts are expected to match what
        ' Connection reports.
        main = Connected(Start())
        Assert.That(main.tslIfxInfo.Text, Iz.EqualTo(Connection.ConnectionInfo).And.Contains("serial"))
        Assert.That(main.tslChipInfo.Text, Does.StartWith("NBM7100A"))
        Assert.That(main.lblTitle.Text, Iz.EqualTo("NBM7100A"))
        Assert.That(Interval, Iz.EqualTo(35))
        ' Setting the chip variable to "unplugged" is expected to drop the interface at the next
        ' poll; Pump waits up to two seconds for that, and CloseAll clears the variable
        ' afterwards.
        Environment.SetEnvironmentVariable("CM_NBMX100_CHIP", "unplugged")
        Pump(2000, Function() Not Connection.InterfaceConnected)
        Assert.That(main.tslIfxInfo.Text, Iz.EqualTo("Disconnected"))
        Assert.That(main.tslChipInfo.Text, Iz.EqualTo("No device connected"))
        Assert.That(Interval, Iz.EqualTo(500))
    End Sub

    <Test>
    Public Sub J3_AnInterfaceWithoutAChipConnectsNoDevice()
        ' With "none", the interface connects but no device does, so the title falls back to
        ' "Battery Manager" and the timer to 500.
        Environment.SetEnvironmentVariable("CM_NBMX100_CHIP", "none")
        main = Connected(Start())
        Assert.That(main.tslIfxInfo.Text, Does.Contain("serial"))
        Assert.That(Connection.DeviceConnected, Iz.False)
        Assert.That(main.tslChipInfo.Text, Iz.EqualTo("No device connected"))
        Assert.That(main.lblTitle.Text, Iz.EqualTo("Battery Manager"))
        Assert.That(Interval, Iz.EqualTo(500))
    End Sub

    <Test>
    Public Sub J4_AutomaticModeWritesAChangeAtOnceAndKeepsReading()
        main = Connected(Start())
        Assert.That(main.tslAuto.Text, Iz.EqualTo("Synchronize automatically"))
        ' Or gives False only when both buttons are disabled, so automatic mode must disable both
        ' Read and Write.
        Assert.That(main.tsbRead.Enabled Or main.tsbWrite.Enabled, Iz.False)
        CType(ControlOf("onDemand"), CheckBox).Checked = True
        Assert.That(Model.HasUnwrittenChanges, Iz.False)
        ' The chip charges only once it has On Demand, and the ticks read its level.
        Assert.That(Pump(3000, Function() Model.Parameter("fuelGauge").Value >= 20), Iz.True)
        ' OnKeyDown is called through reflection, so the key reaches the window without a real
        ' keyboard, and F8 is expected to switch the saved mode.
        CallOn(main, "OnKeyDown", New KeyEventArgs(Windows.Forms.Keys.F8))
        Assert.That(MySettings.Default.Automatic, Iz.False)
        Assert.That(main.tslAuto.Text, Iz.EqualTo("Read and write manually"))
    End Sub

    <Test>
    Public Sub J5_ManualModeHoldsAChangeUntilWriteAndReadsOnRead()
        MySettings.Default.Automatic = False
        main = Connected(Start())
        Assert.That(main.tslAuto.Text, Iz.EqualTo("Read and write manually"))
        ' And gives True only when both buttons are enabled.
        Assert.That(main.tsbRead.Enabled And main.tsbWrite.Enabled, Iz.True)
        Dim onDemand As CheckBox = CType(ControlOf("onDemand"), CheckBox)
        onDemand.Checked = True
        Assert.That(Model.Parameter("onDemand").Changed, Iz.True)
        Assert.That(onDemand.ForeColor, Iz.EqualTo(Color.Blue))
        ' A read neither drops the pending change nor finds the chip charging.
        main.tsbRead.PerformClick()
        Assert.That(Model.Parameter("onDemand").Value, Iz.EqualTo(1))
        Assert.That(Model.Parameter("fuelGauge").Value, Iz.EqualTo(0))
        ' F6 is expected to write the change and restore the colour, and F5 to read back a gauge
        ' above 0.
        CallOn(main, "OnKeyDown", New KeyEventArgs(Windows.Forms.Keys.F6))
        Assert.That(Model.HasUnwrittenChanges, Iz.False)
        Assert.That(onDemand.ForeColor, Iz.Not.EqualTo(Color.Blue))
        CallOn(main, "OnKeyDown", New KeyEventArgs(Windows.Forms.Keys.F5))
        Assert.That(Model.Parameter("fuelGauge").Value, Iz.GreaterThan(0))
    End Sub

    <Test>
    Public Sub J7_J8_ASavedMifOpensToTheSameRegisters()
        Dim path As String = IO.Path.Combine(IO.Path.GetTempPath(), "saved.mif")
        main = Connected(Start())
        Model.Parameter("Vtrim").Value = &H5A
        CallOn(main, "WriteMif", path)
        ' This snapshot holds addresses 0 to 63, the register values that the drop must bring back
        ' after Vtrim is changed to 1.
        Dim saved As Byte() = Enumerable.Range(0, 64).Select(Function(a) Model.RegisterValue(a)).ToArray()
        Model.Parameter("Vtrim").Value = 1
        Dim drop As New DragEventArgs(New DataObject(DataFormats.FileDrop, {path}), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
        ' OnDragEnter must offer Copy for a file drop, or the test fails before OnDragDrop runs.
        CallOn(main.pnl, "OnDragEnter", drop)
        Assert.That(drop.Effect, Iz.EqualTo(DragDropEffects.Copy))
        CallOn(main.pnl, "OnDragDrop", drop)
        Assert.That(Enumerable.Range(0, 64).Select(Function(a) Model.RegisterValue(a)), Iz.EqualTo(saved))
        ' The first argument opens too, on the first tick.
        CloseAll(main)
        ' The saved path is passed as the command line's first argument, and Connected gives the
        ' first tick time to open it.
        main = Connected(Start(path))
        Assert.That(Model.Parameter("Vtrim").Value, Iz.EqualTo(&H5A))
    End Sub

    <Test>
    Public Sub J7_EachBadFileShowsItsMessage()
        main = Connected(Start())
        Dim boxes As List(Of String) = MessageBoxes()
        Dim dir As String = IO.Path.GetTempPath()
        Dim header As String = "WIDTH=8;" & vbLf & "DEPTH=64;" & vbLf & "ADDRESS_RADIX=HEX;" & vbLf & "DATA_RADIX=HEX;" & vbLf & "CONTENT BEGIN" & vbLf
        Dim cases As New Dictionary(Of String, String) From {
            {"WIDTH=8;" & vbLf & "CONTENT BEGIN" & vbLf, "incorrect header"},
            {header.Replace("WIDTH=8", "WIDTH=16"), "wrong dimensions"},
            {header & "1A3 : 00;" & vbLf & "END;" & vbLf, "Bad address found: 0xA3."},
            {header & "00 : 00;" & vbLf & "00 = 01" & vbLf & "END;" & vbLf, "near line 7."}
        }
        For Each c In cases
            Dim path As String = IO.Path.Combine(dir, "bad.mif")
            IO.File.WriteAllText(path, c.Key)
            CallOn(main, "OpenMif", path)
            Assert.That(boxes.Last(), Does.Contain(c.Value))
        Next
        CallOn(main, "OpenMif", IO.Path.Combine(dir, "missing", "none.mif"))
        Assert.That(boxes.Last(), Does.EndWith("could not be opened. Error number: 0x00000002"))
        CallOn(main, "OpenMif", dir)
        Assert.That(boxes.Last(), Does.EndWith("error reading the file. Error number: 0x00000015"))
        ' There are four cases plus the missing file and the folder, so six boxes means each
        ' failed open showed exactly one message.
        Assert.That(boxes, Has.Count.EqualTo(6))
    End Sub

    <Test>
    Public Sub J8_EachFailedSaveShowsItsMessage()
        main = Connected(Start())
        Dim boxes As List(Of String) = MessageBoxes()
        ' Writes to /dev/full fail for lack of space, a missing folder can't be created into, and
        ' an empty name is invalid; the three messages are expected in that order.
        CallOn(main, "WriteMif", "/dev/full")
        CallOn(main, "WriteMif", IO.Path.Combine(IO.Path.GetTempPath(), "missing", "none.mif"))
        CallOn(main, "WriteMif", "")
        Assert.That(boxes, Iz.EqualTo({"A file write operation failed.", "The file could not be created or opened", "The file name is invalid or missing"}))
    End Sub

    <Test>
    Public Sub J13_AChipOfTheOtherFamilyRebuildsTheViews()
        main = Connected(Start())
        ' Vfix is expected to list 16 values for the 7100 family and 4 for the 5100 family, so its
        ' item count shows which views are built.
        Assert.That(CType(ControlOf("Vfix"), ComboBox).Items, Has.Count.EqualTo(16))
        Environment.SetEnvironmentVariable("CM_NBMX100_CHIP", "Nbm5100A")
        Pump(2000, Function() Model.ChipType = nbm_types.cm_chipType.open5100)
        ' After the chip type changes, Pump(200) gives the window time to rebuild its views.
        Pump(200)
        Assert.That(CType(ControlOf("Vfix"), ComboBox).Items, Has.Count.EqualTo(4))
        Assert.That(main.lblTitle.Text, Iz.EqualTo("NBM5100A"))
        Assert.That(MySettings.Default.Model, Iz.EqualTo(CInt(nbm_types.cm_chipType.open5100)))
        ' The next start, with no chip to tell, shows the kept family; after a 7100 chip, the 7100's.
        CloseAll(main)
        Environment.SetEnvironmentVariable("CM_NBMX100_CHIP", "none")
        main = Connected(Start())
        Assert.That(CType(ControlOf("Vfix"), ComboBox).Items, Has.Count.EqualTo(4))
        Environment.SetEnvironmentVariable("CM_NBMX100_CHIP", "Nbm7100A")
        Pump(2000, Function() Model.ChipType = nbm_types.cm_chipType.Nbm7100A)
        Assert.That(MySettings.Default.Model, Iz.EqualTo(CInt(nbm_types.cm_chipType.Nbm7100A)))
        CloseAll(main)
        Environment.SetEnvironmentVariable("CM_NBMX100_CHIP", "none")
        main = Connected(Start())
        Assert.That(CType(ControlOf("Vfix"), ComboBox).Items, Has.Count.EqualTo(16))
    End Sub

    <Test>
    Public Sub J14_TheLogSwitchesReachTheNativeLibrary()
        ' NativeStderr points file descriptor 2 at a temporary file while the window starts, so
        ' the native library's log can be searched afterwards.
        Dim log As String = NativeStderr(
            Sub()
                main = Connected(Start("/model", "/com"))
                CType(ControlOf("ewEna"), CheckBox).Checked = True
            End Sub)
        Assert.That(log, Does.Contain("cm model: ewEna = 1").And.Contains("cm com: write 0x14"))
        CloseAll(main)
        ' With /com and /spi but no /model, the log is expected to hold com reads and no model
        ' lines.
        log = NativeStderr(Sub() main = Connected(Start("/com", "/spi")))
        Assert.That(log, Does.Contain("cm com: read").And.Not.Contains("cm model:"))
    End Sub

    <Test>
    Public Sub J15_ClosingTheWindowShutsTheModelDown()
        main = Connected(Start())
        Dim changes As Integer = 0
        ' The handler stays attached after the window closes, so a count still at 1 after the
        ' second change means the model no longer raises DataChanged.
        Dim count As Model.DataChangedEventHandler = Sub() changes += 1
        AddHandler Model.DataChanged, count
        Try
            Model.Parameter("Vtrim").Value = 1
            Assert.That(changes, Iz.EqualTo(1))
            main.Close()
            Model.Parameter("Vtrim").Value = 2
            Assert.That(changes, Iz.EqualTo(1))
        Finally
            ' The handler is removed in Finally so that later tests never add to this counter.
            RemoveHandler Model.DataChanged, count
        End Try
    End Sub
End Class
