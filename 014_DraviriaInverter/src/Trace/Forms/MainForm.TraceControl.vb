' Drives the trace screen's run states: it starts and stops a trace, a second trace mode and a
' data read on the inverter through mDataAccess, and it pulls the inverter's trace settings into
' the form. Each start or stop call first asks mDataAccess to act, and only on success does it
' switch the matching timer and call ChangeState, which stores mState and redraws the buttons and
' status. On failure the methods show a message box, write to SharedResource.trace, raise
' mDtmEvents.OnErrorMessage and return False, so mState and the timers stay as they were.
' CompareInverterSetting reads the inverter's setting into a fresh Setting and compares it with
' mSetting. SyncInverterSetting then resolves mismatches and replaces mSetting with the inverter's
' setting.
#Region "Imports"

Imports System.Text
Imports Draviria.Inverter.Trace
Imports Draviria.Inverter.Trace.Data
Imports Draviria.Inverter.Trace.Forms
Imports NationalInstruments.UI
Imports NationalInstruments.UI.WindowsForms
Imports System.ComponentModel

#End Region

Namespace Trace.Forms
#Region "MainForm class"
	Partial Public Class MainForm
		Inherits System.Windows.Forms.UserControl

#Region "Methods used by applications"

#Region "Update menu and button"

		''' -----------------------------------------------------------------------------
		''' Created date :  23/12/2013
		''' Description  :	Enable/disable buttons in window
		''' Arguments    :  None
		''' Return	     :  None
		''' -----------------------------------------------------------------------------
		Private Sub UpdateControlButtons()

			' Every state sets the Enabled flag of all eight buttons. Only the three start-type
			' buttons also get text and colour, so a new state must set these or it inherits the
			' look of the previous one.
			Select Case mState

				' STATE_INIT and STATE_CANNOTT_USE lock every button and show the plain start
				' captions.
				Case STATE_INIT

					'Start
					ButtonStart.Enabled = False
					ButtonStart.Text = My.Resources.Strings.TraceStart
					ButtonStart.BackColor = Color.RoyalBlue
					'Start 2nd
					ButtonStart2nd.Enabled = False
					ButtonStart2nd.Text = My.Resources.Strings.TraceStart2nd
					ButtonStart2nd.BackColor = Color.RoyalBlue
					'Read Data
					ButtonReadData.Enabled = False
					ButtonReadData.Text = My.Resources.Strings.TraceDataReadStart
					'Setting
					ButtonSetting.Enabled = False
					'Read Setting
					ButtonReadSetting.Enabled = False
					'Load
					ButtonLoadFile.Enabled = False
					'Save
					ButtonSaveFile.Enabled = False
					'Print
					ButtonPrint.Enabled = False

				Case STATE_CANNOTT_USE

					'Start
					ButtonStart.Enabled = False
					ButtonStart.Text = My.Resources.Strings.TraceStart
					ButtonStart.BackColor = Color.RoyalBlue
					'Start 2nd
					ButtonStart2nd.Enabled = False
					ButtonStart2nd.Text = My.Resources.Strings.TraceStart2nd
					ButtonStart2nd.BackColor = Color.RoyalBlue
					'Read Data
					ButtonReadData.Enabled = False
					ButtonReadData.Text = My.Resources.Strings.TraceDataReadStart
					'Setting
					ButtonSetting.Enabled = False
					'Read Setting
					ButtonReadSetting.Enabled = False
					'Load
					ButtonLoadFile.Enabled = False
					'Save
					ButtonSaveFile.Enabled = False
					'Print
					ButtonPrint.Enabled = False

				' In idle every button is enabled and every start-type button shows its start
				' caption in RoyalBlue.
				Case STATE_IDLE

					'Start
					ButtonStart.Enabled = True
					ButtonStart.Text = My.Resources.Strings.TraceStart
					ButtonStart.BackColor = Color.RoyalBlue
					'Start 2nd
					ButtonStart2nd.Enabled = True
					ButtonStart2nd.Text = My.Resources.Strings.TraceStart2nd
					ButtonStart2nd.BackColor = Color.RoyalBlue
					'Read Data
					ButtonReadData.Enabled = True
					ButtonReadData.Text = My.Resources.Strings.TraceDataReadStart
					'Setting
					ButtonSetting.Enabled = True
					'Read Setting
					ButtonReadSetting.Enabled = True
					'Load
					ButtonLoadFile.Enabled = True
					'Save
					ButtonSaveFile.Enabled = True
					'Print
					ButtonPrint.Enabled = True

				' While a trace waits for its trigger, ButtonStart is the only enabled button. It
				' becomes a stop button, coloured orange (RGB 255,128,0), so the same click
				' handler can end the run.
				Case STATE_TRACEPROC_WAIT_TRIGGER

					'Start
					ButtonStart.Enabled = True
					ButtonStart.Text = My.Resources.Strings.TraceStop
					ButtonStart.BackColor = Color.FromArgb(255, 128, 0)
					'Start 2nd
					ButtonStart2nd.Enabled = False
					ButtonStart2nd.Text = My.Resources.Strings.TraceStart2nd
					ButtonStart2nd.BackColor = Color.RoyalBlue
					'Read Data
					ButtonReadData.Enabled = False
					ButtonReadData.Text = My.Resources.Strings.TraceDataReadStart
					'Setting
					ButtonSetting.Enabled = False
					'Read Setting
					ButtonReadSetting.Enabled = False
					'Load
					ButtonLoadFile.Enabled = False
					'Save
					ButtonSaveFile.Enabled = False
					'Print
					ButtonPrint.Enabled = False

				' Looks the same as the trigger-wait state, so the user can still stop the trace
				' while data is being fetched.
				Case STATE_TRACEPROC_GETTNG_DATA

					'Start
					ButtonStart.Enabled = True
					ButtonStart.Text = My.Resources.Strings.TraceStop
					ButtonStart.BackColor = Color.FromArgb(255, 128, 0)
					'Start 2nd
					ButtonStart2nd.Enabled = False
					ButtonStart2nd.Text = My.Resources.Strings.TraceStart2nd
					ButtonStart2nd.BackColor = Color.RoyalBlue
					'Read Data
					ButtonReadData.Enabled = False
					ButtonReadData.Text = My.Resources.Strings.TraceDataReadStart
					'Setting
					ButtonSetting.Enabled = False
					'Read Setting
					ButtonReadSetting.Enabled = False
					'Load
					ButtonLoadFile.Enabled = False
					'Save
					ButtonSaveFile.Enabled = False
					'Print
					ButtonPrint.Enabled = False

				' During a data read, ButtonReadData is the only enabled button and switches to
				' its stop caption.
				Case STATE_DATAREAD_WAIT_FIRST

					'Start
					ButtonStart.Enabled = False
					ButtonStart.Text = My.Resources.Strings.TraceStart
					ButtonStart.BackColor = Color.RoyalBlue
					'Start 2nd
					ButtonStart2nd.Enabled = False
					ButtonStart2nd.Text = My.Resources.Strings.TraceStart2nd
					ButtonStart2nd.BackColor = Color.RoyalBlue
					'Read Data
					ButtonReadData.Enabled = True
					ButtonReadData.Text = My.Resources.Strings.TraceDataReadStop
					'Setting
					ButtonSetting.Enabled = False
					'Read Setting
					ButtonReadSetting.Enabled = False
					'Load
					ButtonLoadFile.Enabled = False
					'Save
					ButtonSaveFile.Enabled = False
					'Print
					ButtonPrint.Enabled = False

				' ButtonReadData stays enabled but its text is not touched, so it keeps the stop
				' caption set when the read entered STATE_DATAREAD_WAIT_FIRST.
				Case STATE_DATAREAD_GETTING_DATA

					'Start
					ButtonStart.Enabled = False
					ButtonStart.Text = My.Resources.Strings.TraceStart
					ButtonStart.BackColor = Color.RoyalBlue
					'Start 2nd
					ButtonStart2nd.Enabled = False
					ButtonStart2nd.Text = My.Resources.Strings.TraceStart2nd
					ButtonStart2nd.BackColor = Color.RoyalBlue
					'Read Data
					ButtonReadData.Enabled = True
					'Setting
					ButtonSetting.Enabled = False
					'Read Setting
					ButtonReadSetting.Enabled = False
					'Load
					ButtonLoadFile.Enabled = False
					'Save
					ButtonSaveFile.Enabled = False
					'Print
					ButtonPrint.Enabled = False

				' In the second trace mode, ButtonStart2nd is the only enabled button and turns
				' into an orange stop button, mirroring how ButtonStart behaves during a normal
				' trace.
				Case STATE_TRACEPROC_CHECK_TRACESTATE

					'Start
					ButtonStart.Enabled = False
					ButtonStart.Text = My.Resources.Strings.TraceStart
					ButtonStart.BackColor = Color.RoyalBlue
					'Start 2nd
					ButtonStart2nd.Enabled = True
					ButtonStart2nd.Text = My.Resources.Strings.TraceStop2nd
					ButtonStart2nd.BackColor = Color.FromArgb(255, 128, 0)
					'Read Data
					ButtonReadData.Enabled = False
					ButtonReadData.Text = My.Resources.Strings.TraceDataReadStart
					'Setting
					ButtonSetting.Enabled = False
					'Read Setting
					ButtonReadSetting.Enabled = False
					'Load
					ButtonLoadFile.Enabled = False
					'Save
					ButtonSaveFile.Enabled = False
					'Print
					ButtonPrint.Enabled = False

			End Select


		End Sub


