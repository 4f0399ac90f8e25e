' Runs a guided demonstration of the battery manager board as a state machine. Each Tick refreshes
' the read-only parameters from Model, acts on the current state, and may write parameters back or
' move to another state. Explain shows each step in a tooltip form whose arrow points at the
' control of a linked parameter. Timed steps advance through Wait, which arms a deadline on its
' first call and returns the queued next state once that deadline passes. Because m_prevState is
' updated at the end of every Tick, StateChanged is true only on the first tick spent in a state,
' and that is where messages are shown. Handlers for the owning form's events keep the tooltip
' visible and moving with the form, and the tooltip's Skip and extra buttons cut a wait short or
' jump to the start countdown.
Imports mvc

Public Class Demo
#Region "Members"

    Private m_ena As Boolean
    ''' <summary>
    ''' Steps of the demo in the order they are normally visited. stopped has no Case in Tick, so a
    ''' stopped demo only refreshes parameters.
    ''' </summary>
    Private Enum states
        stopped = -1
        init = 0
        explainInitCharge
        explainInitOutput
        explainInitEW
        explainInitHiZ
        start_countdown
        start
        charging
        chargingFinished
        discharging
        earlyWarning
        dischargePauzed
        dischargeFinished
        restart_countdown
        _stop
        waiting = 1000
    End Enum

    ''' <summary>
    ''' m_state is the step acted on by the current Tick, m_prevState is the step the previous Tick
    ''' began with, and m_nextState is the step a pending Wait will move to.
    ''' </summary>
    Private m_state As states = states.stopped
    Private m_prevState As states = states.stopped
    Private m_nextState As states = states.stopped

    ''' <summary>
    ''' Parameters are looked up by name once, when the Demo is constructed, and their values are
    ''' read through these handles on each Tick.
    ''' </summary>
    Private ReadOnly m_onDemand As Parameter = Model.Parameter("onDemand")
    Private ReadOnly m_ready As Parameter = Model.Parameter("ready")
    Private ReadOnly m_alarm As Parameter = Model.Parameter("alarm")
    Private ReadOnly m_forceAct As Parameter = Model.Parameter("forceActState")
    Private ReadOnly m_vfix As Parameter = Model.Parameter("Vfix")
    Private ReadOnly m_cghCur As Parameter = Model.Parameter("cghCur")
    Private ReadOnly m_profile As Parameter = Model.Parameter("profile")
    Private ReadOnly m_vset As Parameter = Model.Parameter("Vset")
    Private ReadOnly m_ewLvl As Parameter = Model.Parameter("ewVoltLvl")
    Private ReadOnly m_vdhcfg As Parameter = Model.Parameter("Vdhconf")
    Private ReadOnly m_fuel As Parameter = Model.Parameter("fuelGauge")
    Private ReadOnly m_vcap As Parameter = Model.Parameter("actVcap")
    Private ReadOnly m_ew As Parameter = Model.Parameter("ew")

    ''' <summary>
    ''' Deadline of the current Wait. The tooltip's Skip handler sets it one second in the past to
    ''' end the wait early.
    ''' </summary>
    Private m_timerEnds As Date

    WithEvents m_parent As Form
    WithEvents m_tt As frmTooltip

    ''' <summary>
    ''' Last known form position, used by the LocationChanged handler to move the tooltip by the
    ''' same offset as the form.
    ''' </summary>
    Private m_parentLocation As Point

#End Region


#Region "Initialization"

    Sub New(parent As Form, con As System.ComponentModel.IContainer)
        m_parent = parent
        m_parentLocation = m_parent.Location
        ' Enabling here puts the demo in init, so the first Tick starts the introduction.
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds a fresh tooltip form with fixed styling. Explain calls it each time a message
    ''' replaces the previous one.
    ''' </summary>
    Private Sub createTooltip()
        m_tt = New frmTooltip
        With m_tt
            .CurveAngle = 20
            .FillColor = Color.FromArgb(&HFF036F7B)
            .ForeColor = Color.White
            .InternalBorderColor = Color.White
            .BorderSize = 3
        End With
    End Sub

#End Region

#Region "Start Stop"
    Public Property Enabled() As Boolean
        Get
            Return m_ena
        End Get
        Set
            ' Setting the same value again leaves the current step untouched.
            If Value = m_ena Then Exit Property
            m_ena = Value
            If m_ena Then
                m_state = states.init
                ' A wait left pending from before is armed afresh.
                m_nextState = states.stopped
            Else
                ' Disabling only parks the state machine. The tooltip is not closed here; Abort
                ' does that.
                m_state = states.stopped
            End If

        End Set
    End Property
#End Region

