Imports mvc
Imports Midevik.My

''' <summary>
''' The program's jobs, through frmMain as the program starts it.
''' </summary>
<TestFixture>
Public Class ProgramTests
    Private main As frmMain

    <SetUp>
    Public Sub Arrange()
        MySettings.Default.Automatic = True
        MySettings.Default.Model = nbm_types.cm_chipType.no_chip
    End Sub

    <TearDown>
    Public Sub CloseWindows()
        CloseAll(main)
        main = Nothing
    End Sub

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
                Case nbm_types.cm_displayHint.cdh_hexValue : kind = GetType(FlatTextbox)
                Case nbm_types.cm_displayHint.cdh_led To nbm_types.cm_displayHint.cdh_CGVLG : kind = GetType(led)
                Case nbm_types.cm_displayHint.cdh_text : kind = GetType(Label)
                Case nbm_types.cm_displayHint.cdh_Checkbox : kind = GetType(ChkboxSizable)
                Case nbm_types.cm_displayHint.cdh_ClickButton, nbm_types.cm_displayHint.cdh_BiState : kind = GetType(Button)
                Case Else : kind = GetType(ComboBox)
            End Select
            Assert.That(ctrl, Iz.InstanceOf(kind), p.Name)
            If p.DisplayHint <> nbm_types.cm_displayHint.cdh_text Then
                Assert.That(ctrl.Parent.Controls("lbl" & p.Name).Text, Iz.EqualTo(p.Caption), p.Name)
            End If
        Next
        Assert.That(main.MaximumSize.Height, Iz.EqualTo(main.Height))
        Assert.That(main.MinimumSize.Width, Iz.EqualTo(main.Width))
    End Sub
End Class