#End Region

#Region "hide y axis visually when empty or not checked"
		''' -----------------------------------------------------------------------------
		''' Created date : 19/08/2013
		''' Description  :  Update YAXis visibly=false of all channels display
		''' Arguments    :  none
		''' Return	     :  none
		''' -----------------------------------------------------------------------------
		Private Sub HideYAxis()
			Dim index As Integer

			' Goes over every channel, analog and digital alike. With zero channels the loop body
			' never runs.
			For index = 0 To mChannels.Count - 1
				mChannels(index).YAxis.Visible = False
			Next

		End Sub

#End Region

#Region "Trigger Point"
		''' -----------------------------------------------------------------------------
		''' Created date : 14/09/2013
		''' Description  :	Set manually 'XPosition' value for 'TriggerPointCursor'. 
		''' Arguments    :  None
		''' Return	     :  None
		''' -----------------------------------------------------------------------------
		Private Sub SetTriggerPoint()
			' The flag makes this a one-shot call: later calls do nothing until mIsSetTriggerPoint
			' is cleared elsewhere, so the cursor is not pulled back after it has been placed
			' once.
			If mIsSetTriggerPoint = True Then
				Exit Sub
			End If

			' Turns the trigger sample index into an X-axis time. For example, sample 200 with a
			' sampling interval of 0.0005 gives an XPosition of 0.1.
			TriggerPointCursor.XPosition = mTriggerPoint * mSamplingInterval
			mIsSetTriggerPoint = True

			' The cursor is positioned even when hidden, so ticking CheckBoxTrigger later shows it
			' at the right place.
			TriggerPointCursor.Visible = CheckBoxTrigger.Checked

			UpdateTriggerPointValue()

		End Sub


