' Implements the motor-programming and user-template parts of the FDT interface class: it starts
' program download and upload as background tasks, sends EEPROM, run and password commands,
' decodes the program run status string and reports whether programming is supported. Every device
' command goes through the DtmCommunication in OnlineList whose Tag is "Main". UploadProgram and
' ProgramEepromRequest with cmd 2 hand UploadProgramThread or DownloadProgramThread to
' mThreadManager. Those threads write mUploadStatus/mDownloadStatus (1 running, 3 done, 2
' cancelled, -1 error) and a 0 to 100 percentage, which GetUploadStatus and GetDownloadStatus read
' back. mCancelRequest is shared: it is cleared when a task starts and checked by the threads once
' per frame, so SetCancelRequest stops a run between frames.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Draviria.MotorProgrammingCommon
Imports Draviria.MotorProgrammingInfo
Imports Draviria.DtmCustomInterface
Imports Draviria.InvSafetyTransaction
Imports Jigfdt.Fdt100
Imports Jigfdt.COMInterop

Partial Public Class FdtInterfaceImpl
    Implements UCOMIPersistStreamInit
    Implements IDtm
    Implements IDtmApplication
    Implements IDtmActiveXInformation
    Implements IDtmInformation
    Implements IDtmOnlineDiagnosis
    Implements IDtmParameter
    Implements IFdtCommunicationEvents
    Implements IDtmSingleDeviceDataAccess
    Implements IFdtEvents
    Implements IDtmOnlineParameter
    Implements IDtmSingleInstanceDataAccess
    Implements IMotorProgrammingInfo
    Implements IUserTemplate
    Implements IInvSafetyTransaction

#Region "Implements IEzSQProgrammingInfo"
#Region "Interface:Draviria.MotorProgrammingInfo.IMotorProgrammingInfo"
#Region "ProcedureName:GetUploadProgram"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       Acquisition upload program
    '
    '   <<Method Explanation>>
    '      * Acquisition upload program
    '   <Read>
    '      mProgrammingCommon.ULPrgCodeData -- MotorProgrammingCommon.PrgCodeDataTbl Class
    '
    '   <Update>
    '       
    '
    '   <<Argument Explanation>>
    '      None
    '
    '   <<Return Value>>
    '    Draviria.MotorProgrammingCommon.PrgCodeDataTbl Class
    '
    '
    ' -------------------------------------------------------------------------------------------
    Public Function GetUploadProgram() As PrgCodeDataTbl Implements IMotorProgrammingInfo.GetUploadProgram
        ' Returns whatever copyPrgCodeData builds from ULPrgCodeData, which UploadProgramThread
        ' replaces at the end of each upload run that does not fail; before any upload it is
        ' whatever mProgrammingCommon holds.
        Return mProgrammingCommon.copyPrgCodeData(mProgrammingCommon.ULPrgCodeData)
    End Function
#End Region

