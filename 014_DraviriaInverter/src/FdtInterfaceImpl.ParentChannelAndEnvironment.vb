' Part of the class that links this DTM to its FDT container: it stores the container context,
' finds the parent DTM's communication channel, relays events and reports which device functions
' are available. Environment stores the system tag, the container and the schema path, so it must
' run before the parent lookups or GetFunctions use them. Both parent lookups read the parent's
' system tag from the container's topology, get the parent DTM and parse each channel's
' supported-protocols XML. Each then matches the bus categories against four fixed GUIDs.
' GetParentChannelInstance keeps the parent DTM held in mUsingParentInstance until
' ReleaseParentChannelInstance is called, while GetParentDtmProtocol releases it before returning.
Imports System.Collections.Generic
Imports Jigfdt.Fdt100
Imports Jigfdt.COMInterop
Imports Draviria.MotorProgrammingInfo
Imports Draviria.DtmCustomInterface
Imports Draviria.InvSafetyTransaction
Imports Draviria.DeviceSchema
Imports Draviria.Inverter.Trace
Imports Draviria.Inverter.Trans
Partial Public Class FdtInterfaceImpl
    Implements UCOMIPersistStreamInit
    Implements Jigfdt.Fdt100.IDtm, Jigfdt.Fdt100.IDtmApplication, Jigfdt.Fdt100.IDtmActiveXInformation, Jigfdt.Fdt100.IDtmInformation, Jigfdt.Fdt100.IDtmOnlineDiagnosis
    Implements Jigfdt.Fdt100.IDtmParameter, Jigfdt.Fdt100.IFdtCommunicationEvents, Jigfdt.Fdt100.IDtmSingleDeviceDataAccess, Jigfdt.Fdt100.IFdtEvents
    Implements Jigfdt.Fdt100.IDtmOnlineParameter, Jigfdt.Fdt100.IDtmSingleInstanceDataAccess, Draviria.MotorProgrammingInfo.IMotorProgrammingInfo, Draviria.DtmCustomInterface.IUserTemplate, Draviria.InvSafetyTransaction.IInvSafetyTransaction