#End Region

#Region "refresh data in graph without deleting grid and cursor "
		''' -----------------------------------------------------------------------------
		''' Created date :  19/08/2013
		''' Description  :	clear data in graph, not including grid and cursors
		''' Arguments    :  None
		''' Return	     :  None
		''' -----------------------------------------------------------------------------
		Private Sub RefreshPlotData()
			Dim index As Integer

			' Only the plot data is cleared; the cursors and grid are separate graph objects and
			' are left in place.
			For index = 0 To mChannels.Count - 1
				mChannels(index).GraphPlot.ClearData()
			Next

			' After clearing, the X range is rebuilt from the current zoom, then the time labels
			' and the status line are refreshed to match the empty plot.
			ChangeXAxisRange(mXZoom)
			UpdateXAxisTime()
			UpdateStatus()

		End Sub

#End Region

#Region "Start Trace"
		''' -----------------------------------------------------------------------------
		''' Created date :  19/08/2013
		''' Description  :	StartTrace() reads the calc parameters gate, sets the Y-axis range
		'''                 of the enabled channels, then starts the trace in the inverter
		'''                 and the timer that gets the data.
		''' Arguments    :  None
		''' Return	     :  True if successfully else False
		''' -----------------------------------------------------------------------------
		Private Function StartTrace() As Boolean
			Dim index As Integer
			Dim errStr As String = String.Empty
			Dim mkstring As String
			Dim cnt As Integer
			Dim tmpString As String

			'Step 1: Read Calc parameters gate
			If mDataAccess.ReadCalcParametersGate(mSetting, errStr) = False Then
				' Start errors show the whole TraceStartError string as the message. The stop and
				' read paths instead split their resource into a title and a message.
				tmpString = My.Resources.Strings.TraceStartError
				System.Windows.Forms.MessageBox.Show(tmpString, My.Resources.Strings.TraceStartTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
				' The same text plus the access layer's detail goes both to the local trace log
				' and to the host through mDtmEvents, so the failure is recorded in both places.
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, tmpString & " " & errStr)
				mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, tmpString & " " & errStr)
				Return False
			End If

			' set Y-axis value
			For cnt = 0 To mSetting.Data.Channels.Count - 1
				' Disabled setting channels are skipped, so their display channels keep whatever Y
				' range they had before.
				If Not mSetting.Data.Channels(cnt).Enabled Then
					Continue For
				End If

				' Setting channel numbers are not used as indexes into mChannels directly;
				' NumberToChannelIndex maps the analog number to its display slot.
				index = NumberToChannelIndex(cnt, ChannelTypes.Analog)
				mChannels(index).YMax = mSetting.Data.Channels(cnt).MaxValue
				mChannels(index).YMin = mSetting.Data.Channels(cnt).MinValue
				mChannels(index).dataSetting.DecimalPlaces = mSetting.Data.Channels(cnt).DecimalPlaces
				' InitYRange is called after YMax, YMin and DecimalPlaces are all assigned, so the
				' axis is built from the new limits.
				mChannels(index).InitYRange()

			Next

			'set h-cursor value
			UpdateHCursorValue()
			'sync setting to dialog
			UpdateSetting()

			' The Y ranges and cursor values are prepared before the inverter is told to start.
			' TimerGetData is enabled only after that call succeeds.
			If Not mDataAccess.StartTrace(mSetting, errStr) Then
				mkstring = My.Resources.Strings.TraceStartError
				System.Windows.Forms.MessageBox.Show(mkstring, My.Resources.Strings.TraceStartTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, mkstring & " " & errStr)
				mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, mkstring & " " & errStr)
				Return False
			Else
				' The timer is switched on before ChangeState, and the state becomes trigger-wait,
				' which makes ButtonStart act as the stop button.
				TimerGetData.Enabled = True
				ChangeState(STATE_TRACEPROC_WAIT_TRIGGER)
			End If
			Return True
		End Function