#Region "ProcedureName:UploadProgram"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       Hand the program upload individual task for a request.
    '
    '   <<Method Explanation>>
    '      * Hand the program upload individual task for a request.
    '   <Read>
    '       
    '
    '   <Update>
    '       
    '
    '   <<Argument Explanation>>
    '      <Argument>String invokeId.
    '
    '   <<Return Value>>
    '       False : Reading is not possible. 
    '       True : Reading is possible.
    '
    ' -------------------------------------------------------------------------------------------
    Public Function UploadProgram(ByVal invokeId As String) As Boolean Implements IMotorProgrammingInfo.UploadProgram
        ' The result only tells whether the upload task was started, not whether it succeeded;
        ' callers poll GetUploadStatus for the outcome.
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IEzSQProgrammingInfo::UploadProgram  ")
        'Protected-connection
        If mProtectedConnection = True Then
            ' On a protected connection the request is refused with an information box and False
            ' before any upload state is touched.
            MessageBox.Show(My.Resources.Strings.FunctionNotSupported, _
                            String.Concat(mDeviceName, My.Resources.Strings.ProtectedDeviceSuffix), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Dim rtn As Boolean = False

        ' The task name "UploadProgram" is also the key checked in mThreadManager below, so a
        ' second request cannot start while one with this name is held there.
        Dim task As New SingleTask("UploadProgram")
        rtn = True
        task.StrategyDelegate = AddressOf UploadProgramThread

        ' The counters are zeroed before the start check, so GetUploadStatus reports 0/0 right
        ' after this call even when the request is refused.
        mUploadStatus = 0
        mUploadPercent = 0

        ' The request is refused while a task of the same name is in mThreadManager or when
        ' OnlineList is empty, that is, when no connection is online.
        If mThreadManager.Contains("UploadProgram") Or mThreadManager.Contains("UploadProgram") _
            Or mOnlineList.Count = 0 Then
            rtn = False
        Else
            ' The cancel flag is cleared before starting, otherwise a cancel left over from an
            ' earlier run would make the new thread stop at its first frame.
            mCancelRequest = False
            Me.mThreadManager.Start(invokeId, task)
            rtn = True
        End If

        ' True means the task was handed to mThreadManager under invokeId; the thread itself
        ' reports errors through mUploadStatus = -1.
        Return rtn
    End Function
#End Region

#Region "ProcedureName:ProgramEepromRequest"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       Hand it processing of the request cmd.
    '
    '   <<Method Explanation>>
    '      *Hand it processing that processing changes within processing for Start. 
    '      *Processing begins to place in the mThreadManager with Start.  
    '      *It reads by processing the value from the inverter when a value is 
    '       returned as success.
    '
    '   <<Argument Explanation>>
    '      <Argument>String invokeId.
    '      <Argument>short cmd.
    '
    '   <<Return Value>>
    '      True   : Success
    '      False  : Failure
    '
    ' -------------------------------------------------------------------------------------------
    Public Function ProgramEepromRequest(ByVal invokeId As String, ByVal cmd As Short) As Boolean Implements IMotorProgrammingInfo.ProgramEepromRequest
        'Protected-connection
        If mProtectedConnection = True Then
            MessageBox.Show(My.Resources.Strings.FunctionNotSupported, _
                            String.Concat(mDeviceName, My.Resources.Strings.ProtectedDeviceSuffix), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Dim rtn As Boolean = False
        ' The loop keeps the last connection tagged "Main"; if none is tagged, dtmComm stays
        ' Nothing and the command cases below return False.
        Dim dtmComm As DtmCommunication = Nothing        'DtmCommunication
        For Each comm As DtmCommunication In Me.OnlineList.Values
            If comm.Tag = "Main" Then
                dtmComm = comm
            End If
        Next
        ' cmd 2 starts a background download, 1 and 0 are sent straight to the device as EepromReq
        ' with the same code, and any other value returns False.
        Select Case cmd
            Case &H2
                Dim task As New SingleTask("ProgramDownloadThread")
                ' The download for cmd 2 sends the data from GetClearData, turned into the byte
                ' list that DownloadProgramThread casts its dat argument back to.
                Dim dat As PrgCodeDataTbl = mProgrammingCommon.GetClearData()
                task.Argument = mProgrammingCommon.PrgCodeDataToByteList(dat)
                task.StrategyDelegate = AddressOf DownloadProgramThread

                mDownloadStatus = 0
                mDownloadPercent = 0

                ' Same start rule as UploadProgram, keyed on the task name
                ' "ProgramDownloadThread"; True only means the thread was started, and
                ' GetDownloadStatus gives the result.
                If mThreadManager.Contains("ProgramDownloadThread") Or mThreadManager.Contains("ProgramDownloadThread") _
                    Or mOnlineList.Count = 0 Then
                    rtn = False
                Else
                    mCancelRequest = False
                    Me.mThreadManager.Start(invokeId, task)
                    rtn = True
                End If
            ' AndAlso skips the command when there is no main connection, so a missing connection
            ' gives False rather than an exception.
            Case &H1
                'EEPROM save
                rtn = Not IsNothing(dtmComm) AndAlso dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.EepromReq, &H1)
            Case &H0
                'clear program
                rtn = Not IsNothing(dtmComm) AndAlso dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.EepromReq, &H0)
            ' Unknown codes send nothing to the device.
            Case Else
                rtn = False
        End Select

        Return rtn
    End Function
#End Region

#Region "ProcedureName:ProgramRunRequest"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       Hand it processing of the request cmd.
    '
    '   <<Method Explanation>>
    '      *Hand it processing that processing changes within processing for Start. 
    '      *Processing begins to place in the mThreadManager with Start.  
    '      *It reads by processing the value from the inverter when a value is 
    '       returned as success.
    '
    '   <<Argument Explanation>>
    '      <Argument>short cmd.
    '
    '   <<Return Value>>
    '      True   : Success
    '      False  : Failure
    '
    ' -------------------------------------------------------------------------------------------
    Public Function ProgramRunRequest(ByVal cmd As Short) As Boolean Implements IMotorProgrammingInfo.ProgramRunRequest
        'Protected-connection
        If mProtectedConnection = True Then
            MessageBox.Show(My.Resources.Strings.FunctionNotSupported, _
                            String.Concat(mDeviceName, My.Resources.Strings.ProtectedDeviceSuffix), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Dim rtn As Boolean = False
        Dim dtmComm As DtmCommunication = Nothing        'DtmCommunication
        For Each comm As DtmCommunication In Me.OnlineList.Values
            If comm.Tag = "Main" Then
                dtmComm = comm
            End If
        Next
        ' Codes 1, 2 and 0 are passed unchanged as the ProgramRunReq argument; any other code and
        ' a missing main connection both give False.
        Select Case cmd
            Case &H1
                'ProgramRun
                rtn = Not IsNothing(dtmComm) AndAlso dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.ProgramRunReq, &H1)
            Case &H2
                'ProgramStop
                rtn = Not IsNothing(dtmComm) AndAlso dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.ProgramRunReq, &H2)
            Case &H0
                'ProgramStop
                rtn = Not IsNothing(dtmComm) AndAlso dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.ProgramRunReq, &H0)
            Case Else
                rtn = False
        End Select

        Return rtn
    End Function
#End Region

