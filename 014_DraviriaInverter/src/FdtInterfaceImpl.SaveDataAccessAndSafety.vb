Imports System.IO
Imports System.Threading
Imports Jigfdt
Imports Jigfdt.Fdt100
Imports Draviria.DeviceSchema
Imports Draviria.MotorProgrammingCommon

Partial Public Class FdtInterfaceImpl
    Implements COMInterop.UCOMIPersistStreamInit,
        Fdt100.IDtm,
        Fdt100.IDtmApplication,
        Fdt100.IDtmActiveXInformation,
        Fdt100.IDtmInformation,
        Fdt100.IDtmOnlineDiagnosis,
        Fdt100.IDtmParameter,
        Fdt100.IFdtCommunicationEvents,
        Fdt100.IDtmSingleDeviceDataAccess,
        Fdt100.IFdtEvents,
        Fdt100.IDtmOnlineParameter,
        Fdt100.IDtmSingleInstanceDataAccess,
        Draviria.MotorProgrammingInfo.IMotorProgrammingInfo,
        Draviria.DtmCustomInterface.IUserTemplate,
        Draviria.InvSafetyTransaction.IInvSafetyTransaction

#Region "Custom"

    ''' <summary>Save</summary>
    ''' <summary>Save project data from FDT framework</summary>
    ''' <param name="pStm">target stream</param>
    ''' <param name="fClearDirty">not used</param>
    ''' <remarks>
    ''' Output stream contains binary serialized key/value pair
    '''    Key is data name, Value is data object
    ''' 
    ''' <Data Name>        <Key String>    <Value Object Type>
    '''   DTM Version        mVersion        System.String
    ''' </remarks>
    Public Overloads Sub Save(ByVal pStm As System.Runtime.InteropServices.UCOMIStream, ByVal fClearDirty As Boolean) Implements COMInterop.UCOMIPersistStreamInit.Save
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::Save")
        ' This is an outcome of problem report KIDTM-109.
        ' The version of Save and Load operation is saved in 
        ' the project file from this release.
        If pStm Is Nothing Then
            Exit Sub
        End If

        ' This runs at most once while mProtocolIdFixed stays True. The protocol is resolved
        ' first, and then the Modbus info, parameter hierarchy, values and online data are
        ' rebuilt from it, so the state saved below matches that protocol.
        If mProtocolIdFixed = False Then
            ' IPersistStream.Save() can be called from the FDT 
            ' framework before IDtm.Connect() in some cases.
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

        ' To save project data, first I wrote the data size, then 
        ' wrote the project data to the output stream. Unfortunately
        ' length property of the output stream is 0 and value of 
        ' seek operation 4(write int32 number) is error.
        ' So I wrote stream stream to the output stream then get 
        ' the length of the stream then write the 
        ' data size to the output stream.
        Dim sm As Stream = New MemoryStream()
        Dim bArry As Byte()
        Dim streamLength As Long
        Dim bf As System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim version As String

        Try
            bf = New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
            ' These keys are the names stored in the project file. Hashtable.Add throws on a
            ' duplicate key, so each name may appear only once.
            Dim hashtable As New Hashtable
            version = _
                System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
            hashtable.Add("mVersion", version)
            hashtable.Add("mDeviceName", mDeviceName)
            hashtable.Add("mDeviceType", mDeviceType)
            hashtable.Add("mProtocolList", mProtocolList)
            hashtable.Add("mProtocolId", mProtocolId)
            hashtable.Add("mInvType", mInvType)
            hashtable.Add("mEndianFlag", mEndianFlag)
            hashtable.Add("mOnlineParameter", mOnlineParameter)
            hashtable.Add("InvTypeInfoIndex", InvTypeInfoIndex)
            Dim paraminfo As ParamInfoTbl
            ' Both lists are cleared and rebuilt from the current ParamInfo on every save, so
            ' repeated saves do not accumulate entries.
            mParamInfoList.Clear()
            For i As Integer = 0 To mInvInfoCls.INVInfo.ParamInfo.Length - 1
                paraminfo.Identifier = mInvInfoCls.INVInfo.ParamInfo(i).Identifier
                paraminfo.SetFlag = mInvInfoCls.INVInfo.ParamInfo(i).UserFlag
                paraminfo.SetDisp = mInvInfoCls.INVInfo.ParamInfo(i).UserDisp
                paraminfo.SetValue = mInvInfoCls.INVInfo.ParamInfo(i).UserValue
                mParamInfoList.Add(paraminfo)
            Next
            hashtable.Add("mParamInfoList", mParamInfoList)
            ' mInvClass and mInvClassSub are refreshed from mReadInvInfo here. The saved
            ' values therefore follow the read inverter info rather than whatever the fields
            ' held before.
            mInvClass = mReadInvInfo.INVInfo.InvClass
            hashtable.Add("mInvClass", mInvClass)
            mInvClassSub = mReadInvInfo.INVInfo.InvClassSub
            hashtable.Add("mInvClassSub", mInvClassSub)
            hashtable.Add("mInvTypeInfo", mInvTypeInfo)
            hashtable.Add("UserDefinedBus", mParameter.UserDefinedBus)
            hashtable.Add("UserDefinedBusTCP", mParameter.UserDefinedBusTCP)

            hashtable.Add("UserTemplateData", mUserTemplate.Save)
            hashtable.Add("mParamFastAccessEnable", mParameter.ParamFastAccessEnable)
            Dim commenttable As CommentTbl
            mCommentList.Clear()
            ' This walks the same ParamInfo array as the loop above, so mCommentList and
            ' mParamInfoList hold the same identifiers in the same order.
            For index As Integer = 0 To mInvInfoCls.INVInfo.ParamInfo.Length - 1
                commenttable.Identifier = mInvInfoCls.INVInfo.ParamInfo(index).Identifier
                commenttable.Comment = _
                    mParameter.VariableList.Item(commenttable.Identifier).label
                mCommentList.Add(commenttable)
            Next index
            hashtable.Add("mCommentList", mCommentList)
            hashtable.Add("mProjectGraphSettings", GraphSettings)

            bf.Serialize(sm, hashtable)
            ' Serialize leaves the position at the end of the stream, and Read would return
            ' nothing from there. So the stream is rewound first.
            sm.Seek(0, SeekOrigin.Begin)
            streamLength = sm.Length
            ' VB array bounds are inclusive, so ReDim bArry(streamLength) allocates one
            ' element more than the stream length. For a 100-byte stream the array has 101
            ' elements, and only the first 100 are passed to Write. Converting the Long length
            ' to Integer throws OverflowException for streams above Int32.MaxValue bytes.
            ReDim bArry(CType(streamLength, Integer))
            Dim readLength As Integer = sm.Read(bArry, 0, CType(streamLength, Integer))
            ' Only the serialized bytes are written. Passing IntPtr.Zero means the count
            ' actually written is not reported back.
            pStm.Write(bArry, CType(streamLength, Integer), IntPtr.Zero)
        Catch ex As Exception
            ' The error is shown to the user and then rethrown, so the framework still sees
            ' the save fail. The memory stream is closed in Finally either way.
            MsgBox(ex.Message & vbLf & ex.StackTrace, MsgBoxStyle.Critical, ex.Source)
            Throw
        Finally
            sm.Close()
        End Try

        ' This is reached only when every step above succeeded. An exception or a Nothing
        ' stream leaves mbRequiresSave as it was.
        mbRequiresSave = False

    End Sub
#End Region

#Region "IDtmSingleInstanceDataAccess"

    ''' <summary>IDtmSingleInstanceDataAccessGetItemList</summary>
    ''' <remarks>
    ''' An argument is not needed to get a template.
    ''' A return value of this method is XML format string.
    ''' I specify DTM/xsd/DTMItem.xsd file path name at root tag in the returned xml data.
    ''' </remarks>
    Public Overloads Function GetItemList() As String Implements Fdt100.IDtmSingleInstanceDataAccess.GetItemList
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleInstanceDataAccess::GetItemList")
        Dim xml As String
        xml = DocTemplate.ReadXmlTextFile("InverterItemListInfo.xml")
        Return xml
    End Function

    ''' <summary>IDtmSingleInstanceDataAccessRead</summary>
    ''' <param name="itemSelectionList"></param>
    ''' <returns>Read System DTM data then return value with xml format</returns>
    ''' <remarks>
    ''' An argument is a list of item selection.
    ''' A return value of the method is XML format string.
    ''' </remarks>
    Public Overloads Function Read(ByVal itemSelectionList As String) As String _
        Implements Fdt100.IDtmSingleInstanceDataAccess.Read

        Dim ItemName As IList(Of String) = New List(Of String)
        'Initialize Temporary DtmOnlineParameter class instance.
        Dim tempDtmOnlinePrameterClass As New DtmOnlineParameter(Me)
        ' The first instance only parses the selection into item names. The second builds the
        ' reply for those names from mOnlineParameter.ValueItemList.
        tempDtmOnlinePrameterClass.Init(itemSelectionList)
        ItemName = tempDtmOnlinePrameterClass.TakeSelectionItem()
        ' Read value data from dtm.
        Dim tempDtmOnlineParamClass As New DtmOnlineParameter(Me)
        tempDtmOnlineParamClass.Init(ItemName, mOnlineParameter.ValueItemList)

        Dim xml As String = tempDtmOnlineParamClass.GetValueXmlDocument()

        Return xml
    End Function

    ''' <summary>IDtmSingleInstanceDataAccessWrite</summary>
    ''' <param name="itemList"></param>
    ''' <returns>Write data to System DTM after that returns IFdtEvents value with xml format</returns>
    ''' <remarks>
    ''' An argument is a list of item with xml format.
    ''' A return value of the method is XML format string.
    ''' </remarks>
    Public Overloads Function Write(ByVal itemList As String) As String Implements Fdt100.IDtmSingleInstanceDataAccess.Write
        Dim xml As String = DocTemplate.ReadXmlTextFile("InverterItemListValue.xml")
        ' The change event is raised only when the container implements
        ' IDtmSingleInstanceDataAccessEvents.
        If TypeOf mIFdtContainer Is IDtmSingleInstanceDataAccessEvents Then

            ' to notify the status whether item list is changed.
            CType(mIFdtContainer, IDtmSingleInstanceDataAccessEvents).OnInstanceItemListChanged(mSystemTag)

        End If
        Return xml
    End Function


#End Region
    ' End using IDtmSingleInstanceDataAccess


#Region "IDtmActiveXInformation"

    ''' <summary>IDtmActiveXInformationGetActiveXGuid</summary>
    ''' <param name="functionCall"></param>
    ''' <returns>Returns GUID of ActiveX which has feature of function name in argument.</returns>
    ''' <remarks>
    ''' An argument must be DTMFunctionCallSchema xml data.
    ''' A return value of this method is GUID format string.
    ''' </remarks>
    Public Overloads Function GetActiveXGuid(ByVal functionCall As String) As String Implements Fdt100.IDtmActiveXInformation.GetActiveXGuid
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXInformation::GetActiveXGuid")

        Dim guid As String = String.Empty
        Dim serialize As DeviceSchema.DTMFunctionCallSchema
        Try
            serialize = New DeviceSchema.DTMFunctionCallSchema()
            ' Deserialize values from string. 
            serialize.Deserialize(functionCall)

            ' Items(0) and FDTFunctionCall(0) must exist. An empty call throws, and the
            ' exception is rethrown to the caller.
            If serialize.Items(0).FDTFunctionCall(0).functionIdSpecified = False Then
                Return String.Empty
            End If

            'In order to compare to the functionId list, and return the specific GUID
            Select Case serialize.Items(0).FDTFunctionCall(0).functionId
                Case 2
                    guid = "BE2BC275-EFFC-4d07-B3ED-9E7E2610A821"
                    Exit Select
                Case 3
                    Exit Select
                Case 4
                    Exit Select
                Case 5
                    Exit Select
                Case 6
                    guid = "AE9761B0-7848-48f5-9EDD-F8E1881052D0"
                    Exit Select
                Case 7
                    guid = "ACA4E248-922F-4f40-81CE-8AB546A02488"
                    Exit Select
                Case 8
                    Exit Select
                Case 9
                    Exit Select
                Case 10
                    Exit Select
                Case 11
                    Exit Select
                Case 12
                    guid = "6F48B291-2ACE-4172-A5DD-6E05381245A8"
                    Exit Select
            End Select

        Catch ex As Exception
            ' Something wrong is happened.
            Throw
        End Try

        Return guid
    End Function

    ''' <summary>IDtmActiveXInformationGetActiveXProgId</summary>
    ''' <param name="functionCall"></param>
    ''' <returns>Returns ProgId of ActiveX which has feature of function name in argument.</returns>
    ''' <remarks>
    ''' An argument must be DTMFunctionCallSchema xml data.
    ''' A return value of this method is ProgId format string (Group name + component name).
    ''' </remarks>
    Public Overloads Function GetActiveXProgId(ByVal functionCall As String) As String Implements Fdt100.IDtmActiveXInformation.GetActiveXProgId
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXInformation::GetActiveXProgId")

        Dim progId As String = String.Empty
        Dim serialize As DeviceSchema.DTMFunctionCallSchema
        Try
            serialize = New DeviceSchema.DTMFunctionCallSchema()
            ' Deserialize values from string. 
            serialize.Deserialize(functionCall)

            If serialize.Items(0).FDTFunctionCall(0).functionIdSpecified = False Then
                Return String.Empty
            End If

            'In order to compare to the functionId list, and return the specific activeX ProgId
            Select Case serialize.Items(0).FDTFunctionCall(0).functionId
                Case 2
                    progId = "RunStatus"
                    Exit Select
                Case 3
                    Exit Select
                Case 4
                    Exit Select
                Case 5
                    Exit Select
                Case 6
                    ' These ProgIds come from full type names, so renaming or moving those
                    ' form classes changes the ProgId the framework receives.
                    progId = GetType(Trans.ParameterTranslatorCsvForm).FullName
                    Exit Select
                Case 7
                    progId = GetType(Trace.Forms.MainForm).FullName
                    Exit Select
                Case 8
                    Exit Select
                Case 9
                    Exit Select
                Case 10
                    Exit Select
                Case 11
                    Exit Select
                Case 12
                    progId = "DataConverter"
                    Exit Select
            End Select
        Catch ex As Exception
            ' Something wrong is happened.
            Throw
        End Try
        Return progId
    End Function

#End Region
    ' End using IDtmActiveXInformation

    Public Overloads Function SafetyTransaction(sendHexText As String, ByRef recvHexText As String, Optional ByVal millisecondsTimeout As Integer = 6000) As Boolean Implements Draviria.InvSafetyTransaction.IInvSafetyTransaction.SafetyTransaction
        Dim result As Boolean = False

        Try
            ' Nothing is sent unless at least one connection is online. Otherwise the result
            ' stays False.
            If GetChannelState() = 1 Then
                For Each dc As DtmCommunication In mOnlineList.Values
                    If dc.Online Then
                        Dim rid As String = String.Empty
                        Dim recvLenght As Integer = 0
                        Dim result2 As CommunicationResult = Nothing
                        ' Only the first online connection is used, and every path below
                        ' leaves the loop. CStr(&H301) passes the decimal text "769" as the
                        ' first argument.
                        rid = dc.TransactionRequest(CStr(&H301), "", sendHexText)
                        result2 = dc.CommandResponseWait(rid, millisecondsTimeout)
                        If result2 Is Nothing Then
                            Exit For
                        End If

                        ' Two hex characters make one byte, so an accepted reply is 128
                        ' characters, that is 64 bytes. Any other length fails and leaves
                        ' recvHexText unset. An odd-length reply is rejected as well.
                        recvLenght = CType(result2.ReceiveData.Length / 2, Integer)
                        If recvLenght <> 64 Or result2.ReceiveData.Length Mod 2 <> 0 Then
                            Exit For
                        End If

                        recvHexText = result2.ReceiveData
                        result = True
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so the caller only sees False.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            result = False
        End Try


        Return result
    End Function

    Public Function GetDeviceName() As String Implements Draviria.InvSafetyTransaction.IInvSafetyTransaction.GetDeviceName
        Dim _deviceName As String = "Unknown"
        Try
            'change language
            My.Application.ChangeUICulture(mCulture.Name)
            _deviceName = Me.mDeviceName

        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            ' On failure the caller receives Nothing, not "Unknown".
            _deviceName = Nothing
        End Try

        Return _deviceName
    End Function

    ''' <summary>
    ''' Calling by SCE project
    ''' </summary>
    ''' <returns>true if ok</returns>
    ''' <remarks></remarks>
    Public Function ChannelConnect() As Boolean Implements Draviria.InvSafetyTransaction.IInvSafetyTransaction.ChannelConnect
        Dim result As Boolean = True
        Try
            'change language
            My.Application.ChangeUICulture(mCulture.Name)

            Dim rootNode As IDtm
            Dim xmlParentNodes As String
            ' This takes the first system tag of the first parent list of this DTM. If any
            ' level is missing, the indexing throws and the method returns False.
            xmlParentNodes = CType(mIFdtContainer, IFdtTopology).GetParentNodes(mSystemTag)
            Dim list As New DTMSystemTagListSchema()
            list.Deserialize(xmlParentNodes)
            Dim parentSystemtagUnit As String = CType(CType(list.Items.GroupInDTMSystemTagListSchemaFDT, Object())(0), DTMSystemTagListSchemaDtmParentList).DtmSystemTagList(0).DtmSystemTag(0).systemTag
            ' The parent DTM obtained here is released below once its channels have been
            ' examined.
            Dim chanelForConnection As IFdtCommunication = Nothing
            rootNode = CType(mIFdtContainer, IFdtTopology).GetDtmForSystemTag(parentSystemtagUnit)
            Try

            ' access to the root node of the unit device
            Dim channels As IFdtChannelCollection = CType(rootNode, IDtmChannel).GetChannels()
            ' leave channel to access the list of protocols
            ' get supported protocols from communication objects
            Dim channel As IFdtCommunication = Nothing
            ' The inner Exit For leaves only the bus category loop. The outer loop keeps
            ' going, so the last channel with a matching category is the one connected.
            For Each channel In channels
                Dim _isProtocolsSupport As Boolean    'flag to identify whether DTM has been support SCI protocol
                Dim _supportProtocols As String = channel.GetSupportedProtocols()
                Dim protocolFolders As String(,) = {{"fdt", "FDTDataTypesSchema.xml"}, {"", "DTMProtocolsSchema.xml"}}
                Dim protocolSchema As New XdrXmlDocument(protocolFolders, mSchemaPath)

                ' Channels whose protocol list does not load against these schemas are
                ' skipped.
                _isProtocolsSupport = protocolSchema.LoadXmlDoc(_supportProtocols)
                If _isProtocolsSupport Then
                    Dim attributeValues As String() = protocolSchema.GetAttributesValue("//fdt:BusCategory/@busCategory")
                    For Each value As String In attributeValues
                        ' A channel qualifies if any of its bus categories equals one of these
                        ' four GUIDs, compared case-insensitively.
                        If (String.Compare(value, "45680831-E2ED-4f7e-AC84-67C093307127", StringComparison.InvariantCultureIgnoreCase) = 0) _
                            Or (String.Compare(value, "59629a40-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0) _
                             Or (String.Compare(value, "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2", StringComparison.InvariantCultureIgnoreCase) = 0) _
                            Or (String.Compare(value, "59629a41-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0) Then
                            chanelForConnection = channel
                            Exit For
                        End If
                    Next
                End If
            Next
            Finally
                CType(mIFdtContainer, IFdtTopology).ReleaseDtmForSystemTag(parentSystemtagUnit)
            End Try

            ' Establish connection to the Stream
            result = SetCommunication(chanelForConnection)

            ' The array starts with two elements. It is resized to the number of online
            ' connections before use and is never waited on when nothing is online.
            Dim waitHandles As WaitHandle() = New WaitHandle(1) {}
            Dim isOnline As Boolean = False
            ' Handles are collected under the lock and waited on outside it, so mOnlineList is
            ' not held locked during the wait.
            SyncLock mOnlineList
                If mOnlineList.Count > 0 Then
                    isOnline = True
                    Array.Resize(waitHandles, mOnlineList.Count)
                    Dim index As Integer = 0
                    For Each dc As DtmCommunication In mOnlineList.Values
                        waitHandles(index) = dc.InvSafetyWaitState
                        index += 1
                    Next
                End If
            End SyncLock
            If isOnline Then
                Dim timeout As Integer = 10000
                ' This waits up to 10000 ms for every connection to signal, and a timeout
                ' turns the result False even if SetCommunication succeeded. WaitAll with
                ' several handles throws NotSupportedException on an STA thread, and that also
                ' ends as False.
                If WaitHandle.WaitAll(waitHandles, timeout) = False Then
                    result = False
                End If
            End If

        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Calling by SCE project
    ''' </summary>
    ''' <returns>true if ok</returns>
    ''' <remarks></remarks>
    Public Function ChannelDisconnect() As Boolean Implements Draviria.InvSafetyTransaction.IInvSafetyTransaction.ChannelDisconnect
        Dim result As Boolean = True

        Try
            ' Dispose online item
            'change language
            My.Application.ChangeUICulture(mCulture.Name)

            ' With nothing online this returns True without releasing anything.
            If GetChannelState() = 1 Then
                For Each dc As DtmCommunication In mOnlineList.Values
                    If dc.Online Then
                        ' The release is called once for the whole DTM, however many
                        ' connections are online.
                        result = FuncPrepareToReleaseCommunication()
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            result = False
        End Try

        Return result
    End Function

    Public Function GetChannelState() As Long Implements Draviria.InvSafetyTransaction.IInvSafetyTransaction.GetChannelState
        ' The result is 1 when any connection is online, and 0 otherwise or on error.
        Dim result As Long = 0
        Try
            'change language
            My.Application.ChangeUICulture(mCulture.Name)

            For Each dc As DtmCommunication In mOnlineList.Values
                If dc.Online Then
                    result = 1
                    Exit For
                End If
            Next
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            result = 0
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Calling by SCE project
    ''' </summary>
    ''' <param name="lockTgt">lock target list</param>
    ''' <param name="sftflag">safety conditions list</param>
    ''' <param name="rte">RTE setting from SCE</param>
    ''' <returns>value use as 0: Safety, 1: UnSafety, 2,255: Try later</returns>
    ''' <remarks></remarks>
    Public Function SFTCheck(ByVal lockTgt() As Byte, ByVal sftflag() As Byte, ByVal rte As Boolean) As Integer _
        Implements Draviria.InvSafetyTransaction.IInvSafetyTransaction.SFTCheck
        Dim i As Integer  ' counter integer
        Dim safety As Integer ' result variable from safety conditions
        Dim flag As Byte   ' safety conditions index variable
        Dim isSetFlag As Boolean = False  ' read get check flag for case=1 next log

        ' base condition check for not running interter with RTE off 
        If rte = False And mStatusInfo.runStatus <> InvInfoCls.INVInfo.StopCode Then
            safety = 2
        Else
            safety = 0
        End If
        'base on the first and second logic (1), (2) of KIDCD-564 base condition. 
        'get flag  with current lock target by this pushed version.
        ' find for each of current lock target.
        If Not IsNothing(lockTgt) Then
            ' Each entry equal to SFTData is checked in order, and the flag at the same
            ' position decides it. Flag 0 gives 1, and flag 2 while running gives 0, replacing
            ' the base 2. Any other case keeps the result and goes on to the next match.
            ' Example: RTE off, running, lockTgt {3, 5}, SFTData 5 and sftflag {1, 2} give 0;
            ' with sftflag {1, 0} the result is 1.
            For i = 0 To lockTgt.Length - 1
                If mStatusInfo.SFTData = lockTgt(i) Then

                    If Not IsNothing(sftflag) Then
                        ' invert safety condition with sft lock target
                        If i < sftflag.Length Then
                            flag = sftflag(i)
                        Else
                            flag = 0
                        End If
                    Else
                        flag = 0
                    End If

                    ' check zero enabled on , display "UnSafty" message.
                    If flag = 0 Then
                        safety = 1
                        Exit For
                    ElseIf flag = 1 And isSetFlag Then
                        safety = 1
                        Exit For
                    ElseIf flag = 2 And mStatusInfo.runStatus <> InvInfoCls.INVInfo.StopCode Then
                        'enable with status of running monitor
                        safety = 0
                        Exit For
                    End If
                End If
            Next
        End If

        Return safety
    End Function

    ''' <summary>
    ''' Calling by SCE project
    ''' </summary>
    ''' <param name="sLockTargetMultiArr">lock target list for SJP1</param>
    ''' <param name="nSFTFlagArr">safety conditions list</param>
    ''' <param name="bRTE">RTE setting from SCE</param>
    ''' <returns>value use as 0: Safety, 1: UnSafety, 2,255: Try later</returns>
    ''' <remarks></remarks>
    Public Function SFTCheckMultiSJP1(ByVal sLockTargetMultiArr() As String, ByVal nSFTFlagArr() As Byte, ByVal bRTE As Boolean) As Integer _
        Implements Draviria.InvSafetyTransaction.IInvSafetyTransaction.SFTCheckMultiSJP1
        Dim nSafety As Integer
        Dim i As Integer = 0
        Dim nFlag As Integer = 0
        Dim sLockFirst As String = ""
        Dim sLockSecond As String = ""
        Dim sLock As String

        ' base condition check for not running interter with RTE off 
        If bRTE = False And mStatusInfo.runStatus <> InvInfoCls.INVInfo.StopCode Then
            nSafety = 2
            Return nSafety
        End If
        nSafety = 0
        'base on the first and second logic (1), (2) of KIDCD-564 base condition. 
        'get flag  with current lock target by this pushed version.
        ' find for each of current lock target.
        If IsNothing(sLockTargetMultiArr) Then
            Return nSafety
        End If

        If IsNothing(nSFTFlagArr) Then
            Return nSafety
        End If

        If mStatusInfo.SFTData = 0 Then
            nSafety = 0
            Return nSafety
        End If

        sLockFirst = ""
        sLockSecond = ""
        i = 0
        nFlag = 0
        For Each sLock In sLockTargetMultiArr
            ' Each entry is read as two digits at positions 0-1 and two at 3-4. For example,
            ' an entry with first pair "05" and second pair "03" matches SFTData 5 with
            ' SFTDataSecond 3. Entries shorter than five characters, or with non-numeric
            ' pairs, throw, and nothing here catches it.
            sLockFirst = sLock.Substring(0, 2)
            sLockSecond = sLock.Substring(3, 2)
            ' i advances on every entry that does not match, so it always equals the entry's
            ' position. nSFTFlagArr must therefore reach at least the matching position.
            ' Entries whose first pair is "00" never match.
            If sLockFirst = "00" Then
                i = i + 1
            ElseIf mStatusInfo.SFTData = Convert.ToInt64(sLockFirst) And mStatusInfo.SFTDataSecond = Convert.ToInt64(sLockSecond) Then
                ' The first match decides the result: flag 0 gives 1 and any other flag gives
                ' 0.
                nFlag = nSFTFlagArr(i)
                If nFlag = 0 Then
                    nSafety = 1
                    Exit For
                Else
                    'enable with status of running monitor
                    nSafety = 0
                    Exit For
                End If

            Else
                i = i + 1
            End If

        Next
        Return nSafety

    End Function

#Region "IMotorProgrammingInfo"

    ''' <summary>
    ''' IMotorProgrammingInfoGetProgrammingInfo
    ''' </summary>
    ''' <returns>programmingTbl = return saved parametor for communication between SW programming and DTM. </returns>
    ''' <remarks></remarks>
    Function GetProgrammingInfo() As ProgrammingInfo _
       Implements Draviria.MotorProgrammingInfo.IMotorProgrammingInfo.GetProgrammingInfo
        Return mProgrammingCommon.programmingTbl
    End Function
    ''' <summary>
    ''' IMotorProgrammingInfoDownloadProgram
    ''' </summary>
    ''' <param name="invokeId"></param>
    ''' <param name="prgcodedata"></param>
    ''' <returns>True if could call download process.</returns>
    ''' <remarks>
    ''' Check download status is NG or busy. If not, continue button banks, function and program.
    ''' </remarks>
    Function DownloadProgram(ByVal invokeId As String, _
                             ByVal prgcodedata As PrgCodeDataTbl) As Boolean _
       Implements Draviria.MotorProgrammingInfo.IMotorProgrammingInfo.DownloadProgram
        SharedResource.trace.TraceEvent(TraceEventType.Information, _
                                        0, _
                                        "IEzSQProgrammingInfo::DownloadProgram  ")
        ' A protected connection refuses the download before any program status is read.
        If mProtectedConnection = True Then
            MessageBox.Show(My.Resources.Strings.FunctionNotSupported, mDeviceName & My.Resources.Strings.ProtectedDeviceSuffix, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Dim runProgramData As ProgramRunStatus = Nothing
        Dim taskProgramDownloader As SingleTask
        Dim download As Boolean
        Dim prgSts As String

        GetProgramRunStatus(runProgramData)
        ' Any program reporting "RUN" blocks the download.
        For Each prgSts In runProgramData.prgStatus
            If prgSts = "RUN" Then
                MsgBox(My.Resources.Strings.DownloadErrorEzSQRun, MsgBoxStyle.Critical Or _
                    MsgBoxStyle.SystemModal)
                Return False
            End If
        Next

        download = False
        ' 
        ' When DTM has not start download process.
        ' 
        taskProgramDownloader = New SingleTask("ProgramDownloadThread")
        ' Keep data for download process
        mProgrammingCommon.ULPrgCodeData = mProgrammingCommon.copyPrgCodeData(prgcodedata)
        ' copy data 
        taskProgramDownloader.Argument = _
            mProgrammingCommon.PrgCodeDataToByteList( _
                mProgrammingCommon.ULPrgCodeData)
        taskProgramDownloader.StrategyDelegate = AddressOf DownloadProgramThread
        ' Set thread status
        mDownloadStatus = 0
        mDownloadPercent = 0
        ' The thread starts only when none named ProgramDownloadThread is registered and at
        ' least one connection exists. A True result means the thread was started, not that
        ' the download finished.
        If (mThreadManager.Contains("ProgramDownloadThread") Or _
            mThreadManager.Contains("ProgramDownloadThread")) = False And _
            mOnlineList.Count <> 0 Then
            mCancelRequest = False
            ' Start thread for download
            mThreadManager.Start(invokeId, taskProgramDownloader)
            download = True
        Else
            download = False
        End If
        Return download
    End Function

    ''' <summary>
    ''' Trigger call from SW programming 
    ''' send data to programming common to decorde data and write to inverter. 
    ''' </summary>
    ''' <param name="dlgrslt"></param>
    ''' <remarks></remarks>
    Public Overloads Sub DownloadProgramEnding(ByVal dlgrslt As DialogResult) _
        Implements Draviria.MotorProgrammingInfo.IMotorProgrammingInfo.DownloadProgramEnding
        Try
            ' Only an OK result leads to the write question, and any other result does
            ' nothing.
            If dlgrslt = DialogResult.OK Then

                Dim result As DialogResult = MessageBox.Show(My.Resources.Strings.SaveCheck, _
                                     My.Resources.Strings.WindowTitleConfirmation, _
                                     MessageBoxButtons.YesNo, _
                                     MessageBoxIcon.Question)

                If result = DialogResult.Yes Then
                    Dim online As DtmCommunication = Nothing
                    ' The last connection tagged "Main" is used. With none, the call below
                    ' fails, and the error is logged and reported through OnErrorMessage.
                    For Each dc As DtmCommunication In OnlineList.Values
                        If dc.Tag = "Main" Then
                            online = dc
                        End If
                    Next
                    ' true if finish write eeprom.
                    ' false if not finish write eeprom.
                    Dim isWritten As Boolean = online.EzSQCommandRun(BasicCommunication.EzSQCommands.EepromReq, 1)
                End If


            End If
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            CType(FdtContainer, Fdt100.IDtmEvents).OnErrorMessage(SystemTag, ex.Message)
        End Try
    End Sub

#End Region
    'End IMotorProgrammingInfo

End Class