#Region "UI"
    ''' <summary>
    ''' Sums the Location of the control and of each ancestor until the form is reached, giving the
    ''' control's position in the form's client area. A control at (5, 40) inside a panel at (10,
    ''' 100) on the form yields (15, 140). A Nothing control yields (0, 0).
    ''' </summary>
    Private Function FindFormLocation(ctrl As Control) As Point
        If ctrl Is Nothing Then Exit Function
        Dim pos As Point = ctrl.Location

        If ctrl Is m_parent Then
            FindFormLocation = New Point(0, 0)
        Else
            FindFormLocation = pos + FindFormLocation(ctrl.Parent)
        End If
    End Function

    ''' <summary>
    ''' Unless keep is set, the old tooltip is closed and disposed, and a new one is created and
    ''' shown. With keep, the open tooltip is reused and only its texts and arrow change. With
    ''' linkto, the arrow targets the parameter's control. Without it, the tooltip points at the
    ''' middle of the form and has no arrow.
    ''' </summary>
    Private Sub Explain(title As String, txt As String, canSkip As Boolean, Optional linkto As Parameter = Nothing, Optional keep As Boolean = False)
        Dim ptTo As Point
        Dim middle As Integer = m_parent.ClientSize.Width \ 2 - 10

        If Not keep Then
            If m_tt IsNot Nothing Then
                m_tt.Close()
                m_tt.Dispose()
                m_tt = Nothing
            End If
            createTooltip()
        End If

        m_tt.Title = title
        m_tt.Message = txt
        m_tt.AllowSkip = canSkip

        If linkto IsNot Nothing Then
            ' When several views have a control, the last one decides both the point and the
            ' direction.
            For Each v As View In Model.Views(linkto.Index)
                If v.HasControl Then
                    ptTo = FindFormLocation(v.Ctrl)
                    ' The target is the centre of the control, moved a further 31 pixels down.
                    ptTo.Offset(v.Ctrl.Width \ 2, 31 + v.Ctrl.Height \ 2)
                    ' The direction starts at TopLeft, gains 1 when the target lies in the right
                    ' half and 2 when it lies in the lower half, which relies on the
                    ' ArrowDirection values following that order. A control in the lower right
                    ' gives TopLeft + 3. The point is also moved 25 pixels toward the middle.
                    Dim dir = frmTooltip.ArrowDirection.TopLeft
                    If ptTo.X > m_parent.ClientSize.Width \ 2 Then
                        dir += 1
                        ptTo.X -= 25
                    Else
                        ptTo.X += 25
                    End If
                    If ptTo.Y > m_parent.ClientSize.Height \ 2 Then
                        dir += 2
                    End If
                    m_tt.Direction = dir
                End If
            Next
        Else
            m_tt.PointTo = New Point(m_parent.ClientSize.Width \ 2, m_parent.ClientSize.Height \ 2)
            ptTo = m_tt.PointTo
            m_tt.Direction = frmTooltip.ArrowDirection.None
        End If

        If Not keep Then

            ' The form-relative point is shifted by the form's Location before the tooltip is
            ' shown.
            m_tt.PointTo = ptTo + m_parent.Location
            m_tt.Show(m_parent)
            ' Showing the tooltip activates it, so the main form is activated again to keep the
            ' focus.
            m_parent.Activate()
        End If
    End Sub

    ''' <summary>
    ''' When nextState differs from the stored target, this only stores the deadline and the target
    ''' and leaves the state alone. Later calls with the same target let WaitExpired choose: the
    ''' state holds until the deadline, then becomes nextState. Because m_nextState stays set after
    ''' the move, consecutive steps must wait for different targets. Otherwise the second wait would
    ''' see the old, already passed deadline and end at once.
    ''' </summary>
    Private Sub Wait(seconds As Integer, nextState As states)
        If m_nextState <> nextState Then
            m_timerEnds = DateAdd(DateInterval.Second, seconds, Now)
            m_nextState = nextState
        Else
            m_state = WaitExpired
        End If
    End Sub
    ''' <summary>
    ''' Seconds left until the deadline as a whole number. The value turns negative once the
    ''' deadline has passed.
    ''' </summary>
    Private ReadOnly Property WaitLeft() As Integer
        Get
            WaitLeft = (m_timerEnds - Now).TotalSeconds
        End Get
    End Property

    ''' <summary>
    ''' While the deadline is still ahead, this refreshes the countdown shown on the tooltip and
    ''' keeps the current state. After the deadline it returns the stored target.
    ''' </summary>
    Private ReadOnly Property WaitExpired() As states
        Get
            If m_timerEnds > Now Then
                If m_tt IsNot Nothing Then m_tt.WaitLeft = WaitLeft
                WaitExpired = m_state
            Else
                WaitExpired = m_nextState
            End If
        End Get
    End Property

    ''' <summary>
    ''' True on the first Tick in a state, because m_prevState holds the state that the previous
    ''' Tick began with.
    ''' </summary>
    Private ReadOnly Property StateChanged As Boolean
        Get
            StateChanged = m_state <> m_prevState
        End Get
    End Property