#Region "ProcedureName:GetProgramRunStatus"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       Acquisition processing status value.
    '
    '   <<Method Explanation>>
    '      *It returns the run status and cycle count of each task.
    '
    '   <Read>
    '      ProgramStatus -- This Class
    '
    '   <Update>
    '       
    '
    '   <<Argument Explanation>>
    '      <Argument>MotorProgrammingCommon.ProgramRunStatus.
    '
    '   <<Return Value>>
    '      True   : Success
    '      False  : Failure
    '
    ' -------------------------------------------------------------------------------------------
    Public Function GetProgramRunStatus(ByRef prgrunstatus As ProgramRunStatus) As Boolean Implements IMotorProgrammingInfo.GetProgramRunStatus
        'Protected-connection
        If mProtectedConnection = True Then
            ' Unlike the other requests, this one shows no dialog on a protected connection and
            ' leaves prgrunstatus as the caller passed it.
            Return False
        End If

        Dim rtn As Boolean = False
        ' A fresh object has prgStatus and prgCounts unset; whether a branch below fills them
        ' decides the return value.
        prgrunstatus = New ProgramRunStatus
        Const TaskSingle As Integer = 1
        ' When TaskMax is greater than 1 the status string uses the multi-task layout, otherwise
        ' the single-task layout in the Else branch.
        If TaskSingle < TaskMax Then
            If Not IsNothing(ProgramStatus) Then
                ' At least 23 characters are needed before the task count and the first per-task
                ' fields are read.
                If 22 < ProgramStatus.Length Then
                    Dim prgStatus As String
                    Dim sharedPrgCounts As Integer
                    Dim sharedstate As Integer
                    Dim prgtaskId As Integer
                    Dim maxPrgStatus As Short
                    Dim PrgString As String

                    ' The first four hex characters hold the number of tasks; the "&H" prefix
                    ' makes strToShort read them as hexadecimal.
                    PrgString = ProgramStatus.Substring(0, 2) + ProgramStatus.Substring(2, 2)
                    maxPrgStatus = mProgrammingCommon.strToShort("&H" & PrgString)

                    'programstatus
                    prgrunstatus.prgStatus = New List(Of String)
                    prgrunstatus.prgCounts = New List(Of Integer)
                    ' Nothing is decoded when the task count is zero or negative; the lists stay
                    ' empty and the method still returns True.
                    If TaskSingle - 1 < maxPrgStatus Then
                        ' Task i's state is read from characters 4+4i to 7+4i and its cycle
                        ' counter from 24+4i to 27+4i, so n tasks need at least 24+4n characters;
                        ' e.g. "0002" then "0001" and "0004" gives task 0 RUN and task 1 TRIP.
                        For prgtaskId = 0 To maxPrgStatus - 1
                            '処理状況
                            PrgString = ProgramStatus.Substring(4 + (prgtaskId * 4), 2) + ProgramStatus.Substring(6 + (prgtaskId * 4), 2)
                            ' State codes 0 and 3 both show STOP, 1 RUN, 2 BP STOP, 4 TRIP; any
                            ' other value shows "-".
                            sharedstate = mProgrammingCommon.strToShort("&H" & PrgString)
                            If sharedstate = 0 Then
                                prgStatus = "STOP"
                            ElseIf sharedstate = 1 Then
                                prgStatus = "RUN"
                            ElseIf sharedstate = 2 Then
                                prgStatus = "BP STOP"
                            ElseIf sharedstate = 3 Then
                                prgStatus = "STOP"
                            ElseIf sharedstate = 4 Then
                                prgStatus = "TRIP"
                            Else
                                prgStatus = "-"
                            End If

                            prgrunstatus.prgStatus.Add(prgStatus)

                            'cycle counter
                            PrgString = ProgramStatus.Substring(24 + (prgtaskId * 4), 2) + ProgramStatus.Substring(26 + (prgtaskId * 4), 2)
                            ' Each task adds one entry to both lists, so prgStatus(i) and
                            ' prgCounts(i) describe the same task.
                            sharedPrgCounts = mProgrammingCommon.strToShort("&H" & PrgString)
                            prgrunstatus.prgCounts.Add(sharedPrgCounts)

                        Next
                    End If
                End If
            End If

        Else
            If Not IsNothing(ProgramStatus) Then
                ' The single-task layout needs eight hex characters: the cycle counter comes first
                ' and the state second, the reverse of the field order in the multi-task layout.
                If 8 <= ProgramStatus.Length Then
                    Dim prgStatus As String
                    Dim sharedPrgCount As Integer
                    Dim sharedstate As Integer
                    Dim PrgString As String
                    PrgString = ProgramStatus.Substring(0, 2) + ProgramStatus.Substring(2, 2)
                    sharedPrgCount = mProgrammingCommon.strToShort("&H" & PrgString)

                    PrgString = ProgramStatus.Substring(4, 2) + ProgramStatus.Substring(6, 2)
                    sharedstate = mProgrammingCommon.strToShort("&H" & PrgString)
                    If sharedstate = 0 Then
                        prgStatus = "STOP"
                    ElseIf sharedstate = 1 Then
                        prgStatus = "RUN"
                    ElseIf sharedstate = 2 Then
                        prgStatus = "BP STOP"
                    ElseIf sharedstate = 3 Then
                        prgStatus = "STOP"
                    ElseIf sharedstate = 4 Then
                        prgStatus = "TRIP"
                    Else
                        prgStatus = "-"
                    End If

                    prgrunstatus.prgStatus = New List(Of String)
                    prgrunstatus.prgStatus.Add(prgStatus)
                    prgrunstatus.prgCounts = New List(Of Integer)
                    prgrunstatus.prgCounts.Add(sharedPrgCount)
                End If
            End If
        End If

        ' True whenever a branch created the status list, even if it is empty; False when
        ' ProgramStatus was Nothing or too short.
        rtn = Not IsNothing(prgrunstatus.prgStatus)
        Return rtn
    End Function