#End Region

#Region "Start Trace 2nd"
		''' -----------------------------------------------------------------------------
		''' Created date :  19/08/2013
		''' Description  :	StartTrace2nd() reads the calc parameters gate, sets the Y-axis range
		'''                 of the enabled channels, then starts the 2nd trace in the inverter
		'''                 and the timer that checks the trace state.
		''' Arguments    : None
		''' Return	     : True if successfully else False
		''' -----------------------------------------------------------------------------
		Private Function StartTrace2nd() As Boolean
			Dim errStr As String = String.Empty
			Dim mkstring As String
			Dim index As Integer
			Dim cnt As Integer
			Dim tmpString As String

			'Step 1: Read Calc parameters gate
			If mDataAccess.ReadCalcParametersGate(mSetting, errStr) = False Then
				' Same validation and Y-axis setup as StartTrace. The differences are the access
				' call, the timer and the target state.
				tmpString = My.Resources.Strings.TraceStartError
				System.Windows.Forms.MessageBox.Show(tmpString, My.Resources.Strings.TraceStartTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, tmpString & " " & errStr)
				mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, tmpString & " " & errStr)
				Return False
			End If

			' set Y-axis value
			For cnt = 0 To mSetting.Data.Channels.Count - 1
				If Not mSetting.Data.Channels(cnt).Enabled Then
					Continue For
				End If

				' Same analog-number-to-slot mapping as in StartTrace; the order of assignments
				' before InitYRange matters here too.
				index = NumberToChannelIndex(cnt, ChannelTypes.Analog)
				mChannels(index).YMax = mSetting.Data.Channels(cnt).MaxValue
				mChannels(index).YMin = mSetting.Data.Channels(cnt).MinValue
				mChannels(index).dataSetting.DecimalPlaces = mSetting.Data.Channels(cnt).DecimalPlaces
				mChannels(index).InitYRange()
			Next

			'set h-cursor value
			UpdateHCursorValue()
			'sync setting to dialog
			UpdateSetting()

			' On success, TimerCheckTraceState is started instead of TimerGetData. The data-fetch
			' timer is left untouched in this mode.
			If Not mDataAccess.StartTrace2nd(mSetting, errStr) Then
				tmpString = My.Resources.Strings.TraceStartError
				System.Windows.Forms.MessageBox.Show(tmpString, My.Resources.Strings.TraceStartTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, tmpString & " " & errStr)
				mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, tmpString & " " & errStr)
				Return False
			Else
				' STATE_TRACEPROC_CHECK_TRACESTATE leaves ButtonStart2nd as the only way to stop
				' this mode.
				TimerCheckTraceState.Enabled = True
				ChangeState(STATE_TRACEPROC_CHECK_TRACESTATE)
			End If
			Return True
		End Function

#End Region

#Region "Stop Trace"
		''' -----------------------------------------------------------------------------
		''' Created date :  19/08/2013
		''' Description  :	StopTrace() stops the trace of the inverter
		'''                 and the timer that gets the data.
		''' Arguments    : None
		''' Return	     : True if successfully else False
		''' -----------------------------------------------------------------------------
		Private Function StopTrace() As Boolean
			Dim mkstring As String
			Dim arrString() As String
			Dim errStr As String = String.Empty

			'----------------------------------
			'Step 1 : stop Trace
			'----------------------------------
			If mDataAccess.StopTrace(errStr) = False Then
				' TraceStopError must hold a title and a message separated by ';'. Index 0 becomes
				' the box caption and index 1 the body and log text; a string without ';' makes
				' arrString(1) throw.
				mkstring = My.Resources.Strings.TraceStopError
				'devide string
				arrString = mkstring.Split(";"c)
				System.Windows.Forms.MessageBox.Show(arrString(1), arrString(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, arrString(1) & " " & errStr)
				mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, arrString(1) & " " & errStr)
				Return False
			Else
				' The timer is stopped only after the inverter confirms the stop. If the stop
				' fails, the state and the timer keep running.
				TimerGetData.Enabled = False
				ChangeState(STATE_IDLE)
			End If
			Return True
		End Function
#End Region

#Region "Stop Trace 2nd"
		''' -----------------------------------------------------------------------------
		''' Created date :  19/08/2013
		''' Description  :	StopTrace2nd() stops the 2nd trace of the inverter
		'''                 and the timer that checks the trace state.
		''' Arguments    : None
		''' Return	     : True if successfully else False
		''' -----------------------------------------------------------------------------
		Private Function StopTrace2nd() As Boolean
			Dim mkstring As String
			Dim arrString() As String
			Dim errStr As String = String.Empty

			' Pairs with StartTrace2nd: it stops the inverter's second trace and then
			' TimerCheckTraceState, not TimerGetData.
			If mDataAccess.StopTrace2nd(errStr) = False Then
				mkstring = My.Resources.Strings.TraceStopError

				'devide string
				arrString = mkstring.Split(";"c)
				' Uses the same "title;message" split of TraceStopError as StopTrace.
				MessageBox.Show(arrString(1), arrString(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, arrString(1) & " " & errStr)
				mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, arrString(1) & " " & errStr)
				Return False
			Else
				TimerCheckTraceState.Enabled = False
				ChangeState(STATE_IDLE)
			End If
			Return True
		End Function
