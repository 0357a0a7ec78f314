' Saves the DTM's state to a COM stream, answers FDT item-list, data-access and ActiveX lookup
' calls, and drives inverter program download, upload, EEPROM, run and password commands. On its
' first run, Save fixes the protocol id and initialises the inverter info, parameter and
' online-parameter objects in a set order. It then serializes a keyed Hashtable with
' BinaryFormatter. Most program commands are refused on a protected connection. The rest either
' queue a named SingleTask on mThreadManager (download, upload, clear) or call the communication
' object tagged "Main" in OnlineList directly. mCancelRequest is cleared before each queued task
' starts and is exposed through CancelRequestStatus.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports Jigfdt
Imports Jigfdt.Fdt100
Imports Draviria.DeviceSchema
Imports Draviria.MotorProgrammingCommon
Imports Draviria.MotorProgrammingInfo
Imports Draviria.DtmCustomInterface

<ComClass("2BCF4FD5-FB7A-4fda-8552-724D1E958ECA", "1170E5B7-0504-46d2-A4F1-EA7503D61F8C", "ECE09D99-A6E9-43a6-B2D6-F3D818EA946D")> _
Partial Public Class FdtInterfaceImpl
  Implements COMInterop.UCOMIPersistStreamInit, Fdt100.IDtm, Fdt100.IDtmApplication, Fdt100.IDtmActiveXInformation, _
    Fdt100.IDtmInformation, Fdt100.IDtmOnlineDiagnosis, Fdt100.IDtmParameter, Fdt100.IFdtCommunicationEvents, _
    Fdt100.IDtmSingleDeviceDataAccess, Fdt100.IFdtEvents, Fdt100.IDtmOnlineParameter, Fdt100.IDtmSingleInstanceDataAccess, _
    IMotorProgrammingInfo, IUserTemplate

  ''' <summary>
  ''' When pStm is Nothing the method returns before anything is written, so mbRequiresSave keeps
  ''' its current value.
  ''' </summary>
  Public Sub Save(ByVal pStm As System.Runtime.InteropServices.UCOMIStream, ByVal fClearDirty As Boolean) _
    Implements COMInterop.UCOMIPersistStreamInit.Save
    Dim pcbWritten As IntPtr
    trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::Save")
    If pStm Is Nothing Then
      Return
    End If

    ' This block runs once per instance, guarded by mProtocolIdFixed. Both info objects are given
    ' Modbus settings before the hierarchy is built. Values are pushed into the parameter list,
    ' which then has its statuses set and listeners notified, and the online parameters are
    ' initialised last.
    If Not mProtocolIdFixed Then
      mProtocolId = GetParentDtmProtocol()
      mProtocolIdFixed = True
      mReadInvInfo.InitModbus(mDeviceName)
      mInvInfoCls.InitModbus(mDeviceName)
      mInvInfoCls.CreateHierarchy()
      mInvInfoCls.ChangeValueAllParameter(False, False, False)
      mParameter.ChangeValueList(mParameter)
      mParameter.AllParameterStatusSet()
      mParameter.NotifyChanged()
      mOnlineParameter.InitData()
      mOnlineParameter.NotifyChanged()
    End If

    ' Serializing into a MemoryStream first gives the full blob length before the COM write. The
    ' Finally block closes the stream even when serialization throws.
    Dim stream As Stream = New MemoryStream()
    Try
      Dim buffer As Byte()
      Dim length As Long
      Dim formatter As BinaryFormatter
      Dim version As String
      Dim table As Hashtable
      Dim readCount As Integer, i As Integer
      Dim paramInfo As ParamInfoTbl
      Try
        formatter = New BinaryFormatter()
        table = New Hashtable()
        ' The executing assembly's version is stored under "mVersion" next to the device data.
        version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
        table.Add("mVersion", version)
        table.Add("mDeviceName", mDeviceName)
        table.Add("mDeviceType", mDeviceType)
        table.Add("mProtocolList", mProtocolList)
        table.Add("mProtocolId", mProtocolId)
        table.Add("mInvType", mInvType)
        table.Add("mEndianFlag", mEndianFlag)
        table.Add("mOnlineParameter", mOnlineParameter)
        table.Add("InvTypeInfoIndex", InvTypeInfoIndex)
        ' The list is cleared and rebuilt on every save, so it holds exactly one entry per element
        ' of mInvInfoCls.INVInfo.ParamInfo, in the same order.
        mParamInfoList.Clear()
        For i = 0 To mInvInfoCls.INVInfo.ParamInfo.Length - 1
          paramInfo.Identifier = mInvInfoCls.INVInfo.ParamInfo(i).Identifier
          paramInfo.SetFlag = mInvInfoCls.INVInfo.ParamInfo(i).UserFlag
          paramInfo.SetDisp = mInvInfoCls.INVInfo.ParamInfo(i).UserDisp
          paramInfo.SetValue = mInvInfoCls.INVInfo.ParamInfo(i).UserValue
          mParamInfoList.Add(paramInfo)
        Next
        table.Add("mParamInfoList", mParamInfoList)
        ' mInvClass is refreshed from mReadInvInfo just before it is stored, so the saved value
        ' reflects the current read state.
        mInvClass = mReadInvInfo.INVInfo.InvClass
        table.Add("mInvClass", mInvClass)
        table.Add("mInvTypeInfo", mInvTypeInfo)
        table.Add("UserDefinedBus", mParameter.UserDefinedBus)
        table.Add("UserTemplateData", mUserTemplate.Save())
        ' Hashtable.Add throws on a duplicate key, so each key above must appear only once.
        formatter.Serialize(stream, table)
        stream.Seek(0, SeekOrigin.Begin)
        length = stream.Length
        ' A VB array bound is the upper index, so for a length of 100 this buffer has 101 bytes.
        ' Only the first 100 are read and passed to pStm.Write.
        buffer = New Byte(CInt(length)) {}
        readCount = stream.Read(buffer, 0, CInt(length))
        pStm.Write(buffer, CInt(length), pcbWritten)
      Catch ex As Exception
        ' The error is shown to the user and then rethrown, so the caller still sees the failure
        ' and mbRequiresSave is not cleared.
        MsgBox(ex.Message & vbLf & ex.StackTrace, MsgBoxStyle.Critical, ex.Source)
        Throw
      End Try
    Finally
      stream.Close()
    End Try
    ' The dirty flag is cleared only after the write completed without an exception.
    mbRequiresSave = False
  End Sub

  Function GetItemList() As String _
    Implements Jigfdt.Fdt100.IDtmSingleInstanceDataAccess.GetItemList
    trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleInstanceDataAccess::GetItemList")
    Dim strItemList As String

    ' The item list is the unchanged text of InverterItemListInfo.xml.
    strItemList = DocTemplate.ReadXmlTextFile("InverterItemListInfo.xml")
    Return strItemList
  End Function

  Function Read(ByVal itemSelectionList As String) As String Implements Fdt100.IDtmSingleInstanceDataAccess.Read
    Dim selectionList As IList(Of String) = New List(Of String)
    Dim olParam As New DtmOnlineParameter(Me)

    ' The first DtmOnlineParameter only parses the selection XML into a list of item identifiers.
    olParam.Init(itemSelectionList)
    selectionList = olParam.TakeSelectionItem()

    ' A fresh instance combines those identifiers with the current mOnlineParameter.ValueItemList
    ' to build the response XML.
    olParam = New DtmOnlineParameter(Me)
    olParam.Init(selectionList, mOnlineParameter.ValueItemList)
    Return olParam.GetValueXmlDocument()

  End Function

  Function Write(ByVal itemList As String) As String Implements Fdt100.IDtmSingleInstanceDataAccess.Write
    Dim strValueList As String

    ' Read value list file.
    strValueList = DocTemplate.ReadXmlTextFile("InverterItemListValue.xml")

    ' Notify changed to the container.
    If TypeOf mIFdtContainer Is IDtmSingleInstanceDataAccessEvents Then
      ' The container is notified only when it implements IDtmSingleInstanceDataAccessEvents.
      ' Otherwise the value list is returned with no event raised.
      CType(mIFdtContainer, IDtmSingleInstanceDataAccessEvents).OnInstanceItemListChanged(mSystemTag)
    End If

    Return strValueList
  End Function

  Public Function GetActiveXGuid(ByVal functionCall As String) As String _
    Implements Fdt100.IDtmActiveXInformation.GetActiveXGuid
    trace.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXInformation::GetActiveXGuid")
    Dim strGuid As String = String.Empty
    Dim functionCallSchema As DTMFunctionCallSchema
    Dim functionId As Integer

    Try
      functionCallSchema = New DTMFunctionCallSchema()
      functionCallSchema.Deserialize(functionCall)
      ' Only the first FDTFunctionCall of the first item is examined. If it has no functionId, the
      ' string "False" is returned instead of a GUID.
      If Not functionCallSchema.Items(0).FDTFunctionCall(0).functionIdSpecified Then
        Return CStr(False)
      End If
      functionId = functionCallSchema.Items(0).FDTFunctionCall(0).functionId
      ' Function id 2 and id 12 each map to a GUID, and any other id returns the empty string.
      ' GetActiveXProgId uses the same ids, so the two tables must stay aligned.
      Select Case functionId
        Case 2
          strGuid = "BE2BC275-EFFC-4d07-B3ED-9E7E2610A821"
        Case 12
          strGuid = "6F48B291-2ACE-4172-A5DD-6E05381245A8"
      End Select
    Catch ex As Exception
      ' Deserialization or indexing errors propagate unchanged to the FDT caller.
      Throw
    End Try

    Return strGuid
  End Function

  Public Function GetActiveXProgId(ByVal functionCall As String) As String _
    Implements Fdt100.IDtmActiveXInformation.GetActiveXProgId
    trace.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXInformation::GetActiveXProgId")
    Dim strProgId As String = String.Empty
    Dim functionCallSchema As DTMFunctionCallSchema
    Dim functionId As Integer

    Try
      functionCallSchema = New DTMFunctionCallSchema()
      functionCallSchema.Deserialize(functionCall)
      If Not functionCallSchema.Items(0).FDTFunctionCall(0).functionIdSpecified Then
        Return CStr(False)
      End If
      functionId = functionCallSchema.Items(0).FDTFunctionCall(0).functionId
      ' Function id 2 gives "RunStatus" and id 12 gives "DataConverter", matching the GUID table
      ' in GetActiveXGuid.
      Select Case functionId
        Case 2
          strProgId = "RunStatus"
        Case 12
          strProgId = "DataConverter"
      End Select
    Catch ex As Exception
      Throw
    End Try

    Return strProgId
  End Function

  Public Function SFTCheck(ByVal lockTgt As Byte(), ByVal sftflag As Byte(), ByVal rte As Boolean) As Integer
    Dim i As Integer
    Dim result As Integer

    ' The base result is 2 when rte is False and the inverter's run status differs from the stop
    ' code; otherwise it is 0.
    If Not rte And Not (mStatusInfo.runStatus = InvInfoCls.INVInfo.StopCode) Then
      result = 2
    Else
      result = 0
    End If

    Dim locked As Boolean = False
    If Not IsNothing(lockTgt) Then
      Dim flag As Byte
      ' The scan looks for the entry equal to mStatusInfo.SFTData. Flag 0 gives 1, and flag 2
      ' while running gives 0. Any other flag keeps scanning with the base result. Example: rte
      ' False, running, SFTData 5, lockTgt {5} and sftflag {2} give a base of 2, then 0.
      For i = 0 To lockTgt.Length - 1
        If mStatusInfo.SFTData = lockTgt(i) Then
          If Not IsNothing(sftflag) Then
            ' sftflag is consulted only when it covers every lockTgt index. Otherwise each match
            ' is treated as flag 0, so sftflag Nothing with a matching entry returns 1.
            If lockTgt.Length <= sftflag.Length Then
              flag = sftflag(i)
            Else
              flag = 0
            End If
          Else
            flag = 0
          End If
          If flag = 0 Then
            result = 1
            Exit For
          End If
          If flag = 1 And locked Then
            result = 1
            Exit For
          End If
          If flag = 2 And Not (mStatusInfo.runStatus = InvInfoCls.INVInfo.StopCode) Then
            result = 0
            Exit For
          End If
        End If
      Next
    End If

    Return result
  End Function

  Public Function GetProgrammingInfo() As ProgrammingInfo Implements IMotorProgrammingInfo.GetProgrammingInfo
    Return mProgrammingCommon.programmingTbl
  End Function

  Public Function DownloadProgram(ByVal invokeId As String, ByVal prgcodedata As PrgCodeDataTbl) As Boolean _
    Implements IMotorProgrammingInfo.DownloadProgram
    trace.TraceEvent(TraceEventType.Information, 0, "IEzSQProgrammingInfo::DownloadProgram  ")
    If mProtectedConnection Then
      MessageBox.Show(My.Resources.Strings.FunctionNotSupported, mDeviceName & My.Resources.Strings.ProtectedDeviceSuffix, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Return False
    End If

    Dim task As SingleTask
    Dim result As Boolean = False
    task = New SingleTask("ProgramDownloadThread")
    ' The incoming table is stored through copyPrgCodeData in ULPrgCodeData, which
    ' GetUploadProgram later returns. The same data is also converted to the byte list the
    ' download thread receives.
    mProgrammingCommon.ULPrgCodeData = mProgrammingCommon.copyPrgCodeData(prgcodedata)
    task.Argument = mProgrammingCommon.PrgCodeDataToByteList(mProgrammingCommon.ULPrgCodeData)
    task.StrategyDelegate = New SingleTask.strategyFunction(AddressOf DownloadProgramThread)
    ' Progress fields are reset before the start check, so they read 0 even when the task is
    ' rejected.
    mDownloadStatus = 0
    mDownloadPercent = 0
    ' The task starts only when no "ProgramDownloadThread" is running and at least one online
    ' connection exists. True is returned only in that case.
    If Not (mThreadManager.Contains("ProgramDownloadThread") Or mThreadManager.Contains("ProgramDownloadThread") Or mOnlineList.Count = 0) Then
      mCancelRequest = False
      mThreadManager.Start(invokeId, task)
      result = True
    Else
      result = False
    End If

    Return result
  End Function

  Public Sub DownloadProgramEnding(ByVal dlgrslt As DialogResult) Implements IMotorProgrammingInfo.DownloadProgramEnding
    Dim answer As MsgBoxResult
    Dim mainComm As DtmCommunication
    Dim result As Boolean
    Dim dtmEvents As Fdt100.IDtmEvents

    Try
      ' Only an OK result asks the user, in a system-modal box, whether to run command 266 with
      ' argument 1 on the Main connection.
      If dlgrslt = DialogResult.OK Then
        answer = MsgBox(My.Resources.Strings.SaveCheck, MsgBoxStyle.YesNo Or MsgBoxStyle.SystemModal)
        If answer = MsgBoxResult.Yes Then
          mainComm = Nothing
          ' If several connections are tagged "Main", the last one found is used.
          For Each comm As DtmCommunication In OnlineList.Values
            If comm.Tag = "Main" Then
              mainComm = comm
            End If
          Next
          ' If no connection is tagged "Main", this call throws. The exception is traced and
          ' reported through the container's OnErrorMessage.
          result = mainComm.EzSQCommandRun(266, 1)
        End If
      End If
    Catch ex As Exception
      trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
      dtmEvents = CType(FdtContainer, Fdt100.IDtmEvents)
      dtmEvents.OnErrorMessage(SystemTag, ex.Message)
    End Try
  End Sub

  Public Function GetUploadProgram() As PrgCodeDataTbl Implements IMotorProgrammingInfo.GetUploadProgram
    Return mProgrammingCommon.copyPrgCodeData(mProgrammingCommon.ULPrgCodeData)
  End Function

  Public Function UploadProgram(ByVal invokeId As String) As Boolean Implements IMotorProgrammingInfo.UploadProgram
    trace.TraceEvent(TraceEventType.Information, 0, "IEzSQProgrammingInfo::UploadProgram  ")
    If mProtectedConnection Then
      MessageBox.Show(My.Resources.Strings.FunctionNotSupported, mDeviceName & My.Resources.Strings.ProtectedDeviceSuffix, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Return False
    End If

    Dim result As Boolean = False
    Dim task As New SingleTask("UploadProgram")
    result = True
    ' The upload task takes no argument. Its status and percent fields are reset before the same
    ' single-instance and online-connection check used by the download.
    task.StrategyDelegate = New SingleTask.strategyFunction(AddressOf UploadProgramThread)
    mUploadStatus = 0
    mUploadPercent = 0
    If Not (mThreadManager.Contains("UploadProgram") Or mThreadManager.Contains("UploadProgram") Or mOnlineList.Count = 0) Then
      mCancelRequest = False
      mThreadManager.Start(invokeId, task)
      result = True
    Else
      result = False
    End If

    Return result
  End Function

  Public Function ProgramEepromRequest(ByVal invokeId As String, ByVal cmd As Short) As Boolean _
    Implements IMotorProgrammingInfo.ProgramEepromRequest
    If mProtectedConnection Then
      MessageBox.Show(My.Resources.Strings.FunctionNotSupported, mDeviceName & My.Resources.Strings.ProtectedDeviceSuffix, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Return False
    End If

    Dim mainComm As DtmCommunication
    Dim result As Boolean = False
    mainComm = Nothing
    Dim clearData As PrgCodeDataTbl
    Dim task As SingleTask

    For Each comm As DtmCommunication In OnlineList.Values
      If comm.Tag = "Main" Then
        mainComm = comm
      End If
    Next

    ' Command 2 clears the program by downloading GetClearData through the normal download thread
    ' and guard. Commands 1 and 0 send EepromReq with that value synchronously, and any other
    ' value returns False.
    Select Case cmd
      Case 2
        task = New SingleTask("ProgramDownloadThread")
        clearData = mProgrammingCommon.GetClearData()
        task.Argument = mProgrammingCommon.PrgCodeDataToByteList(clearData)
        task.StrategyDelegate = New SingleTask.strategyFunction(AddressOf DownloadProgramThread)
        mDownloadStatus = 0
        mDownloadPercent = 0
        If Not (mThreadManager.Contains("ProgramDownloadThread") Or mThreadManager.Contains("ProgramDownloadThread") Or mOnlineList.Count = 0) Then
          mCancelRequest = False
          mThreadManager.Start(invokeId, task)
          result = True
        Else
          result = False
        End If
      Case 1
        ' AndAlso skips the call when no Main connection exists, so the result is False rather
        ' than an exception.
        result = Not IsNothing(mainComm) AndAlso mainComm.EzSQCommandRun(BasicCommunication.EzSQCommands.EepromReq, 1)
      Case 0
        result = Not IsNothing(mainComm) AndAlso mainComm.EzSQCommandRun(BasicCommunication.EzSQCommands.EepromReq, 0)
      Case Else
        result = False
    End Select

    Return result
  End Function

  Public Function ProgramRunRequest(ByVal cmd As Short) As Boolean Implements IMotorProgrammingInfo.ProgramRunRequest
    If mProtectedConnection Then
      MessageBox.Show(My.Resources.Strings.FunctionNotSupported, mDeviceName & My.Resources.Strings.ProtectedDeviceSuffix, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Return False
    End If

    Dim mainComm As DtmCommunication
    Dim result As Boolean = False
    mainComm = Nothing

    For Each comm As DtmCommunication In OnlineList.Values
      If comm.Tag = "Main" Then
        mainComm = comm
      End If
    Next

    ' Only 0, 1 and 2 are forwarded as the ProgramRunReq argument; other values return False
    ' without contacting the device.
    Select Case cmd
      Case 1
        result = Not IsNothing(mainComm) AndAlso mainComm.EzSQCommandRun(BasicCommunication.EzSQCommands.ProgramRunReq, 1)
      Case 2
        result = Not IsNothing(mainComm) AndAlso mainComm.EzSQCommandRun(BasicCommunication.EzSQCommands.ProgramRunReq, 2)
      Case 0
        result = Not IsNothing(mainComm) AndAlso mainComm.EzSQCommandRun(BasicCommunication.EzSQCommands.ProgramRunReq, 0)
      Case Else
        result = False
    End Select

    Return result
  End Function

  Public Function GetProgramRunStatus(ByRef prgrunstatus As ProgramRunStatus) As Boolean
    ' Unlike the other program calls, a protected connection returns False here without showing a
    ' message.
    If mProtectedConnection Then
      Return False
    End If

    Dim result As Boolean = False
    prgrunstatus = New ProgramRunStatus()
    Dim runCount As Integer
    Dim statusText As String
    Dim statusCode As Integer
    Dim taskCount As Short
    Dim hexText As String
    Dim i As Integer, singleCount As Integer
    Dim singleText As String
    Dim singleCode As Integer
    Dim singleHex As String

    ' ProgramStatus is a hex text read in four-character fields as hexadecimal via the &H prefix.
    ' With several tasks, chars 0-3 hold the task count, task i's state is at 4+i*4 and its run
    ' count at 24+i*4. With two tasks, the states sit at 4-7 and 8-11 and the counts at 24-27 and
    ' 28-31.
    If 1 < TaskMax Then
      If Not IsNothing(ProgramStatus) Then
        If 22 < ProgramStatus.Length Then
          ' Joining the two two-character pieces gives the same four characters as the substring
          ' starting at 0.
          hexText = ProgramStatus.Substring(0, 2) & ProgramStatus.Substring(2, 2)
          taskCount = mProgrammingCommon.strToShort("&H" & hexText)
          prgrunstatus.prgStatus = New List(Of String)
          prgrunstatus.prgCounts = New List(Of Integer)
          If 0 < taskCount Then
            For i = 0 To taskCount - 1
              hexText = ProgramStatus.Substring(4 + i * 4, 2) & ProgramStatus.Substring(6 + i * 4, 2)
              statusCode = mProgrammingCommon.strToShort("&H" & hexText)
              ' Codes 0 and 3 both map to "STOP", 2 to "BP STOP", 4 to "TRIP", and any other code
              ' to "-".
              If statusCode = 0 Then
                statusText = "STOP"
              ElseIf statusCode = 1 Then
                statusText = "RUN"
              ElseIf statusCode = 2 Then
                statusText = "BP STOP"
              ElseIf statusCode = 3 Then
                statusText = "STOP"
              ElseIf statusCode = 4 Then
                statusText = "TRIP"
              Else
                statusText = "-"
              End If
              prgrunstatus.prgStatus.Add(statusText)
              hexText = ProgramStatus.Substring(24 + i * 4, 2) & ProgramStatus.Substring(26 + i * 4, 2)
              runCount = mProgrammingCommon.strToShort("&H" & hexText)
              prgrunstatus.prgCounts.Add(runCount)
            Next
          End If
        End If
      End If
    ElseIf Not IsNothing(ProgramStatus) AndAlso 8 <= ProgramStatus.Length Then
      singleHex = ProgramStatus.Substring(0, 2) & ProgramStatus.Substring(2, 2)
      singleCount = mProgrammingCommon.strToShort("&H" & singleHex)
      singleHex = ProgramStatus.Substring(4, 2) & ProgramStatus.Substring(6, 2)
      singleCode = mProgrammingCommon.strToShort("&H" & singleHex)
      If singleCode = 0 Then
        singleText = "STOP"
      ElseIf singleCode = 1 Then
        singleText = "RUN"
      ElseIf singleCode = 2 Then
        singleText = "BP STOP"
      ElseIf singleCode = 3 Then
        singleText = "STOP"
      ElseIf singleCode = 4 Then
        singleText = "TRIP"
      Else
        singleText = "-"
      End If
      prgrunstatus.prgStatus = New List(Of String)
      prgrunstatus.prgStatus.Add(singleText)
      prgrunstatus.prgCounts = New List(Of Integer)
      prgrunstatus.prgCounts.Add(singleCount)
    End If

    ' Success means the lists were created. It is False when ProgramStatus is missing or too
    ' short, and True in the multi-task path even when the task count is 0.
    result = Not IsNothing(prgrunstatus.prgStatus)
    Return result
  End Function

  Public Function SetPassword(ByVal cmd As Short, ByVal passwd As String, ByRef status As Short) As Boolean
    If mProtectedConnection Then
      MessageBox.Show(My.Resources.Strings.FunctionNotSupported, mDeviceName & My.Resources.Strings.ProtectedDeviceSuffix, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
      Return False
    End If

    Dim mainComm As DtmCommunication
    Dim result As Boolean = False
    mainComm = Nothing

    For Each comm As DtmCommunication In OnlineList.Values
      If comm.Tag = "Main" Then
        mainComm = comm
      End If
    Next

    If Not IsNothing(mainComm) Then
      ' Command 268 carries cmd and passwd to the Main connection. status is passed on by
      ' reference so that call can set it.
      result = mainComm.EzSQCommandRun(268, cmd, passwd, status)
    Else
      result = False
    End If

    Return result
  End Function

  ''' <summary>
  ''' This flag is cleared by every task start in this file, and callers can set or read it through
  ''' this property.
  ''' </summary>
  Public Property CancelRequestStatus() As Boolean
    Get
      Return mCancelRequest
    End Get
    Set(ByVal value As Boolean)
      mCancelRequest = value
    End Set
  End Property

End Class
