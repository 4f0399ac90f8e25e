''' <summary>
''' Main window of a chip configuration tool: it reads command-line switches into a log mask, starts
''' the model, builds parameter views for the chosen chip family and drives reading and writing
''' through one timer. In automatic mode each tick reads from the device and each model change is
''' written straight back. In manual mode the Read and Write buttons do this, and they are enabled
''' only while the interface is connected. Connection events set the status icons and the timer
''' interval, MIF files are loaded and saved through the model, and a chip type change rebuilds the
''' panel when the layout shown no longer matches the family.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' Timer interval in milliseconds, used for automatic sync with a device connected and while
    ''' the Demo runs; cSlow is the idle or manual interval.
    ''' </summary>
    Private cFast As Int32 = 35
    Private cSlow As Int32 = 500
    Private cBgCol As Color = Color.White
    Private cCatCol As Color = Color.FromArgb(&HFF174A5B)
    Private cGrpCol As Color = Color.FromArgb(&HFFE6E6E6)
    Private WithEvents m_tmr As Timer
    ''' <summary>
    ''' These instances are held so their events can be handled; the form makes its calls on the
    ''' mvc.Model and mvc.Connection types directly.
    ''' </summary>
    Private WithEvents m_theModel As New mvc.Model
    Private WithEvents m_conn As New mvc.Connection
    Dim m_settingup As Boolean = False
    Dim m_heightMargin As Integer
    Dim m_cmdLineArgs As ObjectModel.ReadOnlyCollection(Of String)
    Private m_openMIF As String = Nothing

    Private m_demo As Demo = Nothing

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' On first run the licence dialog must be accepted; if it is declined, the form closes
        ' before the model is started.
        If Not My.Settings.UELA_accepted Then
            If frmSla.ShowDialog(Me) <> DialogResult.OK Then
                Close()
                Exit Sub
            End If
            My.Settings.UELA_accepted = True
            My.Settings.Save()
        End If

        m_cmdLineArgs = My.Application.CommandLineArgs
        Dim logMask As UInt32
        ' Each switch adds its bit value, so "/com /spi" gives 8 + 2 = 10; a repeated switch adds
        ' its value again.
        For Each s In m_cmdLineArgs
            If (s = "/model") Then logMask = logMask + 16
            If (s = "/com") Then logMask = logMask + 8
            If (s = "/i2c") Then logMask = logMask + 4
            If (s = "/spi") Then logMask = logMask + 2
            If (s = "/phys") Then logMask = logMask + 1
        Next

        mvc.Model.Start(logMask)
        m_heightMargin = Me.Height - Me.ClientSize.Height
        mvc.Model.Tooltip = theTooltip
        ' Views start out built for the 7100 layout, so if the stored type is a 5100 family type,
        ' ChipTypeChanged finds a mismatch and rebuilds.
        mvc.Model.ChipType = CType(My.Settings.Model, mvc.nbm_types.cm_chipType)

        ' A 5100 family type has built its views already, through ChipTypeChanged.
        If Not ModelIs5100 Then
            BuildModelViews()
            lblTitle.Left = (pnl.Width - 6) - lblTitle.Width

            Dim w As Integer = Me.Width
            Dim h As Integer = Me.Height

            MaximumSize = New Size(w + 22, h)
            MinimumSize = New Size(w, h \ 4)
        End If

        lblTitle.ForeColor = cCatCol
        tsbAuto.Checked = My.Settings.Automatic

        ' Gives focus to the first control of the first parameter, from index 1 up, that has a
        ' shortcut and a view with a control; the loop stops after that one.
        For i As UInt32 = 1 To mvc.Model.ParameterCount - 1
            Dim shortcut As String = mvc.Model.Parameter(i).Shortcut
            If shortcut <> "" Then
                Dim vs As ObjectModel.ReadOnlyCollection(Of mvc.View) = mvc.Model.Views(i)
                If vs.Count > 0 Then
                    If vs(0).HasControl Then
                        vs(0).Ctrl.Select()
                        Exit For
                    End If
                End If
            End If
        Next

        ' A file named as the first argument is only remembered here; the first timer tick opens
        ' it, once the form has finished loading.
        If m_cmdLineArgs.Count > 0 Then
            If My.Computer.FileSystem.FileExists(m_cmdLineArgs(0)) Then
                m_openMIF = m_cmdLineArgs(0)
            End If
        End If

        ' The timer must exist before tsbAuto_Click runs, since that method sets its interval.
        m_tmr = New Timer
        ' Shows the mode that was kept, and enables Read, Write and Demo as it and the interface ask.
        tsbAuto_Click(tsbAuto, EventArgs.Empty)
        ' Starts slow whatever mode was restored; HandleDeviceConnection switches to cFast once a
        ' device connects in automatic mode.
        m_tmr.Interval = cSlow
        m_tmr.Enabled = True
        Return
    End Sub

    Private Sub DemoStateMachine(Optional start As Boolean = False)

    End Sub
    Private Sub m_tmr_Tick(sender As Object, e As EventArgs) Handles m_tmr.Tick
        ' The path is cleared before the call, so a failing open with its message box is not
        ' retried on the next tick.
        If Me.m_openMIF IsNot Nothing Then
            Dim filename As String = Me.m_openMIF
            Me.m_openMIF = Nothing
            OpenMif(filename)
        End If
        ' While the Demo runs, it owns the ticks and no sync is done.
        If Demo Then
            m_demo.Tick()
            Return
        End If
        If tsbAuto.Checked Then
            ' The static count outlives calls and mode changes: it reaches 11 on the eleventh
            ' tick, which triggers ReadAll and resets it, so ten read-only reads come before each
            ' full read (about every 385 ms at cFast).
            Static cnt As Integer = 0
            cnt = cnt + 1
            If cnt > 10 Then
                cnt = 0
                mvc.Model.ReadAll()
            Else
                mvc.Model.ReadReadOnly()
            End If
        Else
            mvc.Connection.Ready()
        End If
    End Sub

    Private Sub ModelChanged() Handles m_theModel.DataChanged
        ' In manual mode changes stay in the model until Write is pressed.
        If tsbAuto.Checked Then
            mvc.Model.WriteChanges()
        End If
    End Sub

    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        mvc.Model.Shutdown()
    End Sub


    Private Property Demo As Boolean
        Get
            Return Me.m_demo IsNot Nothing
        End Get
        Set(value As Boolean)
            ' The Demo can be switched on only with a device connected; otherwise the request
            ' becomes false, which is no change while no Demo runs.
            If (value = True) And Not mvc.Connection.DeviceConnected Then
                value = False
            End If
            If (value = (Me.m_demo IsNot Nothing)) Then
                ' No change
            Else
                If value Then
                    tsbAuto.Enabled = False
                    tsbOpen.Enabled = False
                    tsbSave.Enabled = False
                    tsbWrite.Enabled = False
                    tsbRead.Enabled = False
                    tsbDemo.Enabled = True
                    m_tmr.Interval = cFast

                    ' The Demo instance itself is the on/off state that the getter reports.
                    Me.m_demo = New Demo(Me, Me.components)
                Else
                    If Me.m_demo IsNot Nothing Then
                        Me.m_demo.Abort()
                    End If
                    Me.m_demo = Nothing
                    tsbAuto.Enabled = True
                    tsbOpen.Enabled = True
                    tsbSave.Enabled = True
                    ' Read, Write and Demo follow the mode and the interface.
                    AdjustIOBtnState()
                    ' The Demo's fast ticks stop; manual mode goes back to the slow interval.
                    If Not tsbAuto.Checked Then m_tmr.Interval = cSlow
                End If
            End If
        End Set
    End Property

    Private Sub HandleDeviceConnection(connected As Boolean)
        tslChipInfo.Text = mvc.Connection.DeviceInfo
        SetTitle()

        ' With a device connected, the interval follows the mode; without one, it is always slow.
        If connected Then
            tslChipStat.Image = My.Resources.ok
            If tsbAuto.Checked Then
                m_tmr.Interval = cFast
            Else
                m_tmr.Interval = cSlow
            End If
        Else
            m_tmr.Interval = cSlow
            tslChipStat.Image = My.Resources.round
        End If
    End Sub

    Private Sub conn_DeviceConnectionChanged(connected As Boolean) Handles m_conn.DeviceConnectionChanged
        HandleDeviceConnection(connected)
    End Sub

    Private Sub HandleInterfaceConnection(connected As Boolean)
        AdjustIOBtnState()
        tslIfxInfo.Text = mvc.Connection.ConnectionInfo
        If connected Then
            tslIfxIcon.Image = My.Resources.ok
        Else
            tslIfxIcon.Image = My.Resources.round
        End If
    End Sub

    Private Sub conn_InterfaceStateChanged(connected As Boolean) Handles m_conn.InterfaceStateChanged
        HandleInterfaceConnection(connected)
    End Sub

    Private Sub tsbAbout_Click(sender As Object, e As EventArgs) Handles tsbAbout.Click
        If (Not frmAbout.Visible) Then
            frmAbout.Show(Me)
        End If
    End Sub

    Private Sub tsbWrite_Click(sender As Object, e As EventArgs) Handles tsbWrite.Click
        mvc.Model.WriteChanges()
    End Sub

    Private Sub tsbRead_Click(sender As Object, e As EventArgs) Handles tsbRead.Click
        mvc.Model.ReadAll()
    End Sub

    Private Sub tsbAuto_Click(sender As Object, e As EventArgs) Handles tsbAuto.Click
        My.Settings.Automatic = tsbAuto.Checked
        If tsbAuto.Checked Then
            m_tmr.Interval = cFast
            tslAuto.Text = "Synchronize automatically"
        Else
            m_tmr.Interval = cSlow
            tslAuto.Text = "Read and write manually"
        End If
        AdjustIOBtnState()
    End Sub

    Private Sub AdjustIOBtnState()
        Dim connected As Boolean = mvc.Connection.InterfaceConnected
        ' Read and Write are only for manual mode; Demo needs just the interface.
        tsbRead.Enabled = connected And Not tsbAuto.Checked
        tsbWrite.Enabled = connected And Not tsbAuto.Checked
        tsbDemo.Enabled = connected
    End Sub

    Private Sub OpenMif(filepath As String)
        Dim linenr As UInt32
        ' linenr is filled by ReadMIF and means a line number, an error code or an address,
        ' depending on the result.
        Dim result As mvc.nbm_types.cm_result = mvc.Model.ReadMIF(filepath, linenr)
        If result <> mvc.nbm_types.cm_result.cmOK Then
            Dim msg As String = "Reading " + filepath + " failed." + vbCrLf
            Select Case result
                Case mvc.nbm_types.cm_result.cmIllegalName
                    msg = msg + "The file name is malformed or missing."
                Case mvc.nbm_types.cm_result.cmReadError
                    ' Pads to eight hex digits: a value of 0x1F shows as 0000001F.
                    msg = msg + "There was an error reading the file. Error number: 0x" + Strings.Right("00000000" + Hex(linenr), 8)
                Case mvc.nbm_types.cm_result.cmFailed
                    msg = msg + "An unspecified error occured while reading the file near line " + CStr(linenr) + "."
                Case mvc.nbm_types.cm_result.cmBadHeader
                    msg = msg + "The file has an incorrect header."
                Case mvc.nbm_types.cm_result.cmBadDimension
                    msg = msg + "The memory in the file has wrong dimensions."
                Case mvc.nbm_types.cm_result.cmOpenError
                    msg = msg + "The file could not be opened. Error number: 0x" + Strings.Right("00000000" + Hex(linenr), 8)
                Case mvc.nbm_types.cm_result.cmBadAddress
                    ' Only the last two hex digits are kept, so 0x1A3 shows as A3.
                    msg = msg + "Bad address found: 0x" + Strings.Right("00" + Hex(linenr), 2) + "."
                Case Else
                    msg = msg + "An unknown error occurred."
            End Select
            If msg <> "" Then MsgBox(msg, vbExclamation, "An error occurred")
        End If
    End Sub

    Private Sub WriteMif(filepath As String)
        ' cmOK is matched so that it does not fall into the unknown error case.
        Select Case mvc.Model.WriteMIF(filepath)
            Case mvc.nbm_types.cm_result.cmOutOfMemory
                MsgBox("A file write operation failed.", vbCritical, "Error")
            Case mvc.nbm_types.cm_result.cmOpenError
                MsgBox("The file could not be created or opened", vbCritical, "MIF not created")
            Case mvc.nbm_types.cm_result.cmIllegalName
                MsgBox("The file name is invalid or missing", vbCritical, "MIF not created")
            Case mvc.nbm_types.cm_result.cmOK
            Case Else
                MsgBox("An unknown error occured while creating the MIF file.", vbCritical, "Error")
        End Select
    End Sub


    Private Sub tsbOpen_Click(sender As Object, e As EventArgs) Handles tsbOpen.Click
        If ofd.ShowDialog(Me) = DialogResult.OK Then
            OpenMif(ofd.FileName)
        End If
    End Sub

    Private Sub tsbSave_Click(sender As Object, e As EventArgs) Handles tsbSave.Click
        If sfd.ShowDialog(Me) = DialogResult.OK Then
            WriteMif(sfd.FileName)
        End If
    End Sub

    Private Sub frmMain_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Ctrl is read from the keyboard state at the time of the event.
        Dim flags As Keys = Control.ModifierKeys
        Select Case e.KeyCode
            Case Keys.F5
                tsbRead.PerformClick()
                e.Handled = True
            Case Keys.F6
                tsbWrite.PerformClick()
                e.Handled = True
            Case Keys.F8
                tsbAuto.PerformClick()
                e.Handled = True
            Case Keys.OemQuestion
                tsbAbout.PerformClick()
                e.Handled = True
            Case Keys.O
                ' The key is marked handled whether or not Ctrl is held.
                If (flags And Keys.Control) = Keys.Control Then tsbOpen.PerformClick()
                e.Handled = True
            Case Keys.S
                If (flags And Keys.Control) = Keys.Control Then tsbSave.PerformClick()
                e.Handled = True
            Case Else
                ' Any other key goes to the model, which reports whether it used it.
                e.Handled = mvc.Model.HandleKey(e.KeyCode, flags)
        End Select
    End Sub

    Private Sub SetTitle()
        Dim t As String = mvc.Model.ChipName
        ' An empty chip name keeps the previous title.
        If t <> "" Then
            lblTitle.Text = t
        End If
    End Sub

    Private Sub _DragEnter(ByVal e As DragEventArgs)
        ' The drag is accepted only for one existing file whose name ends in .MIF in any case;
        ' anything else shows no drop effect.
        Dim filenames() As String = e.Data.GetData(DataFormats.FileDrop)
        If filenames IsNot Nothing AndAlso filenames.Count = 1 Then
            Dim filepath As String = filenames(0)
            If filepath <> "" Then
                If My.Computer.FileSystem.FileExists(filepath) Then
                    If filepath.ToUpper().EndsWith(".MIF") Then
                        e.Effect = DragDropEffects.Copy
                        Return
                    End If
                End If
            End If
        End If
        e.Effect = DragDropEffects.None
    End Sub

    Private Sub _DragLeave(ByVal EventArgs As EventArgs)
    End Sub

    Private Sub pnl_DragEnter(sender As Object, e As DragEventArgs) Handles pnl.DragEnter
        _DragEnter(e)
    End Sub

    Private Sub _DragOver(ByVal e As DragEventArgs)
    End Sub


    Private Sub _DragDrop(ByVal e As DragEventArgs)
        ' The checks of _DragEnter are repeated, since the drop data is read again here.
        Dim files() As String = e.Data.GetData(DataFormats.FileDrop)
        If files.Count = 1 Then
            Dim f As String = files(0)
            If f <> "" Then
                If My.Computer.FileSystem.FileExists(f) Then
                    If f.ToUpper().EndsWith(".MIF") Then
                        OpenMif(f)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub pnl_DragLeave(sender As Object, e As EventArgs) Handles pnl.DragLeave
        _DragLeave(e)
    End Sub

    Private Sub pnl_DragOver(sender As Object, e As DragEventArgs) Handles pnl.DragOver
        _DragOver(e)
    End Sub

    Private Sub pnl_DragDrop(sender As Object, e As DragEventArgs) Handles pnl.DragDrop
        _DragDrop(e)
    End Sub

    Private Sub tsbDemo_CheckedChanged(sender As Object, e As EventArgs) Handles tsbDemo.CheckedChanged
        If tsbDemo.Checked Then
            Me.Demo = True
            DemoStateMachine(start:=True)
        Else
            Me.Demo = False
        End If
    End Sub

    Private m_GuiShows7100 As Boolean = True

    ''' <summary>
    ''' Tells whether the panel was last built for a non-5100 type; it is set by BuildModelViews and
    ''' starts true before any build.
    ''' </summary>
    Private ReadOnly Property GuiShows7100() As Boolean
        Get
            Return Me.m_GuiShows7100
        End Get
    End Property

    Private ReadOnly Property ModelIs5100() As Boolean
        Get
            Dim t As mvc.nbm_types.cm_chipType = mvc.Model.ChipType
            Return (t = mvc.nbm_types.cm_chipType.open5100) Or (t = mvc.nbm_types.cm_chipType.closed5100)
        End Get
    End Property

    Private Sub BuildModelViews()
        ' The static flag is true only on the first call, when the form keeps the size the layout
        ' gives it.
        Static init As Boolean = True
        ' Ratios of the current size to the old limits are taken before the limits change, so a
        ' rebuild keeps the user's relative size.
        Dim fullScaleH As Single = Me.Height / MaximumSize.Height
        Dim fullScaleW As Single = Me.Width / MinimumSize.Width
        Dim scroll As Point = AutoScrollPosition
        ' A zero size removes the maximum limit, so the client size below can grow to the new
        ' layout.
        MaximumSize = New Size(0, 0)
        pnl.Visible = False
        ' The width is fixed; the height is where BuildControls ends, starting below the logo,
        ' plus the status strip.
        Dim minSize As Size = New Size(669, _
                                       Builder.BuildControls( _
                                            pnl, _
                                            10 + pcbLogo.Height, _
                                            cCatCol, _
                                            cGrpCol) + sstConnection.Height)
        pcbLogo.Location = New Point(10, 10)
        ' Tells frmMain_SizeChanged to take the next size as the new limits.
        m_settingup = True
        pnl.ClientSize = minSize
        ClientSize = New Size(pnl.ClientSize.Width, pnl.ClientSize.Height + pnl.Top + 10)
        ' A layout of the same size as before raises no SizeChanged, so the limits are set here.
        If m_settingup Then frmMain_SizeChanged(Me, EventArgs.Empty)
        pnl.Visible = True
        m_GuiShows7100 = Not ModelIs5100
        My.Settings.Model = mvc.Model.ChipType
        ' On a rebuild the size is scaled to the new limits: a form 600 high under an old maximum
        ' of 800 gives 0.75, which becomes 750 under a new maximum of 1000.
        If Not init Then
            Size = New Size(Me.MinimumSize.Width * fullScaleW,
                            Me.MaximumSize.Height * fullScaleH)
            Me.AutoScrollPosition = scroll
        End If
        init = False
    End Sub

    Private Sub m_theModel_ChipTypeChanged() Handles m_theModel.ChipTypeChanged
        ' Rebuilds only when layout and type disagree: a 7100 layout with a 5100 type (True, True)
        ' or a 5100 layout with another type (False, False).
        If Not (GuiShows7100 Xor ModelIs5100) Then
            ' The old panels are disposed, which removes their views from the model. Clear also
            ' removes the logo and the title, which BuildModelViews relies on, so they are added
            ' back first.
            For Each old As GroupPanel In pnl.Controls.OfType(Of GroupPanel)().ToList()
                old.Dispose()
            Next
            pnl.Controls.Clear()
            pnl.Controls.Add(pcbLogo)
            pnl.Controls.Add(lblTitle)
            BuildModelViews()
        End If
    End Sub

    Private Sub frmMain_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Acts once per build: the new size sets the limits, then the flag is cleared so that
        ' later resizing by the user leaves them alone.
        If m_settingup Then
            lblTitle.Location = New Point(pnl.Width - 6 - lblTitle.Width, 20)
            Dim w As Integer = Me.Width
            Dim h As Integer = Me.Height
            ' A form of 700 by 900 gets a maximum of 722 by 900 and a minimum of 700 by 225, so
            ' only the height can shrink, down to a quarter.
            MaximumSize = New Size(w + 22, h)
            MinimumSize = New Size(w, h \ 4)
            m_settingup = False
        End If
    End Sub
End Class