#End Region

#Region "ProcedureName:SetPassword"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       Sets a password.
    '
    '   <<Method Explanation>>
    '      *Hand it modification of the request cmd.
    '      *Hand it making of the request password.
    '
    '   <Read>
    '       
    '
    '   <Update>
    '       
    '
    '   <<Argument Explanation>>
    '      <Argument>short cmd.
    '      <Argument>string passwd.
    '      <Argument>short status.
    '
    '   <<Return Value>>
    '      True   : Success
    '      False  : Failure
    '
    ' -------------------------------------------------------------------------------------------
    Public Function SetPassword(ByVal cmd As Short, ByVal passwd As String, ByRef status As Short) As Boolean Implements IMotorProgrammingInfo.SetPassword
        'Protected-connection
        If mProtectedConnection = True Then
            MessageBox.Show(My.Resources.Strings.FunctionNotSupported, _
                            String.Concat(mDeviceName, My.Resources.Strings.ProtectedDeviceSuffix), MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Dim rtn As Boolean = False
        Dim dtmComm As DtmCommunication = Nothing        'DtmCommunication

        For Each comm As DtmCommunication In Me.OnlineList.Values
            If comm.Tag = "Main" Then
                dtmComm = comm
            End If
        Next

        ' The call gets cmd, passwd and status unchanged; without a main connection nothing is
        ' sent and False is returned.
        If Not IsNothing(dtmComm) Then
            rtn = dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.SetPassword, cmd, passwd, status)
        Else
            rtn = False
        End If
        Return rtn
    End Function
#End Region
#End Region

    ''' <summary>
    ''' Reads and writes the same flag that SetCancelRequest sets and the start methods clear, so
    ''' setting it True here also stops a running thread at its next frame.
    ''' </summary>
    Public Property CancelRequestStatus() As Boolean Implements IMotorProgrammingInfo.CancelRequestStatus
        Get
            Return mCancelRequest
        End Get
        Set(ByVal value As Boolean)
            mCancelRequest = value
        End Set
    End Property

