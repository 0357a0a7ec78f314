' Moves motor program data between the PC and the inverter, one fixed-size frame at a time,
' through the DtmCommunication entry tagged "Main" in OnlineList, using EzSQCommandRun with
' command codes &H103 to &H107. The download and upload routines do not return results to their
' caller; they report through mDownloadPercent/mDownloadStatus and mUploadPercent/mUploadStatus,
' which GetDownloadStatus and GetUploadStatus read. The status values are 1 while running, 3 when
' finished, 2 when cancelled and -1 on failure. SetCancelRequest sets mCancelRequest, which both
' loops check before each frame. The class also checks whether program transfer is supported using
' the ini tables, and passes user-template calls straight to mUserTemplate.
Imports System
Imports System.Diagnostics
Imports System.Xml.XPath
Imports Jigfdt.Fdt100
Imports Jigfdt.COMInterop
Imports Draviria.DtmCustomInterface
Imports Draviria.MotorProgrammingCommon
Imports Draviria.MotorProgrammingInfo
Imports System.Collections.Generic

<ComClass("2BCF4FD5-FB7A-4fda-8552-724D1E958ECA", "1170E5B7-0504-46d2-A4F1-EA7503D61F8C", "ECE09D99-A6E9-43a6-B2D6-F3D818EA946D")>
Partial Public Class FdtInterfaceImpl
    Inherits UCOMIPersistStreamInit
    Implements IDtm, IDtmApplication, IDtmActiveXInformation, IDtmInformation, IDtmOnlineDiagnosis, IDtmParameter, IFdtCommunicationEvents, IDtmSingleDeviceDataAccess, IDtmOnlineParameter, IDtmSingleInstanceDataAccess, IFdtEvents, IMotorProgrammingInfo, IUserTemplate

    ''' <summary>
    ''' Sends the byte list passed in dat to the inverter. It first sends a ready command
    ''' (&amp;H103) with the frame count, then one &amp;H104 command per frame, and checks each
    ''' frame number the inverter returns against its own count.
    ''' </summary>
    Public Sub DownloadProgramThread(ByVal invokeId As String, ByVal dat As Object)
        ' If the container does not implement IDtmEvents, the routine returns before any status
        ' field is touched, so a poller sees whatever status the previous run left.
        If Not (TypeOf (Me.FdtContainer) Is IDtmEvents) Then
            Exit Sub
        End If

        Dim evt As IDtmEvents = DirectCast(Me.FdtContainer, IDtmEvents)
        Dim startTickCount As Integer
        Dim runTime As UInteger
        Dim reading As Boolean = True

        startTickCount = Environment.TickCount
        evt.OnProgress(Me.SystemTag, "ProgramDownloading", 0, True)
        runTime = 0

        Try
            Dim proc As DtmCommunication = Nothing
            ' No Exit For is used, so if several entries are tagged "Main", the last one
            ' enumerated is used. If none are tagged "Main", proc stays Nothing, the first use
            ' throws, and the Catch sets the status to -1.
            For Each dtmObj As DtmCommunication In OnlineList.Values
                If dtmObj.Tag = "Main" Then
                    proc = dtmObj
                End If
            Next

            Dim servcode As Short = 0
            Dim totalsize As Integer = 0
            Dim downloadsize As Integer = 0
            Dim totalcount As Integer = 0
            ' If dat is not a List(Of Byte), the cast throws and the Catch sets the status to -1.
            Dim progData As List(Of Byte) = DirectCast(dat, List(Of Byte))
            Dim frameCount As Integer

            mDownloadPercent = 0
            ' Status becomes 1 before the ready command is sent, so a failed ready command moves a
            ' poller straight from 1 to -1.
            mDownloadStatus = 1
            Dim ret As Boolean = False

            'プログラム継続
            servcode = 1
            ' The division is Double, and CInt rounds to even, so the count can come out low. With
            ' 100 bytes and a 32-byte frame, 3.125 becomes 3, and the check below raises it to 4.
            ' With 112 bytes, 3.5 becomes 4 already, and 4*32 is at least 112, so it stays 4.
            totalcount = CInt(progData.Count / proc.DownUPDataSize)

            If totalcount * proc.DownUPDataSize < progData.Count Then
                totalcount += 1
            End If

            proc.commTraceEvent(TraceEventType.Verbose, 0, "Program DownLoadReady frameNum:" + totalcount.ToString() + " DataSize:" + CInt(proc.DownUPDataSize).ToString())
            ' The ready command is tried at most three times. Only the last result decides whether
            ' the download goes on.
            For retryCnt As Integer = 1 To 3
                ret = proc.EzSQCommandRun(&H103, servcode, totalcount)
                If ret = True Then Exit For
            Next

            If ret = False Then
                trace.TraceEvent(TraceEventType.Warning, 0, "Program DownLoadReady Error.")
                evt.OnErrorMessage(Me.SystemTag, "Program DownLoadReady Error.")
                mDownloadStatus = -1
                Exit Sub
            End If

            Dim retryCount As Short = 0
            Dim frameCnt As Integer = 0

            downloadsize = progData.Count
            While totalsize < downloadsize
                ' キャンセルの場合、プログラムを中断し、中断処理発行
                If mCancelRequest = True Then
                    ret = proc.EzSQCommandRun(&H105)
                    Exit While
                End If

                'Send data
                Dim dwdata As String = ""
                ' A full frame is sent as DownUPDataSize bytes in two-digit upper-case hex. The
                ' last partial frame is padded with "00". For example, with 100 bytes, a 32-byte
                ' frame and totalsize 96, bytes 96 to 99 give 8 characters, then j runs from 4 to
                ' 31 and adds 28 "00" pairs, which gives 64 characters.
                If totalsize + proc.DownUPDataSize <= downloadsize Then
                    For j As Integer = 0 To proc.DownUPDataSize - 1
                        dwdata = dwdata + progData(totalsize + j).ToString("X2", Globalization.CultureInfo.InvariantCulture)
                    Next
                Else
                    For j As Integer = totalsize To downloadsize - 1
                        dwdata = dwdata + progData(j).ToString("X2", Globalization.CultureInfo.InvariantCulture)
                    Next
                    For j As Integer = downloadsize - totalsize To proc.DownUPDataSize - 1
                        dwdata = dwdata + "00"
                    Next
                End If

                ' frameCount is read after this call as the inverter's frame number, which the
                ' traces label "inverter", and is checked against frameCnt below.
                ret = proc.EzSQCommandRun(&H104, dwdata, frameCount)
                proc.commTraceEvent(TraceEventType.Verbose, 0, "rtn:" + ret.ToString() + " nowframe:" + frameCount.ToString() + " dwdata:" + dwdata)
                If ret = False Then
                    ' A failed frame is fatal when the bytes already sent, or the byte count two
                    ' frames ahead, lies in the range &H60 to &H100 (96 to 256). For example, with
                    ' 32-byte frames and frameCnt 2, sentSize is 64 and nextSize is 128, so the
                    ' transfer stops. With frameCnt 0, sentSize is 0 and nextSize is 64, so the
                    ' frame is retried.
                    Dim sentSize As Short = CShort(proc.DownUPDataSize * frameCnt)
                    Dim nextSize As Short = CShort(proc.DownUPDataSize * (frameCnt + 2))
                    If (&H60 <= sentSize And sentSize <= &H100) Or (&H60 <= nextSize And nextSize <= &H100) Then
                        ret = proc.EzSQCommandRun(&H105)
                        trace.TraceEvent(TraceEventType.Warning, 0, "Program Download Error.")
                        trace.TraceEvent(TraceEventType.Warning, 0, "downloadsize:" + downloadsize.ToString() + " totalsize:" + totalsize.ToString())
                        evt.OnErrorMessage(Me.SystemTag, "Program Download Error.")
                        evt.OnErrorMessage(Me.SystemTag, "downloadsize:" + downloadsize.ToString() + " totalsize:" + totalsize.ToString())

                        Dim ans As MsgBoxResult = MsgBox(My.Resources.Strings.DownloadError, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal Or MsgBoxStyle.DefaultButton1)
                        mDownloadStatus = -1
                        Exit Sub
                    Else
                        trace.TraceEvent(TraceEventType.Warning, 0, "Program Download Error. frameCnt:" + frameCnt.ToString())
                        ' Continue While skips the totalsize advance, so the same frame is built
                        ' and sent again. A frame can fail four times in a row, which is the first
                        ' try plus three retries, before the download gives up.
                        If retryCount < 3 Then
                            retryCount += CShort(1)
                            Continue While
                        Else
                            trace.TraceEvent(TraceEventType.Warning, 0, "Program Download Error.")
                            trace.TraceEvent(TraceEventType.Warning, 0, "downloadsize:" + downloadsize.ToString() + " totalsize:" + totalsize.ToString())
                            evt.OnErrorMessage(Me.SystemTag, "Program Download Error.")
                            evt.OnErrorMessage(Me.SystemTag, "downloadsize:" + downloadsize.ToString() + " totalsize:" + totalsize.ToString())

                            Dim ans As MsgBoxResult = MsgBox(My.Resources.Strings.DownloadError, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal Or MsgBoxStyle.DefaultButton1)
                            mDownloadStatus = -1
                            Exit Sub
                        End If
                    End If
                Else
                    ' Each successful frame resets the retry budget, so the limit applies per
                    ' frame and not to the whole transfer.
                    retryCount = 0
                End If

                ' frameCnt is incremented before the comparison, so the PC count is 1-based, like
                ' the number returned for the first frame. Any mismatch sends &H105 and ends the
                ' download as failed.
                frameCnt += 1
                If ret = True And frameCnt <> frameCount Then
                    ret = proc.EzSQCommandRun(&H105)
                    trace.TraceEvent(TraceEventType.Warning, 0, "Program Download FrameNo error.")
                    trace.TraceEvent(TraceEventType.Warning, 0, "FrameNo.  inverter:" + frameCount.ToString() + " PC:" + frameCnt.ToString())
                    evt.OnErrorMessage(Me.SystemTag, "Program Download FrameNo error.")
                    evt.OnErrorMessage(Me.SystemTag, "FrameNo.  inverter:" + frameCount.ToString() + " PC:" + frameCnt.ToString())

                    Dim ans As MsgBoxResult = MsgBox(My.Resources.Strings.DownloadError, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal Or MsgBoxStyle.DefaultButton1)
                    mDownloadStatus = -1
                    Exit Sub
                End If

                ' totalsize advances by a whole frame even after a padded last frame, so it can
                ' pass downloadsize. With 100 bytes it reaches 128, which ends the loop and would
                ' give 128%, hence the clamp to 100.
                totalsize += proc.DownUPDataSize

                If (totalsize * 100) / (downloadsize) > 100 Then
                    mDownloadPercent = 100
                Else
                    mDownloadPercent = CInt((totalsize * 100) / (downloadsize))
                End If
            End While
        Catch ex As Exception
            trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            evt.OnErrorMessage(Me.SystemTag, ex.Message)
            mDownloadStatus = -1
            Exit Sub
        End Try
        ' This point is reached both after a normal finish and after a cancel, so the percent is
        ' forced to 100 in both cases and only the status tells them apart. With an empty list the
        ' loop never runs, and the status becomes 3 right after the ready command.
        mDownloadPercent = 100
        If mCancelRequest = False Then
            mDownloadStatus = 3
        Else
            mDownloadStatus = 2
        End If
    End Sub

    ''' <summary>
    ''' Reads the program back from the inverter. The ready command (&amp;H106) supplies the frame
    ''' total in totalframenum, and one &amp;H107 request is made per frame. The hex text of each
    ''' reply is decoded into uploadData, which is then converted into
    ''' mProgrammingCommon.ULPrgCodeData.
    ''' </summary>
    Public Sub UploadProgramThread(ByVal invokeId As String, ByVal dat As Object)
        '最初にイベント処理のネットワーク接続を行って下さい。
        If Not (TypeOf (Me.FdtContainer) Is IDtmEvents) Then
            Exit Sub
        End If

        Dim evt As IDtmEvents = DirectCast(Me.FdtContainer, IDtmEvents)
        Dim startTickCount As Integer
        Dim runTime As UInteger
        Dim reading As Boolean = True


        startTickCount = Environment.TickCount
        evt.OnProgress(Me.SystemTag, "ProgramUploading", 0, True)
        runTime = 0

        Try
            Dim proc As DtmCommunication = Nothing
            For Each dtmObj As DtmCommunication In OnlineList.Values
                If dtmObj.Tag = "Main" Then
                    proc = dtmObj
                End If
            Next
            Dim totalframenum As Integer = 0
            Dim frameCount As Integer = 0
            Dim sendData As Integer = 0
            Dim servcode As Short
            Dim retrycnt As Short = 0
            Dim result As Boolean = False
            Dim uploadData As New List(Of Byte)()

            Dim tmpStr As String
            ' As with the download, the ready command is tried up to three times. Unlike the
            ' download, mUploadStatus is set to 1 only after it succeeds, so until then a poller
            ' still sees the previous run's status.
            For readyRetry As Integer = 1 To 3
                result = proc.EzSQCommandRun(&H106, CType(1, Short), totalframenum)
                If result = True Then Exit For
            Next
            If result = False Then
                trace.TraceEvent(TraceEventType.Warning, 0, "Program UpLoadReady Error.")
                evt.OnErrorMessage(Me.SystemTag, "Program UpLoadReady Error.")
                mUploadStatus = -1
                Exit Sub
            End If

            mUploadPercent = 0
            mUploadStatus = 1

            frameCount = 0
            While frameCount < totalframenum
                If mCancelRequest Then
                    Exit While
                End If

                ' servcode is 0 on the first request for a frame and 1 on any retry of it, because
                ' retrycnt is non-zero only after a failure.
                tmpStr = Nothing
                If retrycnt = 0 Then
                    servcode = 0
                Else
                    servcode = 1
                End If

                result = proc.EzSQCommandRun(&H107, servcode, tmpStr)
                Dim oneFrameSize As Short = proc.DownUPDataSize
                If result = True Then
                    retrycnt = 0
                    ' Each pair of hex characters becomes one byte. A short reply is padded with
                    ' zero bytes, so every frame adds exactly oneFrameSize bytes. For example, a
                    ' 60-character reply with a 32-byte frame gives 30 decoded bytes plus 2 zeros.
                    For i As Integer = 0 To oneFrameSize - 1
                        If tmpStr.Length >= ((i + 1) * 2) Then
                            uploadData.Add(mProgrammingCommon.strToByte("&H" + tmpStr.Substring(i * 2, 2)))
                        Else
                            uploadData.Add(CByte(0))
                        End If
                    Next
                    frameCount += 1
                    sendData += oneFrameSize
                    ' The percentage is based on frames received and not on bytes. A total of zero
                    ' frames skips the loop, so this division never runs on zero.
                    If (frameCount * 100) / totalframenum > 100 Then
                        mUploadPercent = 100
                    Else
                        mUploadPercent = CInt((frameCount * 100) / totalframenum)
                    End If
                Else
                    ' frameCount is unchanged on failure, so the same frame is requested again
                    ' with servcode 1. The fourth consecutive failure of a frame ends the upload
                    ' as failed.
                    If retrycnt < 3 Then
                        If tmpStr = "1" Then
                            servcode = CType(1, Short)
                        End If
                        trace.TraceEvent(TraceEventType.Verbose, 0, "Program Upload frameNo.:" + frameCount.ToString() + " retry:" + retrycnt.ToString())
                        retrycnt += CShort(1)
                    Else
                        trace.TraceEvent(TraceEventType.Warning, 0, "Program Upload Error.")
                        trace.TraceEvent(TraceEventType.Warning, 0, "frameNum:" + totalframenum.ToString() + " frameCount:" + frameCount.ToString())
                        evt.OnErrorMessage(Me.SystemTag, "Program Upload Error.")
                        evt.OnErrorMessage(Me.SystemTag, "frameNum:" + totalframenum.ToString() + " frameCount:" + frameCount.ToString())

                        Dim ans As MsgBoxResult = MsgBox(My.Resources.Strings.UploadError, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal Or MsgBoxStyle.DefaultButton1)
                        mUploadStatus = -1
                        Exit Sub
                    End If
                End If
            End While
            ' This also runs after a cancel, so ULPrgCodeData then holds only the frames received
            ' before the cancel.
            mProgrammingCommon.ULPrgCodeData = mProgrammingCommon.ByteListToPrgCodeData(uploadData)
        Catch ex As Exception
            trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            evt.OnErrorMessage(Me.SystemTag, "Program Upload Error.")
            Dim ans As MsgBoxResult = MsgBox(My.Resources.Strings.UploadError, MsgBoxStyle.Exclamation Or MsgBoxStyle.SystemModal Or MsgBoxStyle.DefaultButton1)
            mUploadStatus = -1
            Exit Sub
        End Try
        mUploadPercent = 100
        If mCancelRequest = False Then
            mUploadStatus = 3
        Else
            mUploadStatus = 2
        End If
    End Sub

    ''' <summary>
    ''' Returns the download percent and writes the status through the ByRef argument. Both are read
    ''' without locking from fields that the download routine updates.
    ''' </summary>
    Public Function GetDownloadStatus(ByRef status As Short) As Integer
        status = mDownloadStatus
        Return mDownloadPercent
    End Function

    Public Function GetUploadStatus(ByRef status As Short) As Integer
        status = mUploadStatus
        Return mUploadPercent
    End Function

    Public Sub SetCancelRequest() Implements Draviria.MotorProgrammingInfo.IMotorProgrammingInfo.SetCancelRequest
        mCancelRequest = True
    End Sub

    ''' <summary>
    ''' Looks for ini inverter entries whose INVType equals mDeviceName. Each non-empty
    ''' programBusCategoryIDs entry is used as a 1-based index into busCategorys, so "2" selects
    ''' busCategorys(1). The result is True if any selected Tag matches mProtocolId, ignoring case.
    ''' Every entry is scanned, with no early exit.
    ''' </summary>
    Public Function CheckProgramSupport() As Boolean Implements Draviria.MotorProgrammingInfo.IMotorProgrammingInfo.CheckProgramSupport
        Dim Res As Boolean = False
        For i As Integer = 0 To SetIniCls.INVCount - 1
            If mDeviceName = SetIniCls.SetInvInfo(i).INVType Then
                For j As Integer = 0 To SetIniCls.SetInvInfo(i).programBusCategoryIDs.Length - 1
                    If SetIniCls.SetInvInfo(i).programBusCategoryIDs(j) = "" Then
                        Continue For
                    End If
                    Dim bIndex As Integer = CInt(SetIniCls.SetInvInfo(i).programBusCategoryIDs(j))
                    If mProtocolId.ToUpperInvariant() = SetIniCls.busCategorys(bIndex - 1).Tag.ToUpperInvariant() Then
                        Res = True
                    End If
                Next
            End If
        Next
        Return Res
    End Function

#Region "IUserTemplate"
    ''' <summary>
    ''' Each IUserTemplate member returns mUserTemplate's result unchanged. The only difference in
    ''' naming is that SaveTemplate calls SaveTemplateToProject.
    ''' </summary>
    Function GetTemplateList() As String() Implements IUserTemplate.GetTemplateList
        Return mUserTemplate.TemplateItemNameList
    End Function

    Function DeleteTemplate(ByVal templateId As String) As UserTmplResult Implements IUserTemplate.DeleteTemplate
        Return mUserTemplate.DeleteTemplate(templateId)
    End Function

    Function OpenTemplate(ByVal templateId As String) As UserTmplResult Implements IUserTemplate.OpenTemplate
        Return mUserTemplate.OpenTemplate(templateId)
    End Function

    Function ImportTemplate(ByVal templateId As String, ByVal filename As String) As UserTmplResult Implements IUserTemplate.ImportTemplate
        Return mUserTemplate.ImportTemplate(templateId, filename)
    End Function

    Function CloseTemplate(ByVal templateId As String) As UserTmplResult Implements IUserTemplate.CloseTemplate
        Return mUserTemplate.CloseTemplate(templateId)
    End Function

    Function GetTemplateInfo(ByVal templateId As String) As Draviria.DtmCustomInterface.TemplateInfo Implements IUserTemplate.GetTemplateInfo
        Return mUserTemplate.GetTemplateInfo(templateId)
    End Function

    Function SetTemplateInfo(ByVal templateId As String, ByVal info As TemplateInfo) As UserTmplResult Implements IUserTemplate.SetTemplateInfo
        Return mUserTemplate.SetTemplateInfo(templateId, info)
    End Function

    Function GetTemplateItems(ByVal templateId As String) As Draviria.DtmCustomInterface.TemplateParameter() Implements IUserTemplate.GetTemplateItems
        Return mUserTemplate.GetTemplateItems(templateId)
    End Function

    Function WriteTemplateValue(ByVal parameterId As String, ByVal value As String) As UserTmplResult Implements IUserTemplate.WriteTemplateValue
        Return mUserTemplate.WriteTemplateValue(parameterId, value)
    End Function

    Function AddTemplateItem(ByVal parameterId() As String, ByVal undo As Boolean) As UserTmplResult Implements IUserTemplate.AddTemplateItem
        Return mUserTemplate.AddTemplateItem(parameterId, undo)
    End Function

    Function DelTemplateItem(ByVal parameterId() As String) As UserTmplResult Implements IUserTemplate.DelTemplateItem
        Return mUserTemplate.DelTemplateItem(parameterId)
    End Function

    Function ExportTemplateFile(ByVal filename As String) As UserTmplResult Implements IUserTemplate.ExportTemplateFile
        Return mUserTemplate.ExportTemplateFile(filename)
    End Function

    Function ConvertTemplate() As UserTmplResult Implements IUserTemplate.ConvertTemplate
        Return mUserTemplate.ConvertTemplate()
    End Function

    Function ApplyTemplate() As UserTmplResult Implements IUserTemplate.ApplyTemplate
        Return mUserTemplate.ApplyTemplate()
    End Function

    Function SaveTemplate() As UserTmplResult Implements IUserTemplate.SaveTemplate
        Return mUserTemplate.SaveTemplateToProject()
    End Function

    ReadOnly Property IsTemplateWorking() As Boolean Implements IUserTemplate.IsTemplateWorking
        Get
            Return mUserTemplate.IsTemplateWorking
        End Get
    End Property

    ReadOnly Property IsTemplateDirty() As Boolean Implements IUserTemplate.IsTemplateDirty
        Get
            Return mUserTemplate.IsTemplateDirty
        End Get
    End Property

    ReadOnly Property IsTemplateConvertible() As Boolean Implements IUserTemplate.IsTemplateConvertible
        Get
            Return mUserTemplate.IsTemplateConvertible
        End Get
    End Property

    ReadOnly Property IsTemplateConvertRequired() As Boolean Implements IUserTemplate.IsTemplateConvertRequired
        Get
            Return mUserTemplate.IsTemplateConvertRequired
        End Get
    End Property
#End Region

    ''' <summary>
    ''' 互換機種設定（現在ダミー）
    ''' </summary>
    Private Function CompatibleDeviceEntrySupport(ByVal invsummary As SettingIniClass.SetInvInfoTbl, ByVal entryVar As IDictionary(Of String, String)) As Double()
        ' Builds a fresh AnotherDevice for each compatible device and returns the first match as
        ' {region, capacity, voltage}, in that order. The result is Nothing when no device matches
        ' or the list is empty.
        Dim result As Double() = Nothing
        ' 互換機種設定内容判定ルーチン
        For Each cmpdevice In invsummary.CompatibleDevices
            Dim ado As New AnotherDevice(Me)
            '' 機種記号による判断
            If ado.IsMatchDeviceCode(cmpdevice, entryVar) Then
                result = New Double() {ado.TranslatedInvRegion, ado.TranslatedInvCapacity, ado.TranslatedInvVoltage}
                Exit For
            End If
        Next
        Return result
    End Function

End Class