#End Region

#Region "Logic"

    ''' <summary>
    ''' Each call handles one Case. A state assigned here is acted on by the next call.
    ''' </summary>
    Public Sub Tick()
        ' Refreshes the values tested below, such as ready, alarm and ew.
        Model.ReadReadOnly()

        ' The state at entry is saved so that, whatever this call changes, the next call can
        ' detect the change.
        Dim oldState As states = m_state

        Select Case m_state

            Case states.init

                ' If the board is already on demand, the introduction is skipped. With Force
                ' Active also set, the demo goes straight to the active-state message; otherwise
                ' it goes to charging.
                If m_forceAct.Value <> 0 AndAlso m_onDemand.Value <> 0 Then
                    m_state = states.chargingFinished
                ElseIf m_forceAct.Value = 0 AndAlso m_onDemand.Value <> 0 Then
                    m_state = states.charging
                Else
                    ' Demo settings are written once, on the first tick in init. Later ticks in
                    ' init only run the 15-second wait.
                    If StateChanged Then
                        m_profile.Value = 0
                        m_vdhcfg.Value = 1
                        Model.Parameter("ewEna").Value = 1

                        ' The 5100 family gets a different set of values for the same demo.
                        If Model.ChipType >= nbm_types.cm_chipType.Nbm5100A Then
                            m_vfix.Value = 3
                            m_ewLvl.Value = 0
                            m_vset.Value = 6
                            m_cghCur.Value = 3
                        Else
                            m_vfix.Value = 8
                            m_ewLvl.Value = 8
                            m_vset.Value = 5
                            m_cghCur.Value = 2
                        End If

                        Model.WriteChanges()
                        If StateChanged Then
                            Explain("Battery Manager Demonstration", "This demo shows step by step how to: " & vbCrLf _
                                & " charge the storage capacitor" & vbCrLf _
                                & " wait until it is fully charged" & vbCrLf _
                                & " receive an early warning" & vbCrLf _
                                & " see the depletion of the storage capacitor" & vbCrLf & vbCrLf _
                                & "The demo keeps restating until it is stopped." & vbCrLf _
                                & "You can stop the demo at any time by unchecking the Demo button in the toolbar." & vbCrLf _
                                & "It is safe to change settings while the demo is running." & vbCrLf _
                                & "This demo assumes the board is jumpered as it was when shipped.",
                                            True)
                        End If

                        ' The tooltip just created by Explain gets the extra button, and clicking
                        ' it jumps to start_countdown.
                        m_tt.ExtraButton = "Skip intro"
                    End If

                    Wait(15, states.explainInitCharge)
                End If

            Case states.explainInitCharge
                If StateChanged Then
                    Explain("Initialization", _
                        "This demo uses a fixed voltage of " & m_vfix.Text & " and the default charge current of " & m_cghCur.Text & ".", True, m_profile)
                End If
                Wait(5, states.explainInitOutput)

            Case states.explainInitOutput
                If StateChanged Then
                    Explain("Initialization", _
                        "An output voltage of " & m_vset.Text & " gives a discharge time of ~4 seconds.", True, m_vset)
                End If
                Wait(5, states.explainInitEW)

            Case states.explainInitEW
                If StateChanged Then
                    Explain("Initialization", _
                    "Early warning level set to " & m_ewLvl.Text, True, m_ewLvl)
                End If
                Wait(5, states.explainInitHiZ)

            Case states.explainInitHiZ
                If StateChanged Then
                    Explain("Initialization", _
                        "Output is high-Z when switched off.",
                        True, m_vdhcfg)
                End If
                Wait(5, states.start_countdown)

            Case states.start_countdown
                If StateChanged Then
                    Explain("Start", "Start charging the capcitor by setting On Demand high.", True, m_onDemand)
                End If
                Wait(5, states.start)

            Case states.start
                ' On Demand is set and written to the board, and the next Tick watches charging.
                m_onDemand.Value = 1
                Model.WriteChanges()
                m_state = states.charging

            Case states.charging
                If StateChanged Then
                    Explain("Charge state", _
                    "Charging the storage capacitor.", False, m_fuel)
                End If
                ' Charging ends when ready is set or when the user has cleared On Demand.
                If m_ready.Value Or m_onDemand.Value = 0 Then
                    m_state = states.chargingFinished
                End If

            Case states.chargingFinished
                ' No StateChanged check is needed, because this state lasts a single tick.
                Explain("Active state", _
                "Charging is completed and the output is switched on." & vbCrLf _
                & "The output is fed from the storage capacitor.", False, m_ready)
                m_state = states.discharging

            Case states.discharging
                ' Early warning is checked before depletion (alarm with ready low), and depletion
                ' is checked before a pause caused by clearing Force Active.
                If m_ew.Value Then
                    m_state = states.earlyWarning
                ElseIf m_alarm.Value AndAlso m_ready.Value = 0 Then
                    m_state = states.dischargeFinished
                ElseIf m_forceAct.Value = 0 Then
                    m_state = states.dischargePauzed
                End If

            Case states.earlyWarning
                If StateChanged Then
                    Explain("Active state", _
                    "Early warning of storage capacitor depletion.", False, m_ew)
                End If
                If m_alarm.Value AndAlso m_ready.Value = 0 Then
                    m_state = states.dischargeFinished
                ElseIf m_forceAct.Value = 0 Then
                    m_state = states.dischargePauzed
                End If

            Case states.dischargeFinished
                If StateChanged Then
                    Explain("Inactive state", "Capacitor depleted", _
                    False, m_alarm)
                End If
                ' After 2 seconds the cycle restarts and loops back through start.
                Wait(2, states.restart_countdown)


            Case states.restart_countdown
                If StateChanged Then
                    Explain("Start over", "Restart charging the capcitor in 5 seconds.", True, m_onDemand)
                End If
                Wait(5, states.start)

            Case states.dischargePauzed
                If StateChanged Then
                    Explain("Inactive state", _
                    "Left Active Mode. Discharging has stopped. " _
                    & "Click Force Active Mode to continue discharging, " _
                    & "or click On Demand to restart charging.", False, m_forceAct)
                End If
                ' These checks run in order, and later ones override earlier ones. Depletion
                ' therefore beats On Demand, which beats Force Active.
                If m_forceAct.Value Then
                    m_state = states.discharging
                End If
                If m_onDemand.Value Then
                    m_state = states.charging
                End If
                If m_alarm.Value AndAlso m_ready.Value = 0 Then
                    m_state = states.dischargeFinished
                End If

            Case states._stop
                m_state = states.stopped

        End Select
        ' Stored last so that StateChanged compares against the state this call began with.
        m_prevState = oldState

    End Sub

#End Region
#Region "Cleanup"
    ''' <summary>
    ''' Stops the demo and disposes the tooltip. Enabled stays True, so setting Enabled to True
    ''' again does not restart the demo.
    ''' </summary>
    Public Sub Abort()
        m_state = states.stopped
        If m_tt IsNot Nothing Then m_tt.Close() : m_tt.Dispose() : m_tt = Nothing
    End Sub
#End Region

#Region "form events"
    Private Sub m_parent_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_parent.Deactivate
    End Sub

    ''' <summary>
    ''' When the form is activated and the tooltip was hidden by Leave, the tooltip is shown again
    ''' and the form is reactivated.
    ''' </summary>
    Private Sub m_parent_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles m_parent.Activated
        If m_tt IsNot Nothing AndAlso Not m_tt.Visible Then
            m_tt.Visible = True
            m_tt.BringToFront()
            m_parent.Activate()
        End If
    End Sub

    ''' <summary>
    ''' Keeps the tooltip at the same place relative to the form. A move from (100, 100) to (130,
    ''' 90) shifts the tooltip by (30, -10).
    ''' </summary>
    Private Sub m_parent_LocationChanged(sender As Object, e As EventArgs) Handles m_parent.LocationChanged
        Dim ptParentNow As Point = m_parent.Location

        If m_tt IsNot Nothing AndAlso m_tt.Visible Then _
            m_tt.Location = m_tt.Location + ptParentNow - m_parentLocation

        m_parentLocation = ptParentNow

    End Sub

    Private Sub m_parent_GotFocus(sender As Object, e As EventArgs) Handles m_parent.GotFocus
    End Sub

    Private Sub m_parent_Leave(sender As Object, e As EventArgs) Handles m_parent.Leave
        ' The tooltip is hidden while the form loses focus, and the Activated handler shows it
        ' again.
        If m_tt IsNot Nothing AndAlso m_tt.Visible Then m_tt.Visible = False
    End Sub


    ''' <summary>
    ''' Ends the current Wait on the next Tick by putting the deadline in the past. Steps that do
    ''' not call Wait are not affected.
    ''' </summary>
    Private Sub m_tt_Skipped() Handles m_tt.Skipped
        m_timerEnds = DateAdd(DateInterval.Second, -1, Now)
    End Sub

    Private Sub m_tt_ExtraClicked() Handles m_tt.Extra_Clicked
        ' Skip intro: the next Tick begins the start countdown, whose Wait arms a new deadline
        ' because its target differs.
        m_state = states.start_countdown
    End Sub

#End Region


End Class