#End Region

#Region "Read Data"
		''' -----------------------------------------------------------------------------
		''' Created date :  19/08/2013
		''' Description  :	StartReadData() starts reading the trace data from the inverter
		'''                 and the timer that gets the data.
		''' Arguments    : None
		''' Return	     : True if sucessefull else False
		''' -----------------------------------------------------------------------------
		Private Function StartReadData() As Boolean
			Dim mkstring As String
			Dim arrString() As String
			Dim errStr As String = String.Empty

			' A read passes mSetting to the access layer and, on success, reuses TimerGetData, the
			' same timer the normal trace uses to collect samples.
			If mDataAccess.StartReadData(mSetting, errStr) = False Then
				mkstring = My.Resources.Strings.TraceReadDataError

				'devide string
				arrString = mkstring.Split(";"c)
				MessageBox.Show(arrString(1), arrString(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, arrString(1) & " " & errStr)
				mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, arrString(1) & " " & errStr)
				Return False

			Else
				' The state becomes STATE_DATAREAD_WAIT_FIRST, which turns ButtonReadData into its
				' stop form.
				TimerGetData.Enabled = True
				ChangeState(STATE_DATAREAD_WAIT_FIRST)
			End If
			Return True
		End Function

		''' -----------------------------------------------------------------------------
		''' Created date :  19/08/2013
		''' Description  :	StopReadData() stops reading the trace data from the inverter
		'''                 and the timer that gets the data.
		''' Arguments    : None
		''' Return	     : True if sucessefull else False
		''' -----------------------------------------------------------------------------
		Private Function StopReadData() As Boolean
			Dim mkstring As String
			Dim arrString() As String
			Dim errStr As String = String.Empty

			' Start and stop of a read share the TraceReadDataError resource, split into title and
			' message on ';'.
			If mDataAccess.StopReadData(errStr) = False Then
				mkstring = My.Resources.Strings.TraceReadDataError

				'devide string
				arrString = mkstring.Split(";"c)
				MessageBox.Show(arrString(1), arrString(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, arrString(1) & " " & errStr)
				mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, arrString(1) & " " & errStr)
				Return False
			Else
				' Stops collection and returns to idle only after the access layer confirms the
				' stop.
				TimerGetData.Enabled = False
				ChangeState(STATE_IDLE)
			End If

			Return True
		End Function
#End Region

#Region "Change State"
		''' -----------------------------------------------------------------------------
		''' Created date :  18/08/2013
		''' Description  :	ChangeState() changes the state of all buttons
		''' Arguments    :  newState: new state
		''' Return	     :  None
		''' -----------------------------------------------------------------------------
		Private Sub ChangeState(ByVal newState As UInt16)

			'////////////////// Input Parameters /////////////////
			'-State to change

			'-----Initialize[StateChange Start]-----

			mState = newState
			' UpdateControlButtons reads mState, so mState has to be assigned first. Every
			' transition in this code goes through here, which keeps the buttons and status in
			' step with the state.
			UpdateControlButtons()
			UpdateStatus()

			'-----Initialize[StateChange End]-----

		End Sub
#End Region