#Region "ProcedureName:DownloadProgramThread"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       It is executed individual task for a program download
    '
    '   <<Method Explanation>>
    '      *It is executed individual task for a program download
    '
    '   <Read>
    '       
    '
    '   <Update>
    '        
    '
    '   <<Argument Explanation>>
    '      <Argument>String invokeId.
    '      <Argument>List(Of Byte) dat.
    '
    '   <<Return Value>>
    '      None
    '
    ' -------------------------------------------------------------------------------------------
    Public Sub DownloadProgramThread(ByVal invokeId As String, ByVal dat As Object)
        ' Without an IDtmEvents container the thread ends at once and mDownloadStatus stays at the
        ' 0 set by ProgramEepromRequest.
        If Not (TypeOf Me.FdtContainer Is IDtmEvents) Then
            Exit Sub
        End If

        Dim FdtEvents As IDtmEvents
        Dim tc1 As Integer
        Dim current As UInteger

        Dim firstTime As Boolean = True

        tc1 = System.Environment.TickCount
        FdtEvents = CType(Me.FdtContainer, IDtmEvents)
        ' FdtEvents is taken before the Try so that the Catch block can still report errors
        ' through it.
        FdtEvents.OnProgress(Me.SystemTag, "ProgramDownloading", 0, True)
        current = 0

        Try
            Dim dtmComm As DtmCommunication = Nothing        'DtmCommunication
            ' If no connection is tagged "Main", the first use of dtmComm below throws, and the
            ' Catch sets mDownloadStatus to -1.
            For Each comm As DtmCommunication In Me.OnlineList.Values
                If comm.Tag = "Main" Then
                    dtmComm = comm
                End If
            Next

            Dim segment As Short = 0
            Dim msgcount As Integer = 0
            Dim totalsize As Integer = 0
            Dim framealign As Integer = 0
            Dim downuploadSize As Short
            Dim downloadsize As Short
            Dim rtn As Boolean
            Dim framecheck As Integer
            ' dat must be a List(Of Byte); any other type makes this cast throw and ends in the
            ' Catch with status -1.
            Dim dwdata As List(Of Byte) = CType(dat, List(Of Byte))
            'In case of completion will be 100 
            mDownloadPercent = 0
            'In case of Doing.
            mDownloadStatus = 1

            rtn = False
            segment = &H1
            'framenum
            msgcount = dwdata.Count / (dtmComm.DownUPDataSize)
            ' The / above gives a Double that is rounded when stored in an Integer, and this check
            ' raises it to a full ceiling: 100 bytes at 16 per frame gives 6.25, then 6, and 96 <
            ' 100 makes it 7; 120 bytes gives 7.5, rounded to 8, and 128 >= 120 leaves 8.
            If msgcount * dtmComm.DownUPDataSize < dwdata.Count Then
                msgcount += 1
            End If

            dtmComm.commTraceEvent(System.Diagnostics.TraceEventType.Verbose, 0, "Program DownLoadReady " & _
                                          "frameNum:" & msgcount & " DataSize:" & dtmComm.DownUPDataSize)
            'ProgramDownload Start
            Dim ix As Integer
            ' DownLoadReady, with segment 1 and the frame count, is tried up to three times; the
            ' first success ends the loop.
            For ix = 1 To 3
                rtn = dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.DownLoadReady, segment, msgcount)
                If rtn = True Then
                    Exit For
                End If
            Next

            ' After three failed attempts no frame is sent and the error is reported to the
            ' container only, without a dialog.
            If rtn = False Then
                'ProgramDownload Error.
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Program DownLoadReady Error.")
                FdtEvents.OnErrorMessage(Me.SystemTag, "Program DownLoadReady Error.")
                'In case of Error
                mDownloadStatus = -1
                Exit Sub
            End If

            ' framealign is the byte offset of the next frame, framecount counts frames
            ' acknowledged so far, and DownFrames counts consecutive failures of the current
            ' frame.
            Dim DownFrames As Short = 0
            Dim downCheck As String
            Dim framecount As Integer = 0
            totalsize = dwdata.Count
            ' Each pass sends the frame that starts at framealign; framealign only moves on after
            ' an accepted frame, so a failed frame is resent on the next pass.
            While framealign < totalsize
                ' On cancel the device is told DownLoadCancel and the loop ends; the code after
                ' the Try then sets status 2.
                If mCancelRequest = True Then
                    rtn = dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.DownLoadCancel) 'EzSQSegmentCancel()
                    Exit While
                End If
                downCheck = ""
                ' Each byte becomes two uppercase hex digits, and the last frame is padded with
                ' "00": 40 bytes at 16 per frame send two full frames, then bytes 32 to 39
                ' followed by eight "00" pairs.
                If framealign + dtmComm.DownUPDataSize <= totalsize Then
                    For ix = 0 To dtmComm.DownUPDataSize - 1
                        downCheck &= dwdata(framealign + ix).ToString("X2", _
                                                                      System.Globalization.CultureInfo.InvariantCulture)
                    Next
                Else
                    For ix = framealign To totalsize - 1
                        downCheck &= dwdata(ix).ToString("X2", _
                                                                      System.Globalization.CultureInfo.InvariantCulture)
                    Next
                    For ix = totalsize - framealign To dtmComm.DownUPDataSize - 1
                        downCheck &= "00"
                    Next
                End If

                ' The trace labels framecheck as the inverter's frame number; it is compared with
                ' framecount after a successful send.
                rtn = dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.DownLoadReq, downCheck, framecheck) 'EzSQSegmentDownLoad()
                'Log Trace
                dtmComm.commTraceEvent(TraceEventType.Verbose, 0, "rtn:" & rtn _
                                       & " nowframe:" & framecheck & " dwdata:" & downCheck)
                ' On a failed frame, the byte counts after this frame (size*framecount) and two
                ' frames further (size*(framecount+2)) decide between aborting at once and
                ' retrying.
                If rtn = False Then
                    downloadsize = dtmComm.DownUPDataSize * framecount
                    downuploadSize = dtmComm.DownUPDataSize * (framecount + 2)
                    Dim max_Address As Short
                    ' The address limit is 0x100, raised to 0x200 for the inverter types that
                    ' IsSpecifiedType is asked about here.
                    max_Address = &H100
                    If IsSpecifiedType(Draviria.Inverter.InvType.SJP1 Or Draviria.Inverter.InvType.WJC1) = True _
                        Then
                        'SJ-P1/WJ-C1
                        max_Address = &H200
                    End If
                    ' A failure aborts at once when either count falls in 0x60 to the limit: at 16
                    ' bytes per frame and framecount 5, 80 (0x50) is outside but 112 (0x70) is
                    ' inside, so frame 6 is cancelled with no retry.
                    If ((&H60 <= downloadsize) And (downloadsize <= max_Address)) _
                        Or ((&H60 <= downuploadSize) And (downuploadSize <= max_Address)) Then
                        'Error
                        rtn = dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.DownLoadCancel) 'EzSQSegmentCancel()
                        'ProgramDownload Error.
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Program Download Error.")
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, _
                                                        "downloadsize:" & totalsize & " totalsize:" & framealign)
                        FdtEvents.OnErrorMessage(Me.SystemTag, "Program Download Error.")
                        FdtEvents.OnErrorMessage(Me.SystemTag, _
                   "downloadsize:" & totalsize & " totalsize:" & framealign)
                        Dim resDialog As MsgBoxResult = MsgBox(My.Resources.Strings.DownloadError, _
                                                               (CType((MsgBoxStyle.SystemModal + MsgBoxStyle.Critical), MsgBoxStyle)))
                        mDownloadStatus = -1
                        Exit Sub
                    Else
                        'Retry Over Twice
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, _
                                                        "Program Download Error. frameCnt:" & framecount.ToString)
                        ' DownFrames counts consecutive failed frames and goes back to 0 after any
                        ' success. Failures one to three only increment it, and the fourth failure
                        ' in a row aborts. After a failure the same frame is sent again.
                        If DownFrames >= 3 Then
                            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Program Download Error.")
                            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, _
                                                            "downloadsize:" & totalsize & " totalsize:" & framealign)
                            FdtEvents.OnErrorMessage(Me.SystemTag, "Program Download Error.")
                            FdtEvents.OnErrorMessage(Me.SystemTag, _
                                                     "downloadsize:" & totalsize & " totalsize:" & framealign)
                            Dim resDialog As MsgBoxResult = _
                                        MsgBox(My.Resources.Strings.DownloadError, _
                                                   (CType((MsgBoxStyle.SystemModal + MsgBoxStyle.Critical), MsgBoxStyle)))
                            mDownloadStatus = -1
                            Exit Sub
                        Else
                            DownFrames += 1
                            Continue While
                        End If
                    End If
                Else
                    ' A successful frame clears the failure run, so the four-failure limit counts
                    ' only consecutive failures of one frame.
                    DownFrames = 0
                End If

                ' framecount counts only accepted frames, so after the Nth success it is N and
                ' should match the number in framecheck.
                framecount += 1
                'Error Check
                If (rtn = True) AndAlso (GetParentDtmProtocol() <> "59629a41-285f-11db-a98b-0800200c9a66") Then
                    ' The frame-number check is skipped when the parent DTM protocol equals this
                    ' identifier; otherwise any mismatch cancels the download with an error
                    ' dialog.
                    If (framecount <> framecheck) Then
                        'frameCount error.-> RequestCancel
                        rtn = dtmComm.EzSQCommandRun(BasicCommunication.EzSQCommands.DownLoadCancel) 'EzSQSegmentCancel()
                        'ProgramDownload Error.
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Program Download FrameNo error.")
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, _
                                        "FrameNo.  inverter:" & framecheck.ToString & " PC:" & framecount.ToString)
                        FdtEvents.OnErrorMessage(Me.SystemTag, "Program Download FrameNo error.")
                        FdtEvents.OnErrorMessage(Me.SystemTag, _
                                        "FrameNo.  inverter:" & framecheck.ToString & " PC:" & framecount.ToString)
                        Dim resDialog As MsgBoxResult = MsgBox(My.Resources.Strings.DownloadError, _
                                                               (CType((MsgBoxStyle.SystemModal + MsgBoxStyle.Critical), MsgBoxStyle)))
                        'In case of error.
                        mDownloadStatus = -1
                        Exit Sub
                    End If
                End If

                ' The offset grows by a whole frame even for the padded last frame, so it can pass
                ' totalsize; the percentage is capped at 100, e.g. 48 of 40 bytes would give 120.
                framealign = framealign + CType(dtmComm.DownUPDataSize, Integer)
                'Progress Rate Calc
                If 100.0 < (framealign * 100) / totalsize Then mDownloadPercent = 100 Else mDownloadPercent = ((framealign * 100) / totalsize)
            End While
        Catch ex As Exception
            ' Any exception, including a missing main connection or a bad dat type, ends the run
            ' with status -1 and no dialog.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            FdtEvents.OnErrorMessage(Me.SystemTag, ex.Message)
            'In case of error.
            mDownloadStatus = -1
            Exit Sub
        End Try

        ' Reached after all frames are sent or after a cancel; percent is forced to 100 in both
        ' cases, and the cancel flag tells status 3 from status 2.
        mDownloadPercent = 100
        If mCancelRequest = False Then
            'In case of Completion.
            mDownloadStatus = 3
        Else
            'In case of Cansel completion.
            mDownloadStatus = 2
        End If

        Exit Sub
    End Sub