#Region "共通関数"
    ''' <summary>
    ''' Fdtから受けるイベントを処理する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NotifyIfEntry(ByVal sendorName As String)
        ' The lookup and the removal happen under one lock on the queue, so other code that locks
        ' mEventQueue cannot handle or remove the same entry in between.
        SyncLock mEventQueue
            ' The queued event name for this sender; only "OnPreparedToReleaseCommunication" is
            ' acted on, and entries with any other name stay in the queue.
            Dim evnt As String = mEventQueue(sendorName)
            '通信から旧バッファにアップロードのイベント
            If evnt = "OnPreparedToReleaseCommunication" Then
                '保存操作ダイアログを表示するように要求する
                If TypeOf mIFdtContainer Is Jigfdt.Fdt100.IDtmEvents Then
                    SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "call IDtmEvents::OnPreparedToReleaseCommunication")
                    Dim rel As Jigfdt.Fdt100.IDtmEvents = CType(mIFdtContainer, Jigfdt.Fdt100.IDtmEvents)
                    ' Passes this DTM's own system tag, set in Environment, so the container knows
                    ' which DTM has finished preparing to release communication.
                    rel.OnPreparedToReleaseCommunication(mSystemTag)
                End If
                ' The entry is removed even when the container does not implement IDtmEvents, so
                ' each queued release event is consumed only once.
                mEventQueue.Remove(sendorName)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' 自分が出すイベントを処理する
    ''' </summary>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Public Sub OnMyStateChanged(ByVal args As LocalEventArgs)
        ' A Nothing argument raises no event.
        If IsNothing(args) Then Exit Sub

        ' Upload and download both raise ParameterRealValueChanged, and connect and disconnect
        ' both raise OnlineChanged. The same args object is passed on so handlers can tell the
        ' cases apart by its type; any other type raises nothing.
        Select Case args.type
            Case LocalEventArgs.EventNames.Uploaded
                RaiseEvent ParameterRealValueChanged(Me, args)
            Case LocalEventArgs.EventNames.Dowinloaded
                RaiseEvent ParameterRealValueChanged(Me, args)
            Case LocalEventArgs.EventNames.Connected
                RaiseEvent OnlineChanged(Me, args)
            Case LocalEventArgs.EventNames.Disconnected
                RaiseEvent OnlineChanged(Me, args)
            Case Else
                '以外の場合は何もしない。

        End Select
    End Sub

    ''' <summary>
    ''' Fdt親機プロトコルの関数
    ''' </summary>
    ''' <returns>対応Fdt親機プロトコルGUID</returns>
    ''' <remarks></remarks>
    Private Function GetParentDtmProtocol() As String
        ' Stays String.Empty when no channel of the parent reports one of the four bus categories,
        ' so callers get an empty string rather than Nothing.
        Dim protocol As String = String.Empty
        Dim systemTag As String
        Dim manufacturer As String

        '親機のsystemTagプロトコルを取得するために、変数を初期化する
        Dim parentNodes As String = CType(mIFdtContainer, Jigfdt.Fdt100.IFdtTopology).GetParentNodes(mSystemTag)
        ' The parent-node XML from the topology is deserialized, and only the first entry of the
        ' first list in the first group is used as the parent. An empty list makes that indexing
        ' throw, and this function has no handler, so the exception reaches the caller.
        Dim schema_temp As DTMSystemTagListSchema = New Draviria.DeviceSchema.DTMSystemTagListSchema
        schema_temp.Deserialize(parentNodes)
        systemTag = CType(schema_temp.Items.GroupInDTMSystemTagListSchemaFDT(0), DTMSystemTagListSchemaDtmParentList).DtmSystemTagList(0).DtmSystemTag(0).systemTag

        '指定のsystemTagで親のデバイスのＤＴＭを取得する
        Dim instance As IDtm = CType(mIFdtContainer, Jigfdt.Fdt100.IFdtTopology).GetDtmForSystemTag(systemTag)

        'チャンネルコレクション取得
        Dim channels As IFdtChannelCollection = CType(instance, Jigfdt.Fdt100.IDtmChannel).GetChannels()
        ' The inner Exit For leaves only the bus-category loop, so later channels are still
        ' checked and a later match overwrites protocol. For example, if channel 1 matches the
        ' first GUID and channel 2 the third, the third is returned.
        For Each _tempIFdtCommunication As IFdtCommunication In channels
            manufacturer = _tempIFdtCommunication.GetSupportedProtocols()
            '支持プロトコルをチェックする
            Dim Document As XdrXmlDocument
            ' The "fdt" prefix bound here is the one used by the XPath query below; the schema
            ' files are looked up with mSchemaPath taken from the container in Environment.
            Dim lingName(,) As String = {{"fdt", "FDTDataTypesSchema.xml"}, {"", "DTMProtocolsSchema.xml"}}
            Document = New XdrXmlDocument(lingName, mSchemaPath)
            Dim valueb As Boolean = Document.LoadXmlDoc(manufacturer)
            ' A channel whose protocol XML fails to load is skipped rather than ending the search.
            If valueb = False Then
                Continue For
            End If
            ' Collects the busCategory attribute of every BusCategory element anywhere in the
            ' loaded document.
            Dim busCategories As String() = Document.GetAttributesValue("//fdt:BusCategory/@busCategory")
            For Each busCategory As String In busCategories
                ' The comparisons ignore case under the invariant culture, so upper- and
                ' lower-case hex digits both match; within one channel the first matching category
                ' in document order is taken.
                If String.Compare(busCategory, "45680831-E2ED-4f7e-AC84-67C093307127", StringComparison.InvariantCultureIgnoreCase) = 0 _
                    Or String.Compare(busCategory, "59629a40-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0 _
                    Or String.Compare(busCategory, "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2", StringComparison.InvariantCultureIgnoreCase) = 0 _
                    Or String.Compare(busCategory, "59629a41-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0 Then
                    protocol = busCategory
                    Exit For
                End If
            Next
        Next
        '親機DTMの開放処理
        CType(mIFdtContainer, Jigfdt.Fdt100.IFdtTopology).ReleaseDtmForSystemTag(systemTag)
        Return protocol
    End Function

    ''' <summary>
    '''  親機の接続機器である場合は、親機のIFdtCommunicationインスタンスを取得する
    ''' </summary>
    ''' <param name="instance">親機のIFdtCommunicationインスタンスを受け取る </param>
    ''' <param name="protocol">親機のインスタンスが対応できるプロトコルを受け取る </param>
    ''' <returns>処理結果</returns>
    ''' <remarks></remarks>
    Friend Function GetParentChannelInstance(ByRef instance As Jigfdt.Fdt100.IFdtCommunication, ByRef protocol As String) As Boolean
        ' Stays False unless a channel matches; on False the ByRef instance and protocol are left
        ' as the caller passed them.
        Dim result As Boolean = False
        Try
            '親機のsystemTagを取得する
            Dim parentNodes As String = CType(mIFdtContainer, Jigfdt.Fdt100.IFdtTopology).GetParentNodes(mSystemTag)

            '親機のsystemTagプロトコルを取得するため、システムタグシェーマの利用
            Dim schema_temp As DTMSystemTagListSchema = New Draviria.DeviceSchema.DTMSystemTagListSchema
            schema_temp.Deserialize(parentNodes)
            ' Picks the parent the same way as GetParentDtmProtocol: the first system tag of the
            ' first list in the first group.
            Dim systemTag As String = CType(schema_temp.Items.GroupInDTMSystemTagListSchemaFDT(0), DTMSystemTagListSchemaDtmParentList).DtmSystemTagList(0).DtmSystemTag(0).systemTag

            '指定のsystemTagで親のデバイスのＤＴＭを取得する
            Dim parentInstance As IDtm = CType(mIFdtContainer, Jigfdt.Fdt100.IFdtTopology).GetDtmForSystemTag(systemTag)

            ' When the topology returns no DTM, the function leaves before mUsingParentInstance is
            ' set, so there is nothing to release later.
            If IsNothing(parentInstance) = True Then
                Exit Try
            End If

            'インスタンスを使用中に更新する
            mUsingParentInstance = systemTag

            'チャンネルコレクション取得
            Dim channels As IFdtChannelCollection = CType(parentInstance, Jigfdt.Fdt100.IDtmChannel).GetChannels()
            ' mUsingParentInstance now holds the parent tag, and the parent stays held even when
            ' no channel matches. The caller must call ReleaseParentChannelInstance once it is
            ' done with the returned channel.
            For Each _tempIFdtCommunication As IFdtCommunication In channels
                '返されたチャンネルのオーナーのDTMである親機のDTMがサポートするプロトコルをチェックする
                Dim manufacturer As String
                Dim Document As XdrXmlDocument
                manufacturer = _tempIFdtCommunication.GetSupportedProtocols()
                Dim lingName(,) As String = {{"fdt", "FDTDataTypesSchema.xml"}, {"", "DTMProtocolsSchema.xml"}}
                Document = New XdrXmlDocument(lingName, mSchemaPath)
                ' A channel whose supported-protocols XML does not load is skipped, and the loop
                ' moves on to the next channel.
                Dim valueb As Boolean = Document.LoadXmlDoc(manufacturer)
                If valueb = False Then
                    Continue For
                End If

                Dim busCategories As String() = Document.GetAttributesValue("//fdt:BusCategory/@busCategory")
                For Each busCategory As String In busCategories
                    If String.Compare(busCategory, "45680831-E2ED-4f7e-AC84-67C093307127", StringComparison.InvariantCultureIgnoreCase) = 0 _
                        Or String.Compare(busCategory, "59629a40-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0 _
                        Or String.Compare(busCategory, "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2", StringComparison.InvariantCultureIgnoreCase) = 0 _
                        Or String.Compare(busCategory, "59629a41-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0 Then

                        ' instance and protocol are set together so they always describe the same
                        ' channel. Only the inner loop is left, so a later matching channel
                        ' replaces both and the last match wins.
                        instance = _tempIFdtCommunication
                        protocol = busCategory
                        result = True
                        Exit For
                    End If
                Next
            Next
        Catch ex As Exception
            ' Any exception, whether from deserialization, empty lists, casts or channel calls,
            ' yields False and releases the parent if its tag was already recorded.
            result = False
            '失敗の場合、親機のDTMの開放処理を行う
            ReleaseParentChannelInstance()
        End Try
        Return result
    End Function

    ''' <summary>
    '''  親機のＩＦdtCommunincation接口を開放する
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ReleaseParentChannelInstance()
        ' Does nothing when no parent is held, and the tag is cleared after release, so a second
        ' call is a no-op instead of releasing the same DTM twice.
        If String.IsNullOrEmpty(mUsingParentInstance) = False Then
            CType(mIFdtContainer, Jigfdt.Fdt100.IFdtTopology).ReleaseDtmForSystemTag(mUsingParentInstance)
            mUsingParentInstance = Nothing
        End If
    End Sub
#End Region

#Region "IDtm"
    ''' <summary>
    ''' DTMが表示されるときのスタイル、ローカル特性とプロパティ情報を返す
    ''' </summary>
    ''' <param name="userInfo">FDTUserInformationXxmlが設定される</param>
    ''' <returns>成功：True</returns>
    ''' <remarks></remarks>
    Public Function Config(ByVal userInfo As String) As Boolean Implements Jigfdt.Fdt100.IDtm.Config
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::Config")

        Dim usrInfo As FDTUserInformationSchemaFDTUserInformation
        Dim schema_temp As FDTUserInformationSchema = New Draviria.DeviceSchema.FDTUserInformationSchema
        ' Only the first FDTUserInformation of the first item is read, and only its userName is
        ' kept. Malformed XML throws out of this method, because there is no handler and no False
        ' return path.
        schema_temp.Deserialize(userInfo)
        usrInfo = schema_temp.Items(0).FDTUserInformation(0)
        mUserName = usrInfo.userName
        Return True
    End Function

    ''' <summary>
    ''' 既定のデバイスタイプのid定義情報を返す
    ''' </summary>
    ''' <param name="systemTag">DTMのidを返す</param>
    ''' <param name="container">DTMコンテナインタフェース</param>
    ''' <returns>結果</returns>
    ''' <remarks></remarks>
    Public Function Environment(ByVal systemTag As String, ByVal container As Jigfdt.Fdt100.IFdtContainer) As Boolean Implements Jigfdt.Fdt100.IDtm.Environment
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::Environment")
        ' The tag, container and schema path are stored first because the parent lookups and
        ' NotifyIfEntry read these fields afterwards.
        mSystemTag = systemTag
        mIFdtContainer = container
        mSchemaPath = mIFdtContainer.GetXmlSchemaPath()

        '初期設定ファイル読み込み
        If SetIniCls Is Nothing Then
            SetIniCls = New SettingIniClass(Me)
            ' The ini file is read once per instance. On failure SetIniCls is reset to Nothing so
            ' a later Environment call tries again, and the early return skips creating mFunction
            ' and registering handlers.
            If SetIniCls.Read = False Then
                SetIniCls = Nothing
                Return False
            End If
        End If
        '型情報確認
        If Not DeviceName Is Nothing Then
            'インバータトレース情報
            If mInvTraceInfo Is Nothing Then
                Dim filter As String = String.Empty
                ' Trace info is created only when DeviceName is set and it does not yet exist;
                ' GetFunctions later calls its IsValid for the InvTrace entry.
                mInvTraceInfo = New Trace.InvTraceInfoClass(Me)
                mInvTraceInfo.Read()
            End If
        End If


        '機器Function実行ファンクションクラス
        mFunction = New DtmFunction(Me)
        ' mFunction is rebuilt on every Environment call, and its XML document is what
        ' GetFunctions returns.
        mFunction.Init()
        'ClosingとClosedイベントの登録
        RunStatus.ActiveXControlClosingHandler = [Delegate].Combine(RunStatus.ActiveXControlClosingHandler, CSCtrlClosingHandler)
        RunStatus.ApplicationClosedHandler = [Delegate].Combine(RunStatus.ApplicationClosedHandler, CSCtrlClosedHandler)
        DataConverter.ActiveXControlClosingHandler = [Delegate].Combine(DataConverter.ActiveXControlClosingHandler, DataConverterCtrlClosingHandler)
        DataConverter.ApplicationClosedHandler = [Delegate].Combine(DataConverter.ApplicationClosedHandler, DataConverterCtrlClosedHandler)

        Trace.Forms.MainForm.ActiveXControlClosingHandler = [Delegate].Combine(Trace.Forms.MainForm.ActiveXControlClosingHandler, TraceScreenClosingHandler)
        Trace.Forms.MainForm.ApplicationClosedHandler = [Delegate].Combine(Trace.Forms.MainForm.ApplicationClosedHandler, TraceScreenClosedHandler)

        ParameterTranslatorCsvForm.ActiveXControlClosingHandler = [Delegate].Combine(ParameterTranslatorCsvForm.ActiveXControlClosingHandler, ParameterTranslatorClosingHandler)
        ParameterTranslatorCsvForm.ApplicationClosedHandler = [Delegate].Combine(ParameterTranslatorCsvForm.ApplicationClosedHandler, ParameterTranslatorClosedHandler)

        Return True
    End Function

    ''' <summary>
    ''' 機能項目リスト情報を返す
    ''' </summary>
    ''' <param name="operationState">現在のオペレーションが実行されている</param>
    ''' <returns>機能項目リスト情報</returns>
    ''' <remarks></remarks>
    Public Function GetFunctions(ByVal operationState As String) As String Implements Jigfdt.Fdt100.IDtm.GetFunctions
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::GetFunctions")
        Dim funcInfo As String
        ' Fixed list of function names; each one is read from FunctionInfo, adjusted below and
        ' written back in this order.
        Dim com_functions As String() = New String() _
        { _
            "WizardModelSelection", _
            "RunStatusControl", _
            "UserParamSet", _
            "DataConverter", _
            "ModeChange", _
            "Eeprom", _
            "Reset", _
            "WizardBasic", _
            "WizardPid", _
            "WizardAutoTuning", _
            "ControlSetting", _
            "DataConverterB", _
            "InvTrace", _
            "Safety" _
        }
        ' Online is True if any communication tagged "Main" is online; other tags are ignored, and
        ' an empty OnlineList applies the offline rules to every function.
        Dim online As Boolean = False


        'オンライン確認
        For Each _Comm As DtmCommunication In OnlineList.Values
            If _Comm.Tag = "Main" Then
                If _Comm.Online = True Then
                    online = True
                End If
            End If
        Next


        For i As Integer = 0 To com_functions.Length - 1
            Dim attrib As FunctionAttribute = New FunctionAttribute()
            ' RetBool is not consulted, so attrib is adjusted and written back whether or not the
            ' lookup found the name.
            Dim RetBool As Boolean = FunctionInfo.GetFunctionAttribute(com_functions(i), attrib)
            ' Online, a busy flag disables the matching function while it runs.
            ' mProtectedConnection also disables RunStatusControl, ModeChange, Eeprom, Reset and
            ' WizardAutoTuning.
            If online = True Then
                Select Case com_functions(i)
                    Case "WizardModelSelection"
                        If mTypeSelDlgFlag = True Then
                            attrib.Enabled = 0
                        Else
                            attrib.Enabled = 1
                        End If
                    Case "RunStatusControl"
                        If mRunStatusFlag = True Or mProtectedConnection = True Then
                            attrib.Enabled = 0
                        Else
                            attrib.Enabled = 1
                        End If
                    Case "UserParamSet"
                        If mUserParamSetFlag = True Then
                            attrib.Enabled = 0
                        Else
                            attrib.Enabled = 1
                        End If
                    Case "DataConverter"
                        If mDataConverterFlag = True Then
                            attrib.Enabled = 0
                        Else
                            attrib.Enabled = 1
                        End If
                    Case "ModeChange"
                        If mModeChangeDlgFlag = True Or mProtectedConnection = True Then
                            attrib.Enabled = 0
                        Else
                            attrib.Enabled = 1
                        End If
                    Case "Eeprom"
                        ' IIf returns an Object, so CInt converts it: 0 when the connection is
                        ' protected, otherwise 1.
                        attrib.Enabled = CInt(IIf(mProtectedConnection = True, 0, 1))
                    Case "Reset"
                        If mInvResettingFlag = True Or mProtectedConnection = True Then
                            attrib.Enabled = 0
                        Else
                            attrib.Enabled = 1
                        End If
                    Case "WizardBasic"
                        attrib.EnabledBool = True
                    Case "WizardPid"
                        attrib.EnabledBool = True
                    Case "WizardAutoTuning"
                        ' Enabled only when parameter "C198" exists, its read value is 0 or 3, and
                        ' the connection is not protected. For example, value 3 when unprotected
                        ' gives True, value 1 gives False, and a missing parameter (index below 0)
                        ' keeps False.
                        Dim id As Integer = InvInfoCls.GetParamInfoIndex("C198")
                        attrib.EnabledBool = False
                        If id >= 0 Then
                            Dim _Param As INVInfoClass.ParamInfoTbl = InvInfoCls.INVInfo.ParamInfo(id)
                            attrib.EnabledBool = (_Param.ReadValue = 0 Or _Param.ReadValue = 3) And Not mProtectedConnection
                        End If
                    Case "ControlSetting"
                        attrib.EnabledBool = True
                    Case "DataConverterB"
                        ' Shown only when the ini entry for mDeviceName lists it; the True set
                        ' first is replaced by the check of mParameterConvertFlag just below.
                        Dim invinfo As SettingIniClass.SetInvInfoTbl = SetIniCls.GetInvInfo(mDeviceName)
                        If invinfo.Functions.Contains(com_functions(i)) Then
                            attrib.HiddenBool = False
                            attrib.EnabledBool = True
                            '既定パラメータをワンクリックで書込中にセトアップwizardを開始しない
                            If mParameterConvertFlag = True Then
                                attrib.EnabledBool = False
                            Else
                                attrib.EnabledBool = True
                            End If
                        Else
                            attrib.HiddenBool = True
                        End If
                    Case "InvTrace"
                        ' Needs the ini listing, valid trace info and no trace already running;
                        ' any of these failing disables or hides it.
                        Dim invinfo As SettingIniClass.SetInvInfoTbl = SetIniCls.GetInvInfo(mDeviceName)
                        If invinfo.Functions.Contains(com_functions(i)) Then
                            attrib.HiddenBool = False
                            'インバータトレース情報
                            If mInvTraceInfo.IsValid() = False Then
                                attrib.EnabledBool = False
                            ElseIf mInvTraceFlag = True Then
                                'インバータトレース
                                attrib.EnabledBool = False
                            Else
                                attrib.EnabledBool = True
                            End If
                        Else
                            attrib.HiddenBool = True
                        End If

                    Case "Safety"
                        ' Online, an unlisted Safety keeps the hidden and enabled values read from
                        ' FunctionInfo, whereas the offline branch explicitly hides and disables
                        ' it.
                        Dim invinfo As SettingIniClass.SetInvInfoTbl = SetIniCls.GetInvInfo(mDeviceName)
                        If invinfo.Functions.Contains(com_functions(i)) Then
                            attrib.HiddenBool = False
                            attrib.EnabledBool = True
                        End If

                End Select

            Else
                'オフライン
                Select Case com_functions(i)
                    ' Offline, RunStatusControl, ModeChange, Eeprom, Reset and WizardAutoTuning
                    ' are always disabled, while model selection, UserParamSet and DataConverter
                    ' still follow their busy flags.
                    Case "WizardModelSelection"
                        If mTypeSelDlgFlag = True Then
                            attrib.Enabled = 0
                        Else
                            attrib.Enabled = 1
                        End If
                    Case "RunStatusControl"
                        attrib.Enabled = 0
                    Case "UserParamSet"
                        If mUserParamSetFlag = True Then
                            attrib.Enabled = 0
                        Else
                            attrib.Enabled = 1
                        End If
                    Case "DataConverter"
                        If mDataConverterFlag = True Then
                            attrib.Enabled = 0
                        Else
                            attrib.Enabled = 1
                        End If
                    Case "ModeChange"
                        attrib.Enabled = 0
                    Case "Eeprom"
                        attrib.Enabled = 0
                    Case "Reset"
                        attrib.Enabled = 0
                    Case "WizardBasic"
                        attrib.EnabledBool = True
                    Case "WizardPid"
                        attrib.EnabledBool = True
                    Case "WizardAutoTuning"
                        attrib.EnabledBool = False
                    Case "ControlSetting"
                        ' Offline, ControlSetting is hidden and disabled when the ini does not
                        ' list it; when listed, only Hidden is cleared and Enabled stays as read.
                        ' Online, it is enabled without any ini check.
                        Dim invinfo As SettingIniClass.SetInvInfoTbl = SetIniCls.GetInvInfo(mDeviceName)
                        If invinfo.Functions.Contains(com_functions(i)) Then
                            attrib.HiddenBool = False
                        Else
                            attrib.HiddenBool = True
                            attrib.EnabledBool = False
                        End If
                    Case "DataConverterB"
                        Dim invinfo As SettingIniClass.SetInvInfoTbl = SetIniCls.GetInvInfo(mDeviceName)
                        If invinfo.Functions.Contains(com_functions(i)) Then
                            attrib.HiddenBool = False
                            attrib.EnabledBool = True
                            '既定パラメータをワンクリックで書込中にインバータの機能を許可しない
                            If mParameterConvertFlag = True Then
                                attrib.EnabledBool = False
                            Else
                                attrib.EnabledBool = True
                            End If
                        Else
                            attrib.HiddenBool = True
                        End If
                    Case "InvTrace"
                        Dim invinfo As SettingIniClass.SetInvInfoTbl = SetIniCls.GetInvInfo(mDeviceName)
                        If invinfo.Functions.Contains(com_functions(i)) Then
                            attrib.HiddenBool = False
                            'インバータトレース情報
                            If mInvTraceInfo.IsValid() = False Then
                                attrib.EnabledBool = False
                            ElseIf mInvTraceFlag = True Then
                                'インバータトレース
                                attrib.EnabledBool = False
                            Else
                                attrib.EnabledBool = True
                            End If
                        Else
                            attrib.HiddenBool = True
                        End If
                    Case "Safety"
                        Dim invinfo As SettingIniClass.SetInvInfoTbl = SetIniCls.GetInvInfo(mDeviceName)
                        If invinfo.Functions.Contains(com_functions(i)) Then
                            attrib.HiddenBool = False
                            attrib.EnabledBool = True
                        Else
                            attrib.HiddenBool = True
                            attrib.EnabledBool = False
                        End If
                End Select

            End If
            ' Runs after either branch and overrides it: a wizard not listed for the device is
            ' hidden and disabled. For example, WizardBasic set True online becomes disabled here
            ' when unlisted.
            Select Case com_functions(i)
                Case "WizardBasic", "WizardPid", "WizardAutoTuning"
                    Dim invinfo As SettingIniClass.SetInvInfoTbl = SetIniCls.GetInvInfo(mDeviceName)
                    If invinfo.Functions.Contains(com_functions(i)) Then
                        attrib.HiddenBool = False
                    Else
                        attrib.HiddenBool = True
                        attrib.EnabledBool = False
                    End If
            End Select
            ' Each attribute is written back before the XML is taken from mFunction below.
            FunctionInfo.SetFunctionAttribute(com_functions(i), attrib)
        Next

        funcInfo = mFunction.GetXmlDocument()
        Return funcInfo
    End Function
#End Region
End Class