#Region "Get settings data from traceform"
		''' <summary>
		''' Reads the inverter's current setting into invSetting through a separate DataAccess and
		''' checks that address-type channels are allowed. It then compares with mSetting, returning
		''' the parameter and graph results through the ByRef arguments. It returns False on any
		''' read or comparison failure.
		''' </summary>
		Private Function CompareInverterSetting(ByVal checkTraceMode As Boolean, _
												ByRef invSetting As Setting, _
												ByRef compResultParam As EnumCompareResult, _
												ByRef compResultGraph As EnumCompareResult) As Boolean
			Dim selectSetting As EnumCompareResult
			Dim errStr As String = String.Empty
			Dim invDataAccess As DataAccess
			Dim invSection_General As InvTraceInfoClass.Section_General
			Dim debugMode As Boolean
			Dim debugModeAddr As Double

			' A fresh DataAccess and Setting are built here, so reading from the inverter does not
			' overwrite mSetting; the caller receives the new object through ByRef invSetting.
			invDataAccess = New DataAccess(mFdtInterfaceImpl)
			invSetting = New Setting(invDataAccess.mInvTraceInfo)

			' The trace mode is read through mDataAccess into invSetting. When checkTraceMode is
			' False, a failure here is ignored and the code goes on to read the rest of the
			' setting.
			If mDataAccess.ReadSettingTraceMode(invSetting, errStr) = False Then
				If checkTraceMode Then
					Dim errMessage As String
					errMessage = String.Empty

					Dim arrMsg() As String
					arrMsg = My.Resources.Strings.TraceReadSettingError.Split(";"c)
					' The log and host get the detailed errStr when there is one; the dialog
					' always starts with the generic text and adds errStr after a blank line.
					If String.IsNullOrEmpty(errStr) Then
						errMessage = arrMsg(1)
					Else
						errMessage = errStr
					End If
					SharedResource.trace.TraceEvent(TraceEventType.Error, 0, errMessage)
					mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, errMessage)

					Dim strMsg As New System.Text.StringBuilder
					strMsg.Append(arrMsg(1))
					If Not String.IsNullOrEmpty(errStr) Then
						strMsg.Append(Environment.NewLine)
						strMsg.Append(Environment.NewLine)
						strMsg.Append(errStr)
					End If
					MessageBox.Show(strMsg.ToString(), arrMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
					Return False
				End If
			End If

			' The remaining settings are read through the new invDataAccess. Unlike the trace-mode
			' read, a failure here always stops with an error dialog.
			If invDataAccess.ReadSetting(invSetting, errStr) = False Then
				Dim errMessage As String
				errMessage = String.Empty

				Dim arrMsg() As String
				arrMsg = My.Resources.Strings.TraceReadSettingError.Split(";"c)
				If String.IsNullOrEmpty(errStr) Then
					errMessage = arrMsg(1)
				Else
					errMessage = errStr
				End If
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, errMessage)
				mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, errMessage)

				Dim strMsg As New System.Text.StringBuilder
				strMsg.Append(arrMsg(1))
				If Not String.IsNullOrEmpty(errStr) Then
					strMsg.Append(Environment.NewLine)
					strMsg.Append(Environment.NewLine)
					strMsg.Append(errStr)
				End If
				MessageBox.Show(strMsg.ToString(), arrMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End If

			debugMode = False
			debugModeAddr = 0

			invSection_General = mFdtInterfaceImpl.InvTraceInfo.SectGeneral
			' Reads the inverter's debug-mode register by name as a decimal. A failed read returns
			' False without showing a message.
			If invDataAccess.ReadOnline(invSection_General.RegName_DebugMode.regname, debugModeAddr, EnumValueKind.Dec, Nothing) = False Then
				Return False
			End If

			' Any value other than the configured OFF value counts as debug mode on.
			If debugModeAddr = invSection_General.Value_DebugMode_OFF.value Then
				debugMode = False
			Else
				debugMode = True
			End If

			' DataCount bounds the loop, so only the channels in use are checked. One
			' address-targeted channel with debug mode off is enough to refuse the setting with a
			' warning.
			For i As Integer = 0 To CInt(invSetting.Data.DataCount - 1)
				If invSetting.Data.Channels(i).Target = DataTarget.Address AndAlso Not debugMode Then
					Dim tmpMsg As String = My.Resources.Strings.TraceReadSettingDebugMode
					Dim arrStr() As String = tmpMsg.Split(";"c)
					' In VB "\n" is a literal backslash followed by n, not a newline. The resource
					' text uses it as a marker that is turned into real line breaks here.
					Dim strDisplay As String = arrStr(1).Replace("\n", Environment.NewLine)
					MessageBox.Show(strDisplay, arrStr(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
					Return False
				End If
			Next

			' CompareSetting fills the two ByRef results the caller uses. A failure shows only the
			' generic read-setting error, without errStr.
			If Not mSetting.CompareSetting(invSetting, compResultParam, compResultGraph, selectSetting, errStr) Then
				Dim errMessage As String
				errMessage = String.Empty

				Dim arrMsg() As String
				arrMsg = My.Resources.Strings.TraceReadSettingError.Split(";"c)

				MessageBox.Show(arrMsg(1), arrMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End If

			Return True
		End Function

#End Region

#Region "Load setting from inverter to traceform"
		''' <summary>
		''' Applies an inverter setting from CompareInverterSetting to the form. It collects the
		''' trace-mode, data and signal entries the form cannot match and lets the user replace them
		''' with the form's current values. It then rebuilds mSetting from invSetting and writes the
		''' parameters back. It returns False only on an error or a refused setting.
		''' </summary>
		Private Function SyncInverterSetting(ByVal invSetting As Setting) As Boolean
			Dim errStr As String = String.Empty
			Dim selection As DialogResult
			Dim arrMsg() As String
			Dim isDataSetting As Boolean
			Dim invSection_General As InvTraceInfoClass.Section_General
			Dim unmatchSettingList As New List(Of UnmatchSetting)

			isDataSetting = False

			invSection_General = mFdtInterfaceImpl.InvTraceInfo.SectGeneral
			' A TraceMode of -1 marks a mode the form could not match. It is listed with the
			' register name and, if an online read succeeds, the raw register value; otherwise the
			' value shown is empty.
			If invSetting.Mode.TraceMode = -1 Then
				Dim setting As New UnmatchSetting
				setting.SetType = SettingType.TraceMode
				setting.SetName = My.Resources.Strings.TraceFile_TrcMode
				setting.Channel = 0
				setting.ParamId = invSection_General.RegName_TraceMode.regname
				setting.Value = String.Empty

				Dim value As Double = 0
				If mDataAccess.ReadOnline(invSection_General.RegName_TraceMode.regname, value, EnumValueKind.Dec, Nothing) Then
					setting.Value = value.ToString()
				End If

				unmatchSettingList.Add(setting)
			End If

			' CheckUnmatchDataSetting adds unmatched data channels to the same list. False means
			' the check itself failed, which aborts the sync.
			If CheckUnmatchDataSetting(invSetting.Data, unmatchSettingList) = False Then
				Dim tmpMsg As String = My.Resources.Strings.TraceSettingError
				arrMsg = tmpMsg.Split(";"c)
				MessageBox.Show(arrMsg(1), arrMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End If

			' Address-targeted channels need a PC-side debug mode as well as the inverter debug
			' mode checked during the comparison. Any such channel ends the sync with a warning.
			If Not mDataAccess.IsPcDebugMode() Then
				For i As Integer = 0 To CInt(invSetting.Data.DataCount - 1)
					If invSetting.Data.Channels(i).Target = DataTarget.Address Then
						Dim tmpMsg As String = My.Resources.Strings.TraceReadSettingDebugModePC
						arrMsg = tmpMsg.Split(";"c)
						Dim strDisplay As String = arrMsg(1).Replace("\n", Environment.NewLine)
						MessageBox.Show(strDisplay, arrMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
						Return False
					End If
				Next
			End If

			If Not CheckUnmatchSignalSetting(invSetting.Signal, unmatchSettingList) Then
				Dim tmpMsg As String = My.Resources.Strings.TraceSettingError
				arrMsg = tmpMsg.Split(";"c)
				MessageBox.Show(arrMsg(1), arrMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End If

			' With nothing unmatched, the question dialog is skipped and the setting is applied as
			' read.
			If unmatchSettingList.Count > 0 Then
				Dim tmpMsg As String = My.Resources.Strings.TraceSyncNotApplicable
				arrMsg = tmpMsg.Split(";"c)
				Dim strDisplay As String = arrMsg(1).Replace("\n", Environment.NewLine)

				Dim strUnmatchSync As New System.Text.StringBuilder
				strUnmatchSync.Append(strDisplay)
				strUnmatchSync.Append(Environment.NewLine)
				strUnmatchSync.Append(Environment.NewLine)

				For Each s As UnmatchSetting In unmatchSettingList
					' Each line shows the setting name followed by "(parameter/value)". For
					' example, a trace-mode entry appears as its name with the register name and
					' the value read online.
					strUnmatchSync.Append(String.Format("{0} ({1}/{2})", s.SetName, s.ParamId, s.Value))
					strUnmatchSync.Append(Environment.NewLine)
				Next

				' HasDisplayMessage is set before the dialog, whatever the user answers, whenever
				' a trace-mode entry is in the list.
				For Each s As UnmatchSetting In unmatchSettingList
					If s.SetType = SettingType.TraceMode Then
						mDataAccess.HasDisplayMessage = True
					End If
				Next

				selection = MessageBox.Show(strUnmatchSync.ToString(), arrMsg(0), _
						MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
				' Answering No returns True without applying anything: mSetting stays as it was
				' and the user just sees no change.
				If selection = System.Windows.Forms.DialogResult.No Then
					Return True
				End If

				' On Yes, every unmatched entry is overwritten with the form's current value.
				' Channel entries get new copies built from mSetting, so the two settings do not
				' end up sharing channel objects.
				For Each s As UnmatchSetting In unmatchSettingList
					If s.SetType = SettingType.TraceMode Then
						invSetting.Mode.TraceMode = mSetting.Mode.TraceMode
						invSetting.Mode.isValid = mSetting.Mode.isValid
						invSetting.Mode.SetTraceModeText()
					ElseIf s.SetType = SettingType.DataSetting Then
						invSetting.Data.Channels(s.Channel) = New DataSettingChannel(mSetting.Data.Channels(s.Channel))
					ElseIf s.SetType = SettingType.SignalSetting Then
						invSetting.Signal.Channels(s.Channel) = New SignalSettingChannel(mSetting.Signal.Channels(s.Channel))
					End If
				Next
			End If

			' The wait cursor is set before the Try so that Finally can always restore the default
			' cursor, on success, on an early Return and on an exception.
			System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
			Try
				' Graph settings are copied from the form into invSetting before the rebuild
				' below. This keeps display choices, which the inverter does not hold, from being
				' lost.
				If Not mSetting.ToCopyGraphSetting(invSetting, errStr) Then
					Dim tmpMsg As String = My.Resources.Strings.TraceSettingError
					arrMsg = tmpMsg.Split(";"c)
					MessageBox.Show(arrMsg(1), arrMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
					Return False
				End If

				' mSetting is replaced by a new Setting built from mDataAccess and invSetting, and
				' the form is refreshed from it right away.
				mSetting = New Setting(mDataAccess, invSetting)
				UpdateSetting()

				' The rebuilt setting is written back to the inverter. If this fails, the form
				' already shows the new setting even though the write did not complete.
				If Not mSetting.SetParameter(errStr) Then
					Dim setParamErr As String = My.Resources.Strings.SetParameterError
					MessageBox.Show(setParamErr, My.Resources.Strings.TitleTraceSetting, MessageBoxButtons.OK, MessageBoxIcon.Error)
					SharedResource.trace.TraceEvent(TraceEventType.Error, 0, setParamErr & " " & errStr)
					mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, setParamErr & " " & errStr)
					Return False
				End If

				' Runs only after SetParameter has succeeded.
				mDataAccess.UpdateParam()

			Catch ex As Exception
				arrMsg = My.Resources.Strings.TraceSettingError.Split(";"c)
				MessageBox.Show(arrMsg(1), arrMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, arrMsg(1) & " " & ex.ToString())
				mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, arrMsg(1) & " " & ex.Message)
				Return False
			Finally
				System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
			End Try

			' The success message appears only after the Try block finishes without returning or
			' throwing.
			Dim tmpStr As String = My.Resources.Strings.TraceSyncSettingPCFinish
			arrMsg = tmpStr.Split(";"c)
			MessageBox.Show(arrMsg(1), arrMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Information)
			Return True
		End Function
#End Region

#Region "Update grid and display appearance"

		''' <summary>
		''' Applies the graph part of mSetting to the display: title visibility, grid lines,
		''' background and cursor colours.
		''' </summary>
		Private Sub UpdateGraphView()
			Dim idx As Integer

			TextBoxTitle.Visible = mSetting.Graph.GraphTitleVisible

			' The same MeasureVisible flag controls the major grid on every X and Y axis. The
			' Count checks only skip the loops when there are no axes.
			If Graph.XAxes.Count > 0 Then
				'XAxis
				For idx = 0 To Graph.XAxes.Count - 1
					Graph.XAxes(idx).MajorDivisions.GridVisible = mSetting.Graph.MeasureVisible
				Next
			End If

			If Graph.YAxes.Count > 0 Then
				'YAxis
				For idx = 0 To Graph.YAxes.Count - 1
					Graph.YAxes(idx).MajorDivisions.GridVisible = mSetting.Graph.MeasureVisible
				Next
			End If

			' Colours come from the setting, but cursor visibility follows the form's check boxes,
			' so a settings change never shows or hides a cursor on its own.
			Graph.PlotAreaColor = mSetting.Graph.GraphBackColor
			HCursor1.Color = mSetting.Graph.HCur1Color
			HCursor2.Color = mSetting.Graph.HCur2Color
			VCursor1.Color = mSetting.Graph.VCur1Color
			VCursor2.Color = mSetting.Graph.VCur2Color
			TriggerPointCursor.Color = mSetting.Graph.TriggerPointColor

			HCursor1.Visible = CheckBoxHCur1.Checked
			HCursor2.Visible = CheckBoxHCur2.Checked
			VCursor1.Visible = CheckBoxVCur1.Checked
			VCursor2.Visible = CheckBoxVCur2.Checked
		End Sub

#End Region

#Region "UpdateChannelDetails"

		''' <summary>
		''' mChannels holds the analog channels first (0 to mAnalogCount-1), followed by the digital
		''' channels. mSetting.Data and mSetting.Signal must have at least that many entries each.
		''' </summary>
		Private Sub UpdateChannelsDetail()
			Dim idx As Integer
			'Analog channels
			For idx = 0 To mAnalogCount - 1
				' Unit changes are pushed with UpdateUnitDisplay, and the line colour is also
				' copied to the channel's data control picture so the legend swatch matches the
				' plot.
				mChannels(idx).Unit = mSetting.Data.Channels(idx).Unit
				mChannels(idx).Legend = mSetting.Data.Channels(idx).Legend
				mChannels(idx).LineColor = mSetting.Data.Channels(idx).LineColor
				mChannels(idx).UpdateUnitDisplay()
				mChannels(idx).DataControl.SetPictureColor(mSetting.Data.Channels(idx).LineColor)
			Next

			'Digital channels
			For idx = 0 To mDigitalCount - 1
				' A digital channel idx lives at idx + mAnalogCount. For example, with 8 analog
				' channels, digital channel 0 is mChannels(8). Digital channels have no unit, so
				' only the legend and colour are updated.
				mChannels(idx + mAnalogCount).Legend = mSetting.Signal.Channels(idx).Legend
				mChannels(idx + mAnalogCount).LineColor = mSetting.Signal.Channels(idx).LineColor
				mChannels(idx + mAnalogCount).SignalControl.SetPictureColor(mSetting.Signal.Channels(idx).LineColor)
			Next
		End Sub
#End Region

#End Region
	End Class
#End Region
End Namespace