#End Region

#Region "ProcedureName:UploadProgramThread"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       The individual request processing in program upload is done.
    '
    '   <<Method Explanation>>
    '      *The individual request processing in program upload is done.
    '
    '   <Read>
    '       
    '
    '   <Update>
    '        
    '
    '   <<Argument Explanation>>
    '      <Argument>String invokeId.
    '      <Argument>Object dat.
    '
    '   <<Return Value>>
    '      None
    '
    ' -------------------------------------------------------------------------------------------
    Public Sub UploadProgramThread(ByVal invokeId As String, ByVal dat As Object)
        ' Same entry rule as the download thread: without an IDtmEvents container nothing runs and
        ' mUploadStatus stays 0.
        If Not (TypeOf Me.FdtContainer Is IDtmEvents) Then
            Exit Sub
        End If

        Dim FdtEvents As IDtmEvents
        Dim tc1 As Integer
        Dim current As UInteger

        Dim firstTime As Boolean = True

        tc1 = System.Environment.TickCount
        FdtEvents = CType(Me.FdtContainer, IDtmEvents)
        FdtEvents.OnProgress(Me.SystemTag, "ProgramUploading", 0, True)
        current = 0

        Try
            Dim dtmComm As DtmCommunication = Nothing        'DtmCommunication

            For Each comm As DtmCommunication In Me.OnlineList.Values
                If comm.Tag = "Main" Then
                    dtmComm = comm
                End If
            Next
            Dim segment As Short
            Dim framenum As Integer = 0
            Dim rtncnt As Integer = 0
            Dim msgcount As Integer = 0
            Dim ulPrgCodeData As List(Of Byte) = New List(Of Byte)
            Dim point As Short = 0
            Dim rtn As Boolean = 0
            Dim ix As Integer
            Dim dwdata As String
            Dim uploadLen As Short
            ' Command &H106 with argument &H1 is tried up to three times; framenum, handed to that
            ' call, is then the number of frames read by the loop below.
            For ix = 1 To 3
                rtn = dtmComm.EzSQCommandRun(&H106, &H1, framenum)
                If rtn = True Then
                    Exit For
                End If
            Next
            ' If every attempt fails, the status becomes -1 and no frame is requested.
            If rtn = False Then
                'ProgramUpload Error.
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Program UpLoadReady Error.")
                FdtEvents.OnErrorMessage(Me.SystemTag, "Program UpLoadReady Error.")
                mUploadStatus = -1
                Exit Sub
            End If
            ' The running status is set only after the ready command succeeds; a framenum of 0
            ' skips the loop and finishes with status 3 and an empty program.
            mUploadPercent = 0
            mUploadStatus = 1
            msgcount = 0
            ' msgcount counts frames received, and point counts retries of the current frame.
            While msgcount < framenum
                'Cancel Request.
                If mCancelRequest = True Then
                    Exit While
                End If

                dwdata = Nothing
                ' The first request for a frame uses segment 0 and each retry uses segment 1;
                ' point is reset on success, so every new frame starts with segment 0.
                If point = 0 Then
                    segment = &H0
                Else
                    segment = &H1
                End If
                ' Each frame is taken as DownUPDataSize bytes regardless of the returned text
                ' length.
                rtn = dtmComm.EzSQCommandRun(&H107, segment, dwdata)
                uploadLen = dtmComm.DownUPDataSize
                If rtn = True Then
                    point = 0
                    ' Two hex characters make one byte, and missing characters are filled with
                    ' zeros: a 28-character reply with a 16-byte frame adds 14 parsed bytes and
                    ' two zeros.
                    For ix = 0 To uploadLen - 1
                        If dwdata.Length >= (ix + 1) * 2 Then
                            ulPrgCodeData.Add(mProgrammingCommon.strToByte("&H" & dwdata.Substring(ix * 2, 2)))
                        Else
                            ulPrgCodeData.Add(0)
                        End If
                    Next
                    ' Progress is frames received over framenum, capped at 100.
                    msgcount += 1
                    rtncnt = rtncnt + uploadLen
                    If 100.0 < (msgcount * 100) / framenum Then mUploadPercent = 100 Else mUploadPercent = ((msgcount * 100) / framenum)
                Else
                    ' A frame is retried while point is 0, 1 or 2, so it is requested at most four
                    ' times before the upload fails with an error dialog.
                    If point < &H3 Then
                        If dwdata = "1" Then
                            segment = &H1
                        End If
                        SharedResource.trace.TraceEvent(TraceEventType.Verbose, 0, _
                               "Program Upload frameNo.:" & msgcount.ToString & " retry:" & point.ToString)
                        point = point + 1
                    Else
                        'Progress Error.
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Program Upload Error.")
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, _
                                        "frameNum:" & framenum & " frameCount:" & msgcount)
                        FdtEvents.OnErrorMessage(Me.SystemTag, "Program Upload Error.")
                        FdtEvents.OnErrorMessage(Me.SystemTag, _
                                        "frameNum:" & framenum & " frameCount:" & msgcount)
                        Dim resDialog As MsgBoxResult = MsgBox(My.Resources.Strings.UploadError, _
                                                               (CType((MsgBoxStyle.SystemModal + MsgBoxStyle.Critical), MsgBoxStyle)))
                        mUploadStatus = -1
                        Exit Sub
                    End If
                End If
            End While

            ' This also runs after a cancel, so ULPrgCodeData then holds only the frames received
            ' before the cancel.
            mProgrammingCommon.ULPrgCodeData = mProgrammingCommon.ByteListToPrgCodeData(ulPrgCodeData)
        Catch ex As Exception
            ' Any exception reports an upload error with a dialog and leaves ULPrgCodeData
            ' unchanged.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            FdtEvents.OnErrorMessage(Me.SystemTag, "Program Upload Error.")
            Dim resDialog As MsgBoxResult = MsgBox(My.Resources.Strings.UploadError, _
                                                   (CType((MsgBoxStyle.SystemModal + MsgBoxStyle.Critical), MsgBoxStyle)))
            mUploadStatus = -1
            Exit Sub
        End Try

        ' As for download, percent is 100 at the end and the cancel flag decides between status 3
        ' and status 2.
        mUploadPercent = 100
        If mCancelRequest = False Then
            mUploadStatus = 3
        Else
            'CANCELED
            mUploadStatus = 2
        End If
    End Sub
