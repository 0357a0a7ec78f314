' Drives a parameter download as a small state machine in a modal-style progress dialog, advanced
' by a 50 ms timer rather than a worker thread. DataConvStatus on the shared DataConverter holds
' the state: 1 checks readiness, 2 and 3 prepare the progress bar, 4 sends one list entry per
' tick, 5 shows the result, and 0 waits for the user to close. The Cancel button only raises
' CancelFlag, and the timer handler acts on it on the next tick. Entries whose send fails are
' collected by ParameterID and summarised at the end.
Imports Jigfdt.Fdt100

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ProgressDialog
    ''' <summary>
    ''' Taken from the container at construction.
    ''' </summary>
    Private iDtmEvents As IDtmEvents

    ''' <summary>
    ''' Index of the next mDownloadList entry to send in state 4; it also serves as the progress bar
    ''' value, so it must stay between 0 and Maximum.
    ''' </summary>
    Dim mDldtcnt As Integer
    Dim mDataConverter As DataConverter = Nothing
    Dim mCommunication As DtmCommunication = Nothing
    ''' <summary>
    ''' Set while a tick is being handled, so that a tick arriving during that work returns at once
    ''' instead of running the state machine twice.
    ''' </summary>
    Private mProgressTimerFlag As Boolean
    ''' <summary>
    ''' ParameterIDs whose send still failed after retries, shown in state 5.
    ''' </summary>
    Private mErrorList As List(Of String) = Nothing

    Public Sub New(ByVal dtcnv As DataConverter, ByVal comm As DtmCommunication, ByVal impl As FdtInterfaceImpl)

        mFdtInterfaceImpl = impl

        mDataConverter = dtcnv
        mCommunication = comm
        ' This call is required by the Windows Form Designer.
        iDtmEvents = mFdtInterfaceImpl.FdtContainer
        mErrorList = New List(Of String)
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub ProgressDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' プログレスバーを設定する
        Me.ProgressBar1.Minimum = 0
        Me.ProgressBar1.Maximum = mDataConverter.mDownloadList.Count
        ' Starting in state 1 makes the first tick run the readiness check; the bar stays hidden
        ' until state 3 sets its real range.
        mDataConverter.DataConvStatus = 1

        Me.ProgressBar1.Visible = False
        mProgressTimerFlag = False
        Me.progressTimer.Interval = 50
        Me.progressTimer.Enabled = True

    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        ' Only a request: the timer handler reads and clears the flag, so cancelling never
        ' interrupts a send in progress.
        mDataConverter.CancelFlag = True
    End Sub

    Private Sub progressTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles progressTimer.Tick

        ' Re-entry guard; a skipped tick loses nothing because the state is left unchanged.
        If (mProgressTimerFlag = True) Then
            Return
        End If
        SyncLock progressTimer
            mProgressTimerFlag = True
        End SyncLock

        ' A cancel in any active state jumps to 0. In state 0 the flag is left set, so pressing
        ' the button again (now labelled as an end button) closes the dialog in Case 0.
        If (mDataConverter.CancelFlag = True) AndAlso (mDataConverter.DataConvStatus <> 0) Then
            mDataConverter.CancelFlag = False
            ProgressBar1.Visible = False
            Me.messageStr.Text = My.Resources.Strings.DownloadBreak
            Me.CancelBtn.Text = My.Resources.Strings.StrEnd
            mDataConverter.DataConvStatus = 0
        End If
        Try
            Select Case mDataConverter.DataConvStatus
                Case 0
                    If mDataConverter.CancelFlag = True Then
                        progressTimer.Stop()
                        Me.Close()
                        Exit Select
                    End If
                Case 1
                    Dim retReady As Boolean
                    retReady = mDataConverter.DataConverter_Ready()
                    If retReady = True Then
                        Me.messageStr.Text = My.Resources.Strings.DownloadStart
                        Me.CancelBtn.Text = My.Resources.Strings.StrBreak
                        mDataConverter.DataConvStatus = 2
                    Else
                        If (mCommunication.Online = True) Then
                            Me.messageStr.Text = My.Resources.Strings.DownloadError
                        Else
                            Me.messageStr.Text = My.Resources.Strings.DownloadError & vbCr _
                                & My.Resources.Strings.DownloadOffline
                        End If
                        Me.CancelBtn.Text = My.Resources.Strings.StrEnd
                        mDataConverter.DataConvStatus = 0
                    End If
                ' State 2 only defers the setup to the next tick.
                Case 2
                    mDataConverter.DataConvStatus = 3
                Case 3

                    '処理前に再度ダウンロードリストのカウント、初期処理を行う
                    Me.ProgressBar1.Minimum = 0
                    ' Matching Maximum to the current list size keeps ProgressBar1.Value =
                    ' mDldtcnt in range in state 4.
                    Me.ProgressBar1.Maximum = mDataConverter.mDownloadList.Count
                    Me.ProgressBar1.Visible = True
                    mDldtcnt = 0
                    Me.messageStr.Text = My.Resources.Strings.Downloading
                    mDataConverter.DataConvStatus = 4

                Case 4
                    ' An empty list goes straight to state 5 and reports a normal end.
                    If mDldtcnt >= mDataConverter.mDownloadList.Count Then
                        '全ての経過時間を経過していたら終了。
                        mDataConverter.DataConvStatus = 5
                    Else
                        '処理
                        Dim retPut As Boolean
                        ' Counts attempts: with index 1, 2 and 3 the loop makes at most three
                        ' sends. For example, three failures while online end with index 4 and
                        ' retPut False. Going offline stops after the current attempt.
                        Dim index As Integer = 1
                        Do
                            If mDataConverter.CancelFlag = True Then
                                'キャンセルされていた（されている）
                                'キャンセル処理のために飛ぶ
                                mDataConverter.CancelFlag = False
                                ProgressBar1.Visible = False
                                Me.messageStr.Text = My.Resources.Strings.DownloadBreak
                                Me.CancelBtn.Text = My.Resources.Strings.StrEnd
                                mDataConverter.DataConvStatus = 0
                                ' Leaves mDldtcnt unchanged, so the entry being handled is neither
                                ' counted nor recorded as an error.
                                Exit Select
                            End If

                            ' If converting setVal throws, the Catch below ends the whole download
                            ' rather than just this entry.
                            retPut = mCommunication.CommandRun(BasicCommunication.Commands.SetData, mDataConverter.mDownloadList(mDldtcnt).ParameterID, Convert.ToDouble(mDataConverter.mDownloadList(mDldtcnt).setVal))

                            If (retPut = True) Then
                                Exit Do

                            End If
                            '異常終了にする前に丁度３回リトライする
                            'その際オフラインK21で発生する事態からは、オフラインなら直ちに抜けること
                            If (mCommunication.Online = False) Then Exit Do
                            index += 1
                        Loop While (index <= 3)

                        ' Success and failure both advance by one entry, so a failed parameter
                        ' never blocks the rest of the list.
                        If (retPut = False) Then
                            '異常終了した。
                            mErrorList.Add(mDataConverter.mDownloadList(mDldtcnt).ParameterID)
                            mDldtcnt = mDldtcnt + 1
                            Me.ProgressBar1.Value = mDldtcnt
                        Else
                            mDldtcnt = mDldtcnt + 1
                            Me.ProgressBar1.Value = mDldtcnt
                        End If
                    End If
                Case 5
                    ProgressBar1.Visible = False
                    If 0 < mErrorList.Count Then
                        '異常終了した。
                        Dim errorMessage As String
                        errorMessage = String.Format(My.Resources.Strings.DownloadErrorInfo, _
                                                        mErrorList.Count)
                        errorMessage &= vbCr
                        '異常なパラメータが6個以下の時は最大で6個表示し、
                        '7個以上の時は6個表示してあと.....、と表示をする。
                        Dim stindex As Integer
                        ' Indices 0 to 5 are listed; at index 6 an ellipsis is added and the loop
                        ' stops. For example, 9 errors show six IDs and ".....", while the header
                        ' still reports 9.
                        For stindex = 0 To mErrorList.Count - 1
                            If (stindex > 5) Then
                                errorMessage &= vbCr & "        ....."
                                Exit For
                            Else
                                errorMessage &= vbCr & "        " & mErrorList(stindex)
                            End If
                        Next
                        Me.messageStr.AutoSize = True
                        Me.messageStr.Text = errorMessage
                        Me.CancelBtn.Text = My.Resources.Strings.StrEnd

                        ' Moves the button 12 pixels below the auto-sized message and grows the
                        ' form to match, because a long error list can overflow the original
                        ' layout.
                        Me.CancelBtn.Top = Me.messageStr.Top + Me.messageStr.Height + 12
                        Me.Height = Me.CancelBtn.Top + Me.CancelBtn.Height + 50
                    Else
                        '異常終了せず終了
                        Me.messageStr.Text = My.Resources.Strings.DownloadEnd
                        Me.CancelBtn.Text = My.Resources.Strings.StrEnd
                    End If
                    ' Returning to 0 makes the next button press close the dialog.
                    mDataConverter.DataConvStatus = 0
            End Select
        Catch ex As Exception
            ' Any exception in a state ends the run in state 0 with the same message as a failed
            ' readiness check.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            ProgressBar1.Visible = False
            If (mCommunication.Online = True) Then
                Me.messageStr.Text = My.Resources.Strings.DownloadError
            Else
                Me.messageStr.Text = My.Resources.Strings.DownloadError & vbCr _
                    & My.Resources.Strings.DownloadOffline
            End If
            Me.CancelBtn.Text = My.Resources.Strings.StrEnd
            mDataConverter.DataConvStatus = 0
        End Try
        SyncLock progressTimer
            ' Cleared after the Catch as well, so a failed tick never blocks later ticks.
            mProgressTimerFlag = False
        End SyncLock
    End Sub
End Class
