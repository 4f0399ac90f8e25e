''' <summary>
''' Model is a shared facade over the cm_ functions and keeps a registry of View objects that show
''' parameters on screen. Start initializes that layer and registers a notification callback, and
''' OnNotify is the dispatcher. It passes connection changes to Connection, raises the shared
''' events, and sends per-parameter changes to every registered view with a matching parameter
''' index. Register adds a view, wires its mouse handler and info icon, and ties its removal to the
''' disposal of its control. Views, Find, View and PopupName search that same registry linearly.
''' </summary>
Public Class Model
	Public Shared Event HasChanges(ByVal value As Boolean)

	Public Shared Event DataChanged()

	Public Shared Event NavigateTo(ByVal location As String, ByRef success As Boolean)

	Public Shared Event ChipTypeChanged()

	Public Shared Sub ShowInfo(ByVal file As String, ByVal pos As Drawing.Point)
		ShowInfoWindow(file, pos)
	End Sub

	''' <summary>
	''' Returns Nothing when no help page exists, so callers must check the result. For example,
	''' name "Gain" looks for StartupPath\info\Gain.html and, if found, yields a label named
	''' "infGain" whose Tag holds that path for the click handler.
	''' </summary>
	Public Shared Function CreateGenericInfoHotspot(ByVal parent As Control, ByVal name As String) As Label
		Dim file As String = Application.StartupPath & "\info\" & name & ".html"

		Dim lbl As Label = Nothing
		If My.Computer.FileSystem.FileExists(file) Then
			'Create the info hotspot
			lbl = New Label
			lbl.Size = New Size(20, 20)
			lbl.Text = ""
			lbl.Image = My.Resources.info2
			lbl.ImageAlign = ContentAlignment.MiddleCenter
			lbl.Parent = parent
			lbl.Tag = file
			lbl.Cursor = Cursors.Hand
			lbl.Name = "inf" & name
			AddHandler lbl.Click, AddressOf lblInfo_Click
		End If

		Return lbl
	End Function

	Public Shared Function CreateInfoHotspot(ByVal parent As Control, ByVal df As Parameter) As Label
		' The parameter's Name doubles as the info page file name.
		Return CreateGenericInfoHotspot(parent, df.Name)
	End Function

	''' <summary>
	''' Places the icon 6 pixels past the control's right edge on the same row. A control at X=100
	''' with width 80 puts the icon at X=186. Visibility is copied from the control only once, at
	''' creation.
	''' </summary>
	Private Shared Function CreateInfoHotspot(ByVal v As View) As Label
		Dim lbl As Label = CreateInfoHotspot(v.Ctrl.Parent, v.Parameter)
		If Not lbl Is Nothing Then
			Dim newLoc As Drawing.Point = v.Ctrl.Location
			newLoc.X = newLoc.X + (v.Ctrl.Width + 6)
			lbl.Location = newLoc
			v.m_infoIcon = lbl

			lbl.Show()
			lbl.Visible = v.Ctrl.Visible
		End If

		Return lbl
	End Function

	''' <summary>
	''' May hold several views of one parameter. Lookups match on Parameter.Index or on control
	''' identity.
	''' </summary>
	Private Shared m_views As New ObjectModel.Collection(Of View)

	Private Shared m_tooltip As ToolTip = Nothing

	Public Shared Property Tooltip As ToolTip
		Get
			Return m_tooltip
		End Get
		Set(ByVal value As ToolTip)
			m_tooltip = value
		End Set
	End Property

	Public Shared ReadOnly Property registerCount() As Integer
		Get
			' The first argument is always 0, and the returned status is not checked.
			Dim iVal As Integer
			cm_getRegisterCount_hidden(0, iVal)
			Return iVal
		End Get
	End Property

	Public Shared Function ReadAll() As cm_result
		Return cm_readAll_hidden()
	End Function

	Public Shared Function ReadReadOnly() As cm_result
		Return cm_readReadOnly_hidden()
	End Function

	Public Shared Function WriteChanges() As cm_result
		Return cm_writeAllChanges_hidden()
	End Function

	Public Shared Function WriteAll() As cm_result
		Return cm_writeAll_hidden()
	End Function

	Public Shared Function IsRegisterReadable(ByVal addr As Integer) As Boolean
		Return cm_isRegReadable_hidden(addr)
	End Function

	Public Shared Function IsRegisterWritable(ByVal addr As Integer) As Boolean
		Return cm_isRegWritable_hidden(addr)
	End Function

	Public Shared Function ReadRegister(ByVal addr As Integer) As cm_result
		Return cm_readRegister_hidden(addr)
	End Function

	Public Shared Function WriteRegister(ByVal addr As Integer) As cm_result
		Return cm_writeRegister_hidden(addr)
	End Function

	Public Shared Sub ClearChangedFlags()
		cm_ResetChangedState_hidden()
	End Sub

	Public Shared Property RegisterValue(ByVal Address As Integer) As Byte
		Get
			Return cm_getRegisterValue_hidden(Address)
		End Get
		Set(ByVal value As Byte)
			cm_setRegister_hidden(Address, value)
		End Set
	End Property

	''' <summary>
	''' A failed call returns 0, so a failure looks like an empty group.
	''' </summary>
	Public Shared ReadOnly Property GroupParamCount(ByVal cat As cm_category, ByVal grp As cm_group) As UInt32
		Get
			Dim iCount As UShort
			Dim uReturn As cm_result = cm_getGroupParamCount_hidden(cat, grp, iCount)
			If uReturn = cm_result.ok Then
				Return iCount
			Else
				Return 0
			End If
		End Get
	End Property

	''' <summary>
	''' Handlers of NavigateTo report through the ByRef flag. With no handler attached, the result
	''' stays False.
	''' </summary>
	Friend Shared Function Navigate(ByVal location As String) As Boolean
		Dim success As Boolean = False
		RaiseEvent NavigateTo(location, success)

		Return success
	End Function

	'Monitor the model for changes that need views to be notified
	Friend Shared Sub OnNotify(ByVal param As UInt32, ByVal evt As cm_notify)
		' Static keeps the last reported state between calls, so HasChanges fires only on a
		' transition. A run of updates while changes exist raises it once with True, and once more
		' with False when they clear.
		Static hasPreviousChanges As Boolean = False

		'New connection
		Select Case evt
			Case cm_notify.ev_devConnect
				Connection.DeviceChanged(True)
				Return

			Case cm_notify.ev_devDisconnect
				Connection.DeviceChanged(False)
				Return

			Case cm_notify.ev_ifxConnect
				Connection.InterfaceChanged(True)
				Return

			Case cm_notify.ev_ifxDisconnect
				Connection.InterfaceChanged(False)
				Return

			Case cm_notify.ev_chipTypeChanged
				RaiseEvent ChipTypeChanged()
				Return

			Case cm_notify.ev_dataChanged
				RaiseEvent DataChanged()

			Case Else

		End Select

		'Tell every view of this parameter what's going on
		For Each v As View In m_views
			If v.Parameter.Index = param Then
				If evt = cm_notify.ev_dataChanged Then
					v.DataChanged()
				ElseIf evt = cm_notify.ev_defaultChanged Then
					v.DefaultChanged()
				ElseIf evt = cm_notify.ev_updateFlagChanged Then
					v.UpdatedChanged()
				ElseIf evt = cm_notify.ev_definitionChanged Then
					v.DefinitionChanged()
				ElseIf evt = cm_notify.ev_readabilityChanged Then
					v.ReadabilityChanged()
				ElseIf evt = cm_notify.ev_writabilityChanged Then
					v.WritabilityChanged()
				End If
			End If
		Next

		'See if that changes our global state
		Dim hasChanges As Boolean = (cm_ModelIsUpdated_hidden() <> 0)
		If (hasChanges <> hasPreviousChanges) Then
			RaiseEvent HasChanges(hasChanges)
			hasPreviousChanges = hasChanges
		End If
	End Sub

	''' <summary>
	''' Returns a snapshot array, so views registered later are not reflected in it.
	''' </summary>
	Public Shared ReadOnly Property Views(ByVal param As UInt32) As ObjectModel.ReadOnlyCollection(Of View)
		Get
			Dim coll As New ObjectModel.Collection(Of View)
			For Each v As View In m_views
				If v.Parameter.Index = param Then
					coll.Add(v)
				End If
			Next

			Return Array.AsReadOnly(coll.ToArray)
		End Get
	End Property

	Public Shared ReadOnly Property HasUnwrittenChanges As Boolean
		Get
			Return (cm_ModelIsUpdated_hidden() <> 0)
		End Get
	End Property

	Private Shared ReadOnly Property ViewExists(ByVal theView As View) As Boolean
		Get
			Return m_views.Contains(theView)
		End Get
	End Property

	''' <summary>
	''' Detaches the PopupName handlers that Register attached, using the same HasControl and
	''' HasLabel tests.
	''' </summary>
	Friend Shared Sub RemoveView(ByVal v As View)
		m_views.Remove(v)
		If v.HasControl Then
			RemoveHandler v.Ctrl.MouseUp, AddressOf PopupName
		End If
		If v.HasLabel Then RemoveHandler v.Label.MouseUp, AddressOf PopupName
	End Sub

	''' <summary>
	''' Acts only when Ctrl, Alt or Shift is held during the mouse-up. It uses the first view whose
	''' control or label raised the event, and stays silent when that parameter has no Details text.
	''' </summary>
	Private Shared Sub PopupName(ByVal sender As Object, ByVal e As EventArgs)
		If TypeOf (sender) Is Control Then
			If (Control.ModifierKeys And (Keys.Control Or Keys.Alt Or Keys.Shift)) <> 0 Then
				Dim txt As String = ""
				For Each v As View In m_views
					If (v.Ctrl Is sender) Or (v.Label Is sender) Then
						txt = v.Parameter.Details
						Exit For
					End If
				Next
				If txt.Length > 0 Then
					MsgBox(txt, MsgBoxStyle.Information, "Parameter information")
				End If
			End If
		End If
	End Sub

	Public Shared Function DisplayHint(ByVal param As UInt32) As cm_displayHint
		Return cm_getDisplayHint_hidden(param)
	End Function

	''' <summary>
	''' Removal is wired to the control's Disposed event, so a view leaves m_views when its window
	''' is torn down.
	''' </summary>
	Friend Shared Sub Register(ByVal v As View)
		m_views.Add(v)
		If v.HasControl Then
			' A view goes when its control is disposed, such as with the window that holds it.
			AddHandler v.Ctrl.Disposed, Sub(sender As Object, e As EventArgs) RemoveView(v)
			CreateInfoHotspot(v)
			AddHandler v.Ctrl.MouseUp, AddressOf PopupName
			' Runs the writability and readability handlers once immediately, so a new view
			' reflects the current state without waiting for a notification.
			v.WritabilityChanged()
			v.ReadabilityChanged()
			v.Ctrl.AccessibleDescription = v.Parameter.Details
			v.Ctrl.AccessibleName = "A parameter in the chip"
		End If
		If v.HasLabel Then
			AddHandler v.Label.MouseUp, AddressOf PopupName
		End If
	End Sub

	Public Shared Function WriteMIF(ByVal filename As String) As cm_result
		Return cm_writeMIF_hidden(filename)
	End Function

	Public Shared Function ReadMIF(ByVal filename As String, ByRef errRef As UInteger) As cm_result
		Return cm_readMIF_hidden(filename, errRef)
	End Function

	''' <summary>
	''' Initializes with the log mask before registering the callback from GetCallBack. Shutdown
	''' unregisters that same callback.
	''' </summary>
	Public Shared Sub Start(ByVal log_mask As UInteger)
		cm_init_hidden(log_mask)
		cm_registerNotification_hidden(GetCallBack)
	End Sub

	Public Shared Sub Shutdown()
		cm_unregisterNotification_hidden(GetCallBack)
	End Sub

	Public Shared ReadOnly Property CategoryName(ByVal cat As cm_category) As String
		Get
			' The buffer capacity of 256 is passed along as the size limit. Any failure yields an
			' empty string instead of an exception.
			Dim grp_name As New System.Text.StringBuilder(256)
			Dim uReturn As cm_result = cm_getCategory_hidden(cat, grp_name, 256)
			If uReturn = cm_result.ok Then
				Return grp_name.ToString
			Else
				Return ""
			End If
		End Get
	End Property

	Public Shared ReadOnly Property GroupName(ByVal grp As cm_group) As String
		Get
			Dim grp_name As New System.Text.StringBuilder(256)
			Dim uReturn As cm_result = cm_getGroup_hidden(grp, grp_name, 256)
			If uReturn = cm_result.ok Then
				Return grp_name.ToString
			Else
				Return ""
			End If
		End Get
	End Property

	''' <summary>
	''' Failure yields (0,0). CInt raises OverflowException for a coordinate above Integer.MaxValue.
	''' </summary>
	Public Shared Function GroupLocation(ByVal cat As cm_category, ByVal grp As cm_group) As Drawing.Point
		Dim X As UInteger
		Dim Y As UInteger
		Dim uReturn As cm_result = cm_getGroupLocation_hidden(cat, grp, X, Y)
		If uReturn = cm_result.ok Then
			Return New Drawing.Point(CInt(X), CInt(Y))
		Else
			Return New Drawing.Point(0, 0)
		End If
	End Function

	''' <summary>
	''' The match is a case-insensitive substring test over Caption, Description, Name and
	''' GroupName. The ElseIf chain adds each view at most once. An empty key returns an empty
	''' collection without scanning.
	''' </summary>
	Public Shared ReadOnly Property Find(ByVal key As String) As ObjectModel.ReadOnlyCollection(Of View)
		Get
			Dim coll As New ObjectModel.Collection(Of View)
			If key.Length > 0 Then
				For Each v As View In m_views
					If InStr(v.Parameter.Caption, key, CompareMethod.Text) Then
						coll.Add(v)
					ElseIf InStr(v.Parameter.Description, key, CompareMethod.Text) Then
						coll.Add(v)
					ElseIf InStr(v.Parameter.Name, key, CompareMethod.Text) Then
						coll.Add(v)
					ElseIf InStr(v.Parameter.GroupName, key, CompareMethod.Text) Then
						coll.Add(v)
					End If
				Next
			End If

			Return Array.AsReadOnly(coll.ToArray)
		End Get
	End Property

	''' <summary>
	''' Returns the first view bound to this exact control instance, or Nothing.
	''' </summary>
	Public Shared ReadOnly Property View(ByVal ctrl As Control) As View
		Get
			For Each v As View In m_views
				If v.Ctrl Is ctrl Then
					Return v
				End If
			Next

			Return Nothing
		End Get
	End Property

	Public Shared Function Parameter(ByVal param As UInteger) As Parameter
		' Each call creates a new Parameter wrapper for the index.
		Return New Parameter(param)
	End Function

	''' <summary>
	''' Returns the first parameter whose Name contains the text case-insensitively, so a partial
	''' match wins. Searching "Gain" stops at "GainHigh" if that comes first. Returns Nothing when
	''' no name contains the text.
	''' </summary>
	Public Shared Function Parameter(ByVal param As String) As Parameter
		For i As UInteger = 1 To ParameterCount - 1
			If InStr(Parameter(i).Name, param, CompareMethod.Text) > 0 Then
				Return Parameter(i)
			End If
		Next
		Return Nothing
	End Function

	Public Shared ReadOnly Property ParameterCount() As UInt32
		Get
			Return cm_getParameterCount_hidden()
		End Get
	End Property

	Public Shared WriteOnly Property NotificationsEnabled As Boolean
		Set(ByVal value As Boolean)
			cm_notificationsEnabled_hidden(value)
		End Set
	End Property

	Public Shared Function CreatePanel(ByVal parent As Control) As Panel
		Dim p As New Panel()
		p.BorderStyle = BorderStyle.FixedSingle
		p.ForeColor = SystemColors.InactiveBorder
		p.Parent = parent
		Return p
	End Function

	''' <summary>
	''' Scans parameters in index order and acts on the first whose shortcut and modifiers match.
	''' Returns True only if that parameter has a view with a control to focus.
	''' </summary>
	Public Shared Function HandleKey(ByVal KeyCode As Keys, ByVal Modifiers As Keys) As Boolean
		Dim success As Boolean = False
		Dim strKey As String = KeyCode.ToString()

		For i As UInteger = 1 To cm_getParameterCount_hidden() - 1
			Dim p As New Parameter(i)
			If p.Shortcut = "" Then
				Continue For
			End If

			' Every modifier bit the parameter requires must be held, but extra ones are allowed.
			' With p.Modifier = Control and Modifiers = Control Or Shift, the And gives Control,
			' which still matches.
			If (p.Modifier = (p.Modifier And Modifiers)) Then
				' The shortcut is compared with the key's enum name, such as "F5".
				If p.Shortcut = strKey Then
					Dim paramViews As ObjectModel.ReadOnlyCollection(Of View) = Model.Views(p.Index)
					For Each v As View In paramViews
						' Only the first view with a control is focused, and the parameter is
						' toggled once however many views it has.
						If v.HasControl Then
							' Get focus, then set the selection
							v.Ctrl.Focus()
							v.Ctrl.Select()

							' Toggle
							p.Toggle()
							success = True
							Exit For
						End If
					Next
				End If
			End If

			If success Then
				Exit For
			End If
		Next

		Return success
	End Function

	Public Shared Property ChipType() As cm_chipType
		Get
			Return cm_getChipType_hidden()
		End Get
		Set(ByVal value As cm_chipType)
			cm_setChipType_hidden(value)
		End Set
	End Property

	Public Shared ReadOnly Property ChipName() As String
		Get
			Dim str_name As New System.Text.StringBuilder(256)
			' As with the category and group names, a failed call yields an empty string.
			Dim uReturn As cm_result = cm_getChipName_hidden(str_name, 256)
			If uReturn = cm_result.ok Then
				Return str_name.ToString
			Else
				Return ""
			End If
		End Get
	End Property

End Class