#End Region

#Region "ProcedureName:GetDownLoadStatus"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       token status and progress rate in program download. Are taken.
    '
    '   <<Method Explanation>>
    '      *token status in program download. Is kept in the mDownloadStatus.
    '      *progress rate in program download. Is kept in the mDownLoadPercent.
    '
    '   <<Argument Explanation>>
    '      <Argument>status.
    '
    '   <<Return Value>>
    '      mDownLoadPercent : progress rate.
    '
    ' -------------------------------------------------------------------------------------------
    Public Function GetDownloadStatus(ByRef status As Short) As Integer Implements IMotorProgrammingInfo.GetDownloadStatus
        '--- Protected-connection is ignored
        status = mDownloadStatus
        ' Reads the fields written by DownloadProgramThread; status is 0 before start, 1 running,
        ' 3 done, 2 cancelled or -1 failed, and the return value is 0 to 100.
        Return mDownloadPercent
    End Function
#End Region

#Region "ProcedureName:GetUpLoadStatus"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       token status and progress rate in program upload. Are taken.
    '
    '   <<Method Explanation>>
    '      *token status in program upload. Is kept in the mUploadStatus.
    '      *progress rate in program upload. Is kept in the mUploadPercent.
    '
    '   <<Argument Explanation>>
    '      <Argument>status.
    '
    '   <<Return Value>>
    '      mUploadPercent : progress rate.
    '
    ' -------------------------------------------------------------------------------------------
    Public Function GetUploadStatus(ByRef status As Short) As Integer Implements IMotorProgrammingInfo.GetUploadStatus
        '--- Protected-connection is ignored
        status = mUploadStatus
        ' Reads the fields written by UploadProgramThread, with the same status codes and
        ' percentage range as the download.
        Return mUploadPercent
    End Function
