' Holds the click and change handlers for the trace screen's buttons, cursor check boxes, scroll
' bar and zoom controls. Their shared state is mState, which decides whether a click starts or
' stops work, along with mSetting, the channel counts mAnalogCount and mDigitalCount, and the
' mChannels list. A start or read request follows a fixed order: check the connection, compare the
' inverter with the setting, sync when they differ, check that a channel is enabled and the
' trigger is valid, reset the plots, start, and then move mState. Editing the setting or loading a
' CSV file is allowed only while idle, and may mark the project as needing a save.
Option Explicit On

Imports Jigfdt.Fdt100
Imports System.IO
Imports System.Resources
Imports Draviria.PDN.Parser.HspParser

Imports NationalInstruments.UI

Namespace Trace.Forms
Partial Public Class MainForm
    Inherits UserControl

#Region "Field"

    ' 状態

    ' ドライバを操作するクラス

    ' アナログチャネル　デジタルチャネル

    ' 設定

    ' Xの拡大幅

    ' Chartの選択されているY軸番号

#End Region

#Region "Method"

    ''' <summary>
    ''' One button both starts and stops the trace, chosen by mState. When idle, it validates and
    ''' syncs the setting, starts the trace and moves to STATE_TRACEPROC_CHECK_TRACESTATE. While
    ''' tracing, it stops and returns to STATE_IDLE. In any other state the click does nothing
    ''' beyond the connection check.
    ''' </summary>
    Private Sub ButtonStart2nd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonStart2nd.Click
        Dim res() As String
        Dim msg As String = String.Empty
        Dim cmpRes1 As EnumCompareResult  'VARIABLE　GSETIMD
        Dim cmpRes2 As EnumCompareResult
        Dim cmpSetting As Draviria.Inverter.Trace.Data.Setting
        Dim syncResultEnum As EnumSyncSettingResult
        Dim syncForm As SyncConfigMessage
        Dim StoreFrm As InvStoreForm
        Dim channelMsg As String
        Dim TriggerPointMsg As String

        ' Resource messages hold a title and a body separated by a semicolon: res(0) is the title
        ' and res(1) the body, and a literal \n in the body becomes a real line break. A
        ' disconnected click leaves mState unchanged.
        If Not mDataAccess.IsConnect Then
            res = My.Resources.Strings.TraceInverterDisconnect.Split(";"c)
            msg = res(1).Replace("\n", System.Environment.NewLine)
            MessageBox.Show(msg, res(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Check inverter setting
        Select Case mState
            Case STATE_IDLE
                ' トレース停止中 - Start button click

                If Not mSetting.isValid Then Exit Sub

                ' cmpSetting is cleared before each comparison, and whatever the comparison leaves
                ' in it is what SyncInverterSetting receives when the user picks the inverter's
                ' values.
                cmpSetting = Nothing

                ' インバータ,設定ファイルの比較
                If Not CompareInverterSetting(False, cmpSetting, cmpRes2, cmpRes1) Then Exit Sub

                ' Data not matched - Sync
                If cmpRes2 <> EnumCompareResult.Match Then
                    ' Show syncForm
                    syncResultEnum = EnumSyncSettingResult.Cancel
                    ' The sync dialog has three outcomes. Closing it without OK aborts the start.
                    ' An OK with a result of Cancel writes mSetting to the inverter. ApplyInverter
                    ' adopts the inverter's setting instead.
                    syncForm = New SyncConfigMessage()

                    ' Finally disposes the modal form even when Exit Sub leaves from inside the
                    ' Try.
                    Try
                        If syncForm.ShowDialog <> DialogResult.OK Then
                            Exit Sub
                        Else
                            syncResultEnum = syncForm.syncSettingResult
                        End If
                    Finally
                        If syncForm IsNot Nothing Then
                            syncForm.Dispose()
                        End If
                    End Try

                    ' The dialog was closed with OK, so Cancel here is the form's own choice, not
                    ' a dismissal. The PC-side setting wins and is written to the inverter, and a
                    ' failed write stops the start before anything is traced.
                    If syncResultEnum = EnumSyncSettingResult.Cancel Then
                        ' Write inverter
                        If Not mDataAccess.WriteSetting(mSetting) Then
                            res = My.Resources.Strings.TraceSettingError.Split(";"c)
                            MessageBox.Show(res(1), res(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If

                        res = My.Resources.Strings.TraceSyncSettingINVFinish.Split(";"c)
                        MessageBox.Show(res(1), res(0), MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ' confirm inverter store
                        If MessageBox.Show(My.Resources.Strings.SaveCheck, My.Resources.Strings.FuncMenuInvSave, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            ' The user asked to store the setting in the inverter. If the store
                            ' form reports failure, the start is abandoned. Finally disposes the
                            ' form on both paths.
                            StoreFrm = New InvStoreForm(mFdtInterfaceImpl, mInvokeId)
                            Try
                                StoreFrm.ShowDialog()
                                If StoreFrm.storedResult = False Then
                                    MessageBox.Show(My.Resources.Strings.ParamHSAccessFailMessage, My.Resources.Strings.FuncMenuInvSave, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                    Exit Sub
                                End If
                            Finally
                                StoreFrm.Dispose()
                            End Try
                        End If

                    ElseIf syncResultEnum = EnumSyncSettingResult.ApplyInverter Then
                        ' Get From Inverter
                        If Not Me.SyncInverterSetting(cmpSetting) Then
                            ' A failed adoption of the inverter's setting stops the start, and
                            ' mState stays STATE_IDLE.
                            Exit Sub
                        End If
                    End If

                End If

                ' This runs after any sync, so it sees the counts as they stand once a setting may
                ' have been written or adopted. Both counts zero means there is nothing to trace.
                If (mAnalogCount = 0) And (mDigitalCount = 0) Then
                    ' No analog channel - Warning
                    res = My.Resources.Strings.TraceEnabledChannelWarning.Split(";"c)
                    channelMsg = res(1).Replace("\n", System.Environment.NewLine)
                    MessageBox.Show(channelMsg, res(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' An invalid trigger position blocks the start, in the same way as an empty
                ' channel set.
                If Not mSetting.Trigger.isValid Then
                    res = My.Resources.Strings.TraceTriggerWarning.Split(";"c)
                    TriggerPointMsg = res(1).Replace("\n", System.Environment.NewLine)
                    MessageBox.Show(TriggerPointMsg, res(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' Reset Y Plot data
                RefreshPlotData()

                ' Start trace
                If Not StartTrace2nd() Then Exit Sub

                ' change state
                Call ChangeState(STATE_TRACEPROC_CHECK_TRACESTATE)

            ' A click while tracing stops the trace. If StopTrace2nd fails, mState stays as it is,
            ' so the next click tries to stop again.
            Case STATE_TRACEPROC_CHECK_TRACESTATE
                '
                If Not StopTrace2nd() Then Exit Sub

                ' change state
                Call ChangeState(STATE_IDLE)

        End Select

    End Sub

    ''' <summary>
    ''' Opens the setting dialog, but only while idle. The dialog's result is compared with mSetting
    ''' to give three results, and the graph is rebuilt only as far as the results demand. For
    ''' example, cmpRes3=UnMatch with cmpRes2 and cmpRes1 both Match adopts the new setting and
    ''' pushes parameters, skips the full rebuild and the range loop, runs UpdateGraphView and
    ''' UpdateChannelsDetail, and does not save.
    ''' </summary>
    Private Sub ButtonSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonSetting.Click

        Dim msg As String = String.Empty
        Dim cmpRes1 As EnumCompareResult
        Dim cmpRes2 As EnumCompareResult
        Dim cmpRes3 As EnumCompareResult
        Dim res() As String
        Dim setupName As String
        Dim chNum As Integer
        Dim index As Integer

        ' Editing is refused during a trace or a data read, because the handlers below replace
        ' mSetting and rebuild plots.
        If mState <> STATE_IDLE Then
            res = My.Resources.Strings.TraceSetWarning.Split(";"c)
            MessageBox.Show(res(1), res(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' Using disposes the dialog on every exit, including the early Exit Sub paths inside.
        Using settingForm As New SettingForm(mDataAccess, mSetting)
            If settingForm.ShowDialog = DialogResult.OK Then

                ' マルチ設定を取り込む
                Dim settingFormResult As Trace.Data.Setting = settingForm.GetSetting

                ' Compare setting
                If Not mSetting.CompareSetting(settingFormResult, cmpRes3, cmpRes2, cmpRes1, msg) Then
                    ' A failed comparison leaves mSetting untouched, because the adoption below
                    ' has not happened yet.
                    res = My.Resources.Strings.TraceSettingError.Split(";"c)
                    MessageBox.Show(res(1), res(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                ' The wait cursor is set only after the dialog and the comparison, so it covers
                ' just the slow apply and redraw steps.
                Cursor.Current = Cursors.WaitCursor

                ' Any exception inside is reported by the Catch. The Exit Sub paths still
                ' pass through Finally, so the wait cursor is always restored.
                Try

                    ' DataとSignalのチェック
                    If cmpRes3 = EnumCompareResult.UnMatch Or cmpRes2 = EnumCompareResult.UnMatch Or cmpRes1 = EnumCompareResult.UnMatch Then

                        ' mSetting is replaced before SetParameter runs. If SetParameter fails,
                        ' the new setting stays in place with the graph not yet updated.
                        mSetting = settingFormResult

                        ' Set parameter
                        If Not mSetting.SetParameter(msg) Then
                            setupName = My.Resources.Strings.SetParameterError
                            MessageBox.Show(setupName, My.Resources.Strings.TitleTraceSetting, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, setupName & " " & msg)
                            mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, setupName & " " & msg)
                            Exit Sub
                        End If

                        ' UpdateParam runs only after SetParameter succeeds, so the data access
                        ' layer picks up the parameters just set.
                        mDataAccess.UpdateParam()

                    End If

                    ' Both of the first two results differ, so the plots are cleared and the whole
                    ' graph is rebuilt from the new setting.
                    If cmpRes3 = EnumCompareResult.UnMatch And cmpRes2 = EnumCompareResult.UnMatch Then
                        '作成するチャンネル数分だけグラフ反映

                        Call RefreshPlotData()  'VAR GCAPTUR,XLASTPT,XLASTTRG

                        Call UpdateSetting()    'VAR GSHUKA,GDATUK,GDRKHI,GDRKLO,XLASTPT,XLASTTRG

                    ElseIf cmpRes1 = EnumCompareResult.UnMatch Then
                        ' Xのラベルを変更
                        Call UpdateGraphView()  'VAR GCHKTRG
                        ' Only the display limits differ. Each enabled channel is mapped to its
                        ' index in mChannels, and its range is reset only when YMax or YMin no
                        ' longer match the setting. For example, a channel whose MaxValue went
                        ' from 100 to 200 gets ResetRange, while an unchanged channel keeps its
                        ' current zoom.
                        For chNum = 0 To mSetting.Data.Channels.Count - 1
                            If mSetting.Data.Channels(chNum).Enabled Then
                                index = NumberToChannelIndex(chNum, Trace.Data.ChannelTypes.Analog)
                                ' Graphのy軸範囲調整
                                If (mChannels.Item(index).YMax <> mSetting.Data.Channels(chNum).MaxValue) _
                                 Or (mChannels.Item(index).YMin <> mSetting.Data.Channels(chNum).MinValue) Then

                                    Call ResetRange(chNum, Trace.Data.ChannelTypes.Analog)

                                End If

                            End If
                        Next

                        ' The X time labels are refreshed after the per-channel range resets.
                        Call UpdateXAxisTime()  'VAR GCHKXPO

                        ' Channel details are redrawn last, so they show the ranges just applied.
                        Call UpdateChannelsDetail() ''VAR GCHKTRG

                    Else

                        ' Results that are neither both Match nor caught by the branches above
                        ' still get a graph view and detail refresh.
                        If Not (cmpRes3 = EnumCompareResult.Match And cmpRes2 = EnumCompareResult.Match) Then
                            Call UpdateGraphView()        'VAR GCHKTRG
                            Call UpdateChannelsDetail()  'VAR GCHKTRG
                        End If

                    End If

                    ' This only enables Start when a channel exists; it never disables it here.
                    If mAnalogCount > 0 Or mDigitalCount > 0 Then
                        ButtonStart.Enabled = True
                    End If


                    ' Changes to the second or third result are written into the project's graph
                    ' settings and flag the project for saving. A change to cmpRes3 alone is not
                    ' persisted here.
                    If cmpRes2 = EnumCompareResult.UnMatch Or cmpRes1 = EnumCompareResult.UnMatch Then

                        ' 設定ファイルに反映
                        SaveGraphSettings(mSetting, mFdtInterfaceImpl.GraphSettings)
                        mFdtInterfaceImpl.RequiresSave = True               ' the project have been changed
                    End If

                Catch ex As Exception
                    ' Any exception in the apply or redraw is shown, logged with its full text and
                    ' raised as a DTM error message. Finally still restores the cursor.
                    res = My.Resources.Strings.TraceSettingError.Split(";"c)
                    MessageBox.Show(res(1), res(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SharedResource.trace.TraceEvent(TraceEventType.Error, 0, res(1) & " " & ex.ToString())
                    mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, res(1) & " " & ex.Message)
                Finally
                    Cursor.Current = Cursors.Default
                End Try
            End If
        End Using

    End Sub

    ''' <summary>
    ''' One button both starts and stops reading stored data from the inverter. When idle, it
    ''' compares and optionally syncs the setting, then starts the read and moves to
    ''' STATE_DATAREAD_WAIT_FIRST. In either read state, it stops and returns to STATE_IDLE.
    ''' </summary>
    Private Sub ButtonReadData_Click(sender As System.Object, e As System.EventArgs) Handles ButtonReadData.Click
        Dim msg As String = String.Empty
        Dim cmpRes1 As EnumCompareResult
        Dim cmpRes2 As EnumCompareResult
        Dim res() As String
        Dim cmpSetting As Draviria.Inverter.Trace.Data.Setting
        Dim index As Integer
        Dim chNum As Integer
        Dim DataMsg As String
        Dim TriggerPointMsg As String

        ' Connect?
        If Not mDataAccess.IsConnect Then
            res = My.Resources.Strings.TraceInverterDisconnect.Split(";"c)
            msg = res(1).Replace("\n", System.Environment.NewLine)
            MessageBox.Show(msg, res(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' The comparison passes True, unlike the trace start, which passes False.
        If mState = STATE_IDLE Then
        cmpSetting = Nothing
        If Not CompareInverterSetting(True, cmpSetting, cmpRes2, cmpRes1) Then
            Exit Sub
        End If

        ' Any mismatch must be accepted with OK before the inverter's setting is adopted. Cancel
        ' ends the click with nothing read.
        If cmpRes2 <> EnumCompareResult.Match Then
            res = My.Resources.Strings.TraceReadDataQuestion.Split(";"c)
            msg = res(1).Replace("\n", System.Environment.NewLine)

            If MessageBox.Show(msg, res(0), MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> DialogResult.OK Then
                Exit Sub
            End If

            ' Load inverter setting
            If Not SyncInverterSetting(cmpSetting) Then Exit Sub
        End If
        End If

        ' The connection check runs before the state is looked at. The comparison and any sync
        ' above run only while stopped, so a click meant to stop a running read goes straight to
        ' the stop.
        Select Case mState

            ' The read is started before the plots are reset, which is the reverse of the trace
            ' start, so a failed StartReadData leaves the old plot data on screen.
            Case STATE_IDLE

                ' ReadData button Click
                ' トレース停止中

                ' 現在の設定で問題がないかを確認する
                If (mAnalogCount = 0) And (mDigitalCount = 0) Then
                    ' No analog channel - Warning
                    res = My.Resources.Strings.TraceEnabledChannelWarning.Split(";"c)
                    DataMsg = res(1).Replace("\n", System.Environment.NewLine)
                    MessageBox.Show(DataMsg, res(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                If Not mSetting.Trigger.isValid Then
                    ' Trigger Position is invalid - Warning
                    res = My.Resources.Strings.TraceTriggerWarning.Split(";"c)
                    TriggerPointMsg = res(1).Replace("\n", System.Environment.NewLine)
                    MessageBox.Show(TriggerPointMsg, res(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If

                ' Start read data from inverter
                If Not StartReadData() Then Exit Sub

                ' Reset Y Plot data
                RefreshPlotData()

                ' Y軸変換
                For chNum = 0 To mSetting.Data.Channels.Count - 1
                    If mSetting.Data.Channels(chNum).Enabled Then
                        ' The index comes from the setting's channel number, but ResetRange gets
                        ' the Number and ChannelType stored on the mapped channel object.
                        index = NumberToChannelIndex(chNum, Trace.Data.ChannelTypes.Analog)
                        Call ResetRange(mChannels.Item(index).Number, mChannels.Item(index).ChannelType)
                    End If
                Next

                ' change state
                Call ChangeState(STATE_DATAREAD_WAIT_FIRST)

            ' A click in either read state stops the read. If StopReadData fails, the state is
            ' kept, so the user can click again.
            Case STATE_DATAREAD_WAIT_FIRST, STATE_DATAREAD_GETTING_DATA

                ' ReadData中に押されたBtn_ReadData　停止

                ' Stop read data from inverter
                If Not StopReadData() Then Exit Sub

                ' change state
                Call ChangeState(STATE_IDLE)

        End Select

    End Sub

    ''' <summary>
    ''' Reads the inverter's setting and adopts it on request. A full match only shows an
    ''' information message. A mismatch asks for confirmation, syncs, and then sets the Start button
    ''' from the resulting channel counts.
    ''' </summary>
    Private Sub ButtonReadSetting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonReadSetting.Click

        Dim msg As String = String.Empty
        Dim cmpRes1 As EnumCompareResult
        Dim cmpRes2 As EnumCompareResult
        Dim res() As String
        Dim cmpSetting As Draviria.Inverter.Trace.Data.Setting

        If Not mDataAccess.IsConnect Then
            res = My.Resources.Strings.TraceInverterDisconnect.Split(";"c)
            msg = res(1).Replace("\n", System.Environment.NewLine)
            MessageBox.Show(msg, res(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' インバータ,設定ファイルの比較
        cmpSetting = Nothing
        ' The comparison and all messages come from CompareInverterSetting; a False return ends
        ' the click without further messages here.
        If Not CompareInverterSetting(True, cmpSetting, cmpRes2, cmpRes1) Then
            Exit Sub
        End If

        ' 設定比較結果
        If cmpRes2 = EnumCompareResult.Match Then
            res = My.Resources.Strings.TraceReadSettingMatch.Split(";"c)
            MessageBox.Show(res(1), res(0), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub  '処理終了
        End If

        ' 設定が一致しない場合
        res = My.Resources.Strings.TraceReadSettingQuestion.Split(";"c)
        ' Unlike other messages in this file, this body is shown without converting \n into line
        ' breaks.
        msg = res(1)

        ' 設定の読み込みを行うか確認
        If MessageBox.Show(msg, res(0), MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) <> DialogResult.OK Then
            Exit Sub
        End If

        ' Start is re-evaluated only after a successful sync, so a failed or cancelled sync leaves
        ' the button as it was.
        If Not SyncInverterSetting(cmpSetting) Then Exit Sub

        ' Start is enabled when at least one analog or digital channel exists, and disabled
        ' otherwise. Example: 0 analog and 2 digital channels enables it.
        If mAnalogCount > 0 Or mDigitalCount > 0 Then
            ButtonStart.Enabled = True
        Else
            ButtonStart.Enabled = False
        End If

    End Sub

    ''' <summary>
    ''' Appends one UnmatchSetting for each data channel that targets a parameter missing from the
    ''' common source table. It returns False only when the list is Nothing, and True otherwise,
    ''' even when nothing was added. Channel index i also indexes SectChAnalogUnit, so that
    ''' collection must hold at least DataCount entries.
    ''' </summary>
    Private Function CheckUnmatchDataSetting(ByVal dataSetting As Trace.Data.DataSetting, ByVal unmatchSettingList As List(Of UnmatchSetting)) As Boolean
        Dim index As Integer
        Dim channel As Trace.Data.DataSettingChannel

        If unmatchSettingList Is Nothing Then Return False

        ' Each channel
        For index = 0 To dataSetting.DataCount - 1

            ' A fresh lookup result is made for each channel, so an Identifier from an earlier
            ' channel cannot carry over.
            Dim targetInfo As New INVInfoClass.ParamInfoTbl
            channel = dataSetting.Channels(index)

            If channel.Target = Trace.Data.DataTarget.Parameter Then
                Dim result As InvTraceInfoClass.Key_RegnameValue = Nothing

                ' Common param
                If mFdtInterfaceImpl.InvTraceInfo.SectChAnalogCommon.Value_SourceA.TryGetValue(channel.Parameter, result) Then
                    ' A parameter found among the common analog sources is accepted, and no entry
                    ' is added.
                    Continue For
                End If

                ' The register lookup is used only to give the entry a readable Value. When it has
                ' no Identifier, the raw parameter number is used instead.
                targetInfo = mDataAccess.mEditingInfo.GetRegToParam(channel.Parameter)

                'Not Common Param
                Dim anaUnitForChIndex As InvTraceInfoClass.Section_ChAnalogUnit = mFdtInterfaceImpl.InvTraceInfo.SectChAnalogUnit.Item(index)

                With unmatchSettingList
                    Dim item As UnmatchSetting
                    item.SetType = Trace.Data.SettingType.DataSetting
                    item.SetName = String.Format(My.Resources.Strings.TraceData, index)
                    item.Channel = index
                    item.ParamId = anaUnitForChIndex.RegName_SourceA.regname
                    If targetInfo.Identifier IsNot Nothing Then
                        item.Value = targetInfo.Identifier
                    Else
                        item.Value = CStr(channel.Parameter)
                    End If
                    .Add(item)
                End With

            End If
        Next

        Return True
    End Function 'CheckUnmatchDataSetting

    ''' <summary>
    ''' Appends one UnmatchSetting for each signal channel whose terminal is not among the values of
    ''' its input or output register parameter. Channels whose GetParam fails, or whose IO is
    ''' neither Input nor Output, are skipped. It returns False only when the list is Nothing.
    ''' </summary>
    Private Function CheckUnmatchSignalSetting(ByVal signalSetting As Trace.Data.SignalSetting, ByVal unmatchSettingList As List(Of UnmatchSetting)) As Boolean
        Dim index As Integer
        Dim channel As Trace.Data.SignalSettingChannel
        Dim set_sig As InvTraceInfoClass.Section_ChDigitalUnit
        Dim param As New INVInfoClass.ParamInfoTbl
        If unmatchSettingList Is Nothing Then Return False

        ' Each each channel
        For index = 0 To signalSetting.SignalCount - 1

            Dim item As UnmatchSetting

            set_sig = mFdtInterfaceImpl.InvTraceInfo.SectChDigitalUnit.Item(index)
            channel = signalSetting.Channels(index)
            ' param is replaced for each channel, so a failed GetParam cannot leave the previous
            ' channel's value list in use.
            param = New INVInfoClass.ParamInfoTbl()
            If channel.IO = Trace.Data.IOType.Input Then

                If mDataAccess.GetParam(set_sig.RegName_SourceD_Input.regname, param) Then

                    ' GetValueIndex returning -1 means the terminal is not an allowed value. For
                    ' example, terminal 5 on a register that does not list 5 is added with Value
                    ' "5".
                    If param.GetValueIndex(CType(channel.Terminal, Integer)) = -1 Then
                        item.SetType = Trace.Data.SettingType.SignalSetting
                        item.Channel = index
                        item.SetName = String.Format(My.Resources.Strings.TraceSignal, item.Channel)
                        item.ParamId = set_sig.RegName_SourceD_Input.regname
                        item.Value = CStr(channel.Terminal)
                        unmatchSettingList.Add(item)
                    End If

                End If


            ElseIf channel.IO = Trace.Data.IOType.Output Then
                ' Output channels go through the same check, but against the output register for
                ' this channel index.
                If mDataAccess.GetParam(set_sig.RegName_SourceD_Output.regname, param) Then

                    If param.GetValueIndex(CType(channel.Terminal, Integer)) = -1 Then
                        item.SetType = Trace.Data.SettingType.SignalSetting
                        item.SetName = String.Format(My.Resources.Strings.TraceSignal, index)
                        item.Channel = index
                        item.ParamId = set_sig.RegName_SourceD_Output.regname
                        item.Value = CStr(channel.Terminal)
                        unmatchSettingList.Add(item)
                    End If
                End If
            End If

        Next

        Return True
    End Function

    ''' <summary>
    ''' Shows or hides the first horizontal cursor, then recomputes the cursor readouts so they
    ''' match its visibility.
    ''' </summary>
    Private Sub CheckBoxHCur1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxHCur1.CheckedChanged
        HCursor1.Visible = CheckBoxHCur1.Checked
        UpdateHCursorValue()
    End Sub

    ''' <summary>
    ''' Same as the first horizontal cursor, but for the second.
    ''' </summary>
    Private Sub CheckBoxHCur2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxHCur2.CheckedChanged
        HCursor2.Visible = CheckBoxHCur2.Checked
        UpdateHCursorValue()
    End Sub

    ''' <summary>
    ''' The vertical cursor flag is copied onto every channel before the shared cursor is shown or
    ''' hidden, then the readouts are refreshed. mIsVCursorDirty marks that vertical cursor data has
    ''' changed.
    ''' </summary>
    Private Sub CheckBoxVCur1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxVCur1.CheckedChanged
        Dim index As Integer
        For index = 0 To mChannels.Count - 1
            mChannels.Item(index).IsVCursor1 = CheckBoxVCur1.Checked
            mChannels.Item(index).VCursorPos1 = mChannels.Item(index).VCursorPos1
        Next
        VCursor1.Visible = CheckBoxVCur1.Checked
        UpdateVCursorValue()
        mIsVCursorDirty = True  'VAR GCHKVCUR
    End Sub

    ''' <summary>
    ''' Mirrors the first vertical cursor handler for the second cursor.
    ''' </summary>
    Private Sub CheckBoxVCur2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxVCur2.CheckedChanged
        Dim index As Integer
        For index = 0 To mChannels.Count - 1
            mChannels.Item(index).IsVCursor2 = CheckBoxVCur2.Checked
            mChannels.Item(index).VCursorPos2 = mChannels.Item(index).VCursorPos2
        Next
        VCursor2.Visible = CheckBoxVCur2.Checked
        UpdateVCursorValue()
        mIsVCursorDirty = True  'VAR GCHKVCUR
    End Sub

    ''' <summary>
    ''' The trigger cursor is shown only when a trigger point exists and the box is checked. Without
    ''' a trigger point it stays hidden even when checked.
    ''' </summary>
    Private Sub CheckBoxTrigger_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxTrigger.CheckedChanged
        If mIsSetTriggerPoint Then
            TriggerPointCursor.Visible = CheckBoxTrigger.Checked
        Else
            TriggerPointCursor.Visible = False
        End If
        UpdateTriggerPointValue()
    End Sub

    ''' <summary>
    ''' Scrolling shows a window of width Timespan that starts at the new scroll value, clipped to
    ''' the first and last X values of the first plot. This presumes the X data is in ascending
    ''' order. For example, NewValue 90, Timespan 20 and X data from 0 to 100 give the range 90 to
    ''' 100. With no plot or no data, the window is not clipped.
    ''' </summary>
    Private Sub HScrollBarGraph_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBarGraph.Scroll

        ' An unchanged position skips the axis update and the relabelling.
        If e.NewValue = e.OldValue Then Exit Sub

        Dim minRange As Double = e.NewValue
        Dim maxRange As Double = e.NewValue + Timespan

        ' グラフから外に出ないようにする
        ' 最初の座標と最後の座標
        If (Graph.Plots.Count > 0) AndAlso (CType(Graph.Plots(0), XYPlot).GetXData.Length > 0) Then
            Dim xData() As Double = CType(Graph.Plots(0), XYPlot).GetXData
            Dim minXData As Double = xData(0)
            Dim maxXData As Double = xData(xData.Length - 1)

            minRange = Math.Max(minRange, minXData)
            maxRange = Math.Min(maxRange, maxXData)
        End If

        Graph.XAxes(0).Range = New Range(minRange, maxRange)

        UpdateXAxisTime()

    End Sub

    ''' <summary>
    ''' Restores the selected channel's default Y axis, then copies its zoom and position back into
    ''' the controls. Assigning these controls can raise their change handlers, which write the
    ''' values back to the channel.
    ''' </summary>
    Private Sub ButtonShowDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonShowDefault.Click

        ' Check index valid
        Dim index As Integer = ComboBoxSelectedY.SelectedIndex
        ' The combo box index is also the index into mChannels, so an empty selection (-1) or a
        ' stale index is ignored.
        If index < 0 Or index >= mChannels.Count Then
            Exit Sub
        End If

        mChannels.Item(index).DefaultYAxis()

        ComboBoxZoomAxisY.SelectedValue = mChannels.Item(index).YZoom
        UpDownPosAxisY.Value = CDec(mChannels.Item(index).YPos)

    End Sub

    ''' <summary>
    ''' The combo value is a magnification, and the stored X zoom is its reciprocal. For example, 4
    ''' gives 0.25. A value of 0, which includes CDbl of an empty selection, falls back to 1.
    ''' </summary>
    Private Sub ComboBoxZoomAxisX_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxZoomAxisX.SelectedIndexChanged

        Dim zoom As Double = CDbl(ComboBoxZoomAxisX.SelectedValue)

        If zoom = 0 Then
            zoom = 1
        Else
            zoom = 1 / zoom
        End If

        ' mXZoom is stored before the axis range is changed, and the time labels are refreshed
        ' after it.
        mXZoom = zoom

        ChangeXAxisRange(zoom)

        UpdateXAxisTime()

    End Sub

    ''' <summary>
    ''' A zoom of 0, including an empty selection, is ignored. zoomChange is the ratio of new to old
    ''' zoom, and a non-zero position is scaled by it and clamped to the up-down limits. For
    ''' example, a zoom going from 2 to 4 with position 10 gives 20. Setting the up-down value then
    ''' resets the range through its own handler.
    ''' </summary>
    Private Sub ComboBoxZoomAxisY_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxZoomAxisY.SelectedIndexChanged

        Dim zoom As Double = CDbl(ComboBoxZoomAxisY.SelectedValue)
        If zoom = 0 Then Exit Sub

        ' Check index valid
        Dim index As Integer = ComboBoxSelectedY.SelectedIndex
        If index < 0 Or index >= mChannels.Count Then
            Exit Sub
        End If

        Dim zoomChange As Double = zoom / mChannels.Item(index).YZoom
        mChannels.Item(index).YZoom = zoom

        If mChannels.Item(index).YPos <> 0 Then
            Dim value As Double = CDbl(UpDownPosAxisY.Value) * zoomChange
            If value > CDbl(UpDownPosAxisY.Maximum) Then
                UpDownPosAxisY.Value = UpDownPosAxisY.Maximum
            ElseIf value < CDbl(UpDownPosAxisY.Minimum) Then
                UpDownPosAxisY.Value = UpDownPosAxisY.Minimum
            Else
                UpDownPosAxisY.Value = CDec(value)
            End If
        Else
            ' A zero position stays zero when scaled, so the up-down value would not change and
            ' its handler would not fire. The range is therefore reset directly.
            ResetRange(mChannels.Item(index).Number, mChannels.Item(index).ChannelType)

        End If

    End Sub

    ''' <summary>
    ''' Makes the chosen channel the current one. Only its Y axis is shown, both horizontal cursors
    ''' are moved onto its plot at its stored positions, and the zoom and position controls are
    ''' loaded from it.
    ''' </summary>
    Private Sub ComboBoxSelectedY_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSelectedY.SelectedIndexChanged

        Dim index As Integer = ComboBoxSelectedY.SelectedIndex

        If index < 0 Or index >= mChannels.Count Then
            Exit Sub
        End If

        ' mSelectedIndex is stored before UpdateSelectedChannel runs.
        mSelectedIndex = index
        UpdateSelectedChannel()

        ' すべてのYAxisの非表示
        HideYAxis()

        ' Show YAxis of selected
        mChannels.Item(index).YAxis.Visible = True

        ' HCursorのプロット先を更新
        HCursor1.Plot = mChannels.Item(index).GraphPlot
        ' Both horizontal cursors follow the selected plot, so their readouts always refer to the
        ' visible axis.
        HCursor2.Plot = mChannels.Item(index).GraphPlot
        HCursor1.YPosition = mChannels.Item(index).HCursorPos1
        HCursor2.YPosition = mChannels.Item(index).HCursorPos2

        ' Loading the zoom and position may raise their change handlers, which act on the index
        ' that has just been selected.
        ComboBoxZoomAxisY.SelectedValue = mChannels.Item(index).YZoom
        UpDownPosAxisY.Value = CDec(mChannels.Item(index).YPos)

        UpdateHCursorValue()

    End Sub

    ''' <summary>
    ''' Stores the up-down position on the selected channel and redraws its range. The zoom handler
    ''' also reaches this handler when it sets the up-down value.
    ''' </summary>
    Private Sub UpDownPosAxisY_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UpDownPosAxisY.ValueChanged

        Dim value As Double = CDbl(UpDownPosAxisY.Value)

        ' Check index valid
        Dim index As Integer = ComboBoxSelectedY.SelectedIndex
        If index < 0 Or index >= mChannels.Count Then
            Exit Sub
        End If

        mChannels.Item(index).YPos = value

        ' Resetting graph
        ResetRange(mChannels.Item(index).Number, mChannels.Item(index).ChannelType)

    End Sub

    ''' <summary>
    ''' Loads a CSV trace file, but only while idle. The file is imported into mSetting and the data
    ''' tables, the setting is applied to the inverter parameters and the graph, the rows are
    ''' plotted, and then the setting is compared with the one held before the load to decide
    ''' whether graph settings must be saved.
    ''' </summary>
    Private Sub ButtonLoadFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonLoadFile.Click
        Dim settingForm As Trace.Data.Setting
        Dim cmpRes1 As EnumCompareResult
        Dim cmpRes2 As EnumCompareResult
        Dim cmpRes3 As EnumCompareResult
        Dim result As DialogResult
        Dim message As String = String.Empty
        Dim res() As String

        Dim plotData As Dictionary(Of Integer, Double())
        Dim extData As Dictionary(Of Integer, Double())

        ' 機能無効、もしくは停止中
        If mState <> STATE_IDLE Then
            res = My.Resources.Strings.TraceFlieLoadWarning.Split(";"c)
            MessageBox.Show(res(1), res(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        ' This setting is built from mSetting before the file is read. It is compared with
        ' mSetting after the import.
        settingForm = New Trace.Data.Setting(mDataAccess, mSetting)
        plotData = New Dictionary(Of Integer, Double())
        extData = New Dictionary(Of Integer, Double())
        ' result is preset to OK and then overwritten by the dialog, so only an explicit Cancel
        ' skips the load steps below.
        result = DialogResult.OK

        Using fileDialog As New OpenFileDialog
            fileDialog.Filter = "csv File(*.csv)|*.csv|All File(*.*)|*.*"
            result = fileDialog.ShowDialog
            Dim readResult As Boolean

            If result = DialogResult.OK Then

                ' ファイルの読み込み
                Dim tracefile As New TraceFile(mFdtInterfaceImpl, mDataAccess)
                ' The import writes into mSetting itself, so a successful read has already changed
                ' the current setting before anything below runs.
                readResult = tracefile.ImportTraceFile(fileDialog.FileName, mSetting, plotData, extData, message)

                ' A failed import is shown, logged and raised as a DTM error. Using still disposes
                ' the dialog on this Exit Sub.
                If readResult = False Then
                    ' 読み込み不可

                    Dim errorMsg As String = String.Format(My.Resources.Strings.FileReadUnmatchError, My.Resources.Strings.TraceDataName)
                    MessageBox.Show(errorMsg, My.Resources.Strings.TraceFileLoadErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SharedResource.trace.TraceEvent(TraceEventType.Error, 0, errorMsg & " " & message)
                    mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, errorMsg & " " & message)
                    Exit Sub
                End If

            End If
        End Using

        ' Cancel in the file dialog ends the click with nothing changed.
        If result = DialogResult.Cancel Then
            Exit Sub
        End If

        ' Update Member variable

        mSamplingInterval = mSetting.Sampling.Interval
        ' The member counts are taken from the imported setting before the graph is rebuilt, so
        ' later checks see the file's channel layout.
        mAnalogCount = CInt(mSetting.Data.DataCount)
        mDigitalCount = CInt(mSetting.Signal.SignalCount)

        ' The wait cursor covers the rebuild. Finally restores it on success, on failure and on
        ' Exit Sub.
        Cursor.Current = Cursors.WaitCursor

        Try

            ' Update Field.
            ' # Set Graph value and Button,CheckBox Enabled property.

            Call UpdateSetting()    ' VAR, GSHUKA, GDATUK, GDRKHI, GDRKLO, XLASTPT, XLASTTRG

            ' set parameter
            If Not mSetting.SetParameter(message) Then
                'if fail - show error, write log, exit sub.
                Dim setupName As String = My.Resources.Strings.SetParameterError
                ' A parameter failure leaves the graph already rebuilt from the file's setting,
                ' but nothing plotted.
                MessageBox.Show(setupName, My.Resources.Strings.TitleTraceSetting, MessageBoxButtons.OK, MessageBoxIcon.Error)
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, setupName & " " & message)
                mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, setupName & " " & message)
                Exit Sub
            End If

            ' The data access layer is refreshed only after the parameters are set.
            mDataAccess.UpdateParam()

            ' Set Plot
            If extData.Count > 0 Then

                ' Each channel takes one column from every row. For example, with 3 channels and
                ' 100 rows, channel 0 is plotted from value 0 of rows 0 to 99.
                For index As Integer = 0 To mChannels.Count - 1

                    For j As Integer = 0 To extData.Count - 1

                        Dim plotValue As Double

                        ' extData.Item(j) is a key lookup, so rows must be keyed 0 to Count-1, and
                        ' each row must hold at least mChannels.Count values. A missing key or a
                        ' short row throws, and the Catch below reports the error and ends the
                        ' load.
                        plotValue = extData.Item(j)(index)
                        Call mChannels.Item(index).Plot(plotValue)

                    Next
                Next
            End If

            ' Update scroll bar and Time stamp on Hscroll.
            UpdateScrollbar()

            ' The trigger point, the computed Y values and the cursor ranges are set up after all
            ' points are plotted, so they work on the loaded data.
            SetTriggerPoint()
            UpdateCalcY()

            ' カーソル範囲の再設定
            UpdateY12Plot()

            ' The vertical cursor data is marked changed, because the plots under the cursors were
            ' replaced.
            mIsVCursorDirty = True

            ' Setting file compare
            If mSetting.CompareSetting(settingForm, cmpRes3, cmpRes2, cmpRes1, message) Then

                ' Only the second and third comparison results trigger saving the graph settings
                ' and flagging the project, which is the same rule the setting dialog uses.
                If cmpRes2 = EnumCompareResult.UnMatch Or cmpRes1 = EnumCompareResult.UnMatch Then
                    '' save graphSetting -> file
                    SaveGraphSettings(mSetting, mFdtInterfaceImpl.GraphSettings)

                    mFdtInterfaceImpl.RequiresSave = True               ' the project have been changed

                End If
            End If

        Catch ex As Exception
            ' Any failure after the import disables Start and ends the load without the final
            ' button update.
            Dim errorMsg As String = String.Format(My.Resources.Strings.FileReadUnmatchError, My.Resources.Strings.TraceDataName)
            MessageBox.Show(errorMsg, My.Resources.Strings.TraceFileLoadErrorTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, errorMsg & " " & ex.Message)
            mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, errorMsg & " " & ex.Message)
            ButtonStart.Enabled = False
            Exit Sub
        Finally
            Cursor.Current = Cursors.Default
        End Try

        ' Start follows the channel counts read from the file: enabled when any channel exists,
        ' disabled otherwise.
        If mAnalogCount > 0 Or mDigitalCount > 0 Then
            ButtonStart.Enabled = True
        Else
            ButtonStart.Enabled = False
        End If

    End Sub

#End Region


End Class
End Namespace