#End Region

#Region "ProcedureName:SetCancelRequest"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       The cancel of communication is demanded 
    '      from the program during the processing of the communication with the inverter. 
    '
    '   <<Method Explanation>>
    '      *The cancel of communication is demanded 
    '      from the program during the processing of the communication with the inverter.
    '
    '   <Update>
    '      mCancelRequest
    '
    '   <<Argument Explanation>>
    '      None.
    '
    '   <<Return Value>>
    '      None.
    '
    ' -------------------------------------------------------------------------------------------
    Public Sub SetCancelRequest() Implements IMotorProgrammingInfo.SetCancelRequest
        '--- Protected-connection is ignored
        Me.mCancelRequest = True
    End Sub
#End Region

#Region "ProcedureName:CheckProgramSupport"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       Checks whether the program function is supported.
    '
    '   <<Method Explanation>>
    '      *The connected protocol is compared with the program bus categories
    '       of the device type.
    '
    '   <<Argument Explanation>>
    '      None.
    '
    '   <<Return Value>>
    '      True   : Supported
    '      False  : Not supported
    '
    ' -------------------------------------------------------------------------------------------
    Public Function CheckProgramSupport() As Boolean Implements IMotorProgrammingInfo.CheckProgramSupport
        ' Supported when any non-empty bus category ID listed for an INV entry matching
        ' mDeviceName points to a bus category whose Tag equals mProtocolId, ignoring case.
        Dim rtn As Boolean = False
        Dim invIdx As Integer
        Dim busIdx As Integer
        Dim categoryId As Integer
        For invIdx = 0 To SetIniCls.INVCount - 1
            If mDeviceName = SetIniCls.SetInvInfo(invIdx).INVType Then
                For busIdx = 0 To SetIniCls.SetInvInfo(invIdx).programBusCategoryIDs.Length - 1
                    ' Empty entries are skipped so that unused slots in the ID list do not reach
                    ' CInt.
                    If SetIniCls.SetInvInfo(invIdx).programBusCategoryIDs(busIdx) = "" Then
                        Continue For
                    End If
                    ' IDs are 1-based: ID "3" selects busCategorys(2); a non-numeric ID makes CInt
                    ' throw.
                    categoryId = CInt(SetIniCls.SetInvInfo(invIdx).programBusCategoryIDs(busIdx))
                    ' The loop keeps running after a match; a later non-matching ID cannot clear
                    ' rtn once it is True.
                    If mProtocolId.ToUpperInvariant() = SetIniCls.busCategorys(categoryId - 1).Tag.ToUpperInvariant() Then
                        rtn = True
                    End If
                Next
            End If
        Next
        Return rtn
    End Function
#End Region
#End Region

#Region "Implements IUserTemplate"
#Region "Interface:Draviria.DtmCustomInterface.IUserTemplate"
#Region "ProcedureName:GetTemplateList"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       Gets a list of templates.
    '
    '   <<Method Explanation>>
    '       
    '   <<Argument Explanation>>
    '       None
    '
    '   <<Return Value>>
    '      * String()
    '
    ' -------------------------------------------------------------------------------------------
    Public Function GetTemplateList() As String() Implements IUserTemplate.GetTemplateList
        ' The names come straight from mUserTemplate.TemplateItemNameList.
        Return Me.mUserTemplate.TemplateItemNameList
    End Function
#End Region

#Region "ProcedureName:DeleteTemplate"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       Deletes a template.
    '
    '   <<Method Explanation>>
    '       
    '   <<Argument Explanation>>
    '      <Argument>string templateId
    '
    '   <<Return Value>>
    '      UserTmplResult
    '
    ' -------------------------------------------------------------------------------------------
    Public Function DeleteTemplate(ByVal templateId As String) As UserTmplResult Implements IUserTemplate.DeleteTemplate
        ' Deleting is passed to mUserTemplate, and its UserTmplResult is returned unchanged.
        Return Me.mUserTemplate.DeleteTemplate(templateId)
    End Function
#End Region

#Region "ProcedureName:OpenTemplate"
    ' -------------------------------------------------------------------------------------------
    '   <<Overview of Method>>
    '       Opens a template.
    '
    '   <<Method Explanation>>
    '       
    '   <<Argument Explanation>>
    '      <Argument>string templateId
    '
    '   <<Return Value>>
    '      UserTmplResult
    '
    ' -------------------------------------------------------------------------------------------
    Public Function OpenTemplate(ByVal templateId As String) As UserTmplResult Implements IUserTemplate.OpenTemplate
        ' Opening is passed to mUserTemplate, and its UserTmplResult is returned unchanged.
        Return Me.mUserTemplate.OpenTemplate(templateId)
    End Function
#End Region

#End Region
#End Region

End Class
