' Holds the state behind a COM-visible FDT device-type manager for an inverter and exposes it
' through interface properties and Friend accessors. Status values read and write straight through
' to mStatusInfo. Message texts are loaded from the resource strings on first read and cached in
' fields, and the constructor fills several of these caches in advance. RequiresSave notifies the
' container with mSystemTag only when the flag turns from False to True, so mIFdtContainer and
' mSystemTag must be set before that happens. Communication instances are kept in three
' dictionaries by connection state, EntryForNotify queues at most one pending event name per
' sender under a lock, and forms passed to StartForm stay listed until their message loop ends.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Windows.Forms

Imports Jigfdt.Fdt100
Imports Jigfdt.COMInterop
Imports Jigfdt.ExtensionApi
Imports Draviria.Inverter.Trans
Imports Draviria.Inverter.Trace
Imports Jigfdt.COMInterop.ConstValue

Imports Draviria.DeviceSchema
Imports Draviria.MotorProgrammingCommon
Imports Draviria.MotorProgrammingInfo
Imports Draviria.DtmCustomInterface
Imports Draviria.InvSafetyTransaction
Imports Draviria.InvSafetyParameter

''' --- [Fdt100 Interface Implement] ------------------------------------------------------------
<ComClass("2BCF4FD5-FB7A-4fda-8552-724D1E958ECA", _ 
            "1170E5B7-0504-46d2-A4F1-EA7503D61F8C", _
            "ECE09D99-A6E9-43a6-B2D6-F3D818EA946D")>  _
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


    ''---------------------------------------------------------------------[PrivateMember]
    '   ディレクトリパス管理クラス
    Private mSchemaPath As String
    '   処理中に保持するシステム識別子
    Private mSystemTag As String

    '   FDTコンテナ(i/f)
    Private mIFdtContainer As IFdtContainer
    '   ドキュメントオブジェクト
    Private mDeviceName As String
    '   プロトコルID
    Private mFilePrefixName As String
    ''' <summary>
    ''' IsSupportSafety compares this value with a fixed protocol identifier string. The field has
    ''' no initializer, so it is Nothing until assigned, and VB string equality then treats it as an
    ''' empty string, which makes that comparison False.
    ''' </summary>
    Private mProtocolId As String
    '   プロトコルリスト
    Private mProtocolList As IList(Of String) = New List(Of String)
    '   接続中インスタンス
    Private mConnectingList As IDictionary(Of String, DtmCommunication) = New Dictionary(Of String, DtmCommunication)
    '   切断中インスタンス
    Private mDisconnectingList As IDictionary(Of String, DtmCommunication) = New Dictionary(Of String, DtmCommunication)
    '   オンライン中インスタンス
    Private mOnlineList As IDictionary(Of String, DtmCommunication) = New Dictionary(Of String, DtmCommunication)
    '   通信先親インスタンス
    Private mUsingParentInstance As String = Nothing
    '   イベントキュー
    Private mEventQueue As IDictionary(Of String, String) = New Dictionary(Of String, String)
    '   シミュレーションフラグ
    Private mbIsSimulation As Boolean
    '   要求受付中フラグ
    Private mbRequiresSave As Boolean = False
    'その他
    Private mPCCulture As CultureInfo = Nothing
    '   日本語カルチャ
    Private mJapaneseCulture As CultureInfo = Nothing

    '   デフォルトの言語ID(英語)
    Private mLanguageId As Integer = 1033
    '   デフォルトの言語コード("ja")
    Private mLanguageCode As String = "ja"

    'メッセージ
    Private mTypeChangeCheck As String = Nothing
    '   OKキャンセルボタンなし
    Private mConfirmation As String = Nothing
    '   機能メニューインバータ形式設定
    Private mFuncMenuInvTypeSet As String = Nothing
    '   モード選択タイトル
    Private mModeSelectTitle As String = Nothing
    '   モード選択/計算
    Private mModeSelectNowMessage As String = Nothing
    '   モード選択結果
    Private mModeSelectResultMessage As String = Nothing
    '   定格選択結果
    Private mRatingModeSelectResultMessage As String = Nothing
    '   待ってください
    Private mOKWait As String = Nothing
    'SJ100判別
    Private mDeviceTypeCheck5_2 As String = Nothing
    'SJ100判別メッセージタイトル
    Private mDeviceTypeCheckTitle As String = Nothing
    '形式不一致時メッセージ
    Private mDeviceTypeDisagreement As String = Nothing
    'SJ100V4_4モード変更時確認ダイアログメッセージ
    Private mModeChangeCheck As String = Nothing
    '新型ラインアップインバータシリーズモード変更確認ダイアログメッセージ
    Private mModeChangeCheckSJP1 As String = Nothing

    '新型ラインアップインバータシリーズモード変更時ガイドメッセージ
    Private mModeChangeGuidMessage As String = Nothing

    '新型ラインアップインバータシリーズモード変更時ガイドメッセージ(機能メニュー選択時)
    Private mModeChangeGuidNoMessage As String = Nothing

    '低減効果の違い警告メッセージ
    Private mModeDifferentMessage As String = Nothing
    'インバータ形式選択中断時メッセージタイトル
    Private mInvModeChangeTitle As String = Nothing
    'インバータ形式選択中断時確認メッセージ
    Private mInvModeChangeCheckMessage As String = Nothing
    'インバータ形式選択中断時対処メッセージ
    Private mInvModeChangeMessage As String = Nothing
    'インバータ形式選択中断時SET0実行メッセージ
    Private mInvModeChangeSet0Message As String = Nothing
    'インバータ形式選択中断時中断時押下メッセージ
    Private mInvModeChangeSetNonMessage As String = Nothing
    'インバータ形式変更成功メッセージ
    Private mInvModeChangeSuccess As String = Nothing
    'インバータ形式変更中断メッセージ
    Private mInvModeChangeError As String = Nothing
    '形式変更中断メッセージ
    Private mDeviceTypeChangeError As String = Nothing
    '形式不一致時メッセージ
    Private mInverterInitializePCUnmachMessage As String = Nothing

    'Jog運転パフォーマンス改善
    Private mParamFastAccessEnable As Boolean = False
    '作成ファイル名
    Private mFilePath As String
    Private mFileName As String
    Private mFileCompareName As String
    Private mHodaiIni As String
    'ステータス情報
    Private mStatusInfo As StatusInfo
    Private mStatusInfoClient As StatusInfo
    ''' <summary>
    ''' TaskMax reads through this object's programmingTbl chain, so this field must be assigned
    ''' before TaskMax is read.
    ''' </summary>
    Private mProgrammingCommon As ProgrammingCommon
    'インバータの状態
    Private mDeviceStatus As String = "ok"
    ''' <summary>
    ''' Like the other plain flags below, this is stored and returned by its Friend property with no
    ''' checks and no locking, so callers on different threads see whichever value was written last.
    ''' </summary>
    Private mRunStatusFlag As Boolean = False
    Private mUserParamSetFlag As Boolean = False
    Private mDataConverterFlag As Boolean = False
    'インバータ形式確認ダイアログ
    Private mTypeSelDlgFlag As Boolean = True
    'インバータ定格選択ダイアログ
    Private mModeChangeDlgFlag As Boolean = False
    'インバータリセット中か
    Private mInvResettingFlag As Boolean = False
    'シーケンス機能
    'インバータデータストア中
    Private mInvStoreFlag As Boolean = False
    Private mStatusCommandFlag As Boolean = False
    Private mInvTraceFlag As Boolean = False
    'パラメータ変換
    Private mParameterConvertFlag As Boolean = False
    ''' <summary>
    ''' Exposed unchanged through the InvType property; the setter stores the string as given.
    ''' </summary>
    Private mInvType As String
    Private mSetIniCls As SettingIniClass
    ''' <summary>
    ''' Three independent INVInfoClass fields, each read and written through its own Friend property
    ''' of matching name.
    ''' </summary>
    Private mReadInvInfo As INVInfoClass
    Private mInvInfoCls As INVInfoClass
    Private mWkInvInfo As INVInfoClass
    Private mInvTraceInfo As Draviria.Inverter.Trace.InvTraceInfoClass
    Private mEndianFlag As Boolean
    'CurrentUICulture
    Private mCulture As CultureInfo

    ''' <summary>
    ''' Created as an empty list rather than Nothing, so entries can be added without first creating
    ''' the list.
    ''' </summary>
    Private mParamInfoList As List(Of FdtInterfaceImpl.ParamInfoTbl) = New List(Of FdtInterfaceImpl.ParamInfoTbl)


    '---------------------------------------------------------------------[Property]
    Public Property ProgramStatus() As String Implements IMotorProgrammingInfo.ProgramStatus
        Get
            ' Returns and stores mProgramStatus directly, with no validation.
            ProgramStatus = mProgramStatus
        End Get
        Set(ByVal value As String)
            mProgramStatus = value
        End Set
    End Property
    ''' <summary>
    ''' This and the status properties that follow read and write fields of mStatusInfo directly
    ''' with no conversion, so a value set here is what the next read returns, and it is shared with
    ''' any other code that uses mStatusInfo.
    ''' </summary>
    Public Property DeviceAlarm() As Boolean Implements IMotorProgrammingInfo.DeviceAlarm
        Get
            DeviceAlarm = mStatusInfo.alarmStatus
        End Get
        Set(ByVal value As Boolean)
            mStatusInfo.alarmStatus = value
        End Set
    End Property
    Public Property FrequencyMonitorValue() As Double Implements IMotorProgrammingInfo.FrequencyMonitorValue
        Get
            FrequencyMonitorValue = mStatusInfo.d001
        End Get
        Set(ByVal value As Double)
            mStatusInfo.d001 = value
        End Set
    End Property
    ''' <summary>
    ''' The run, input, output, soft-lock and trip values are exposed as Long and copied to and from
    ''' mStatusInfo unchanged.
    ''' </summary>
    Public Property DrivingRunStatus() As Long Implements IMotorProgrammingInfo.DrivingRunStatus
        Get
            DrivingRunStatus = mStatusInfo.runStatus
        End Get
        Set(ByVal value As Long)
            mStatusInfo.runStatus = value
        End Set
    End Property
    Public Property InputStatus() As Long Implements IMotorProgrammingInfo.InputStatus
        Get
            InputStatus = mStatusInfo.inputStatus
        End Get
        Set(ByVal value As Long)
            mStatusInfo.inputStatus = value
        End Set
    End Property
    Public Property OutputStatus() As Long Implements IMotorProgrammingInfo.OutputStatus
        Get
            OutputStatus = mStatusInfo.outputStatus
        End Get
        Set(ByVal value As Long)
            mStatusInfo.outputStatus = value
        End Set
    End Property
    Public Property SoftLock() As Long Implements IMotorProgrammingInfo.SoftLock
        Get
            SoftLock = mStatusInfo.SFTData
        End Get
        Set(ByVal value As Long)
            mStatusInfo.SFTData = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike SoftLock, this property is not bound to IMotorProgrammingInfo, so callers that hold
    ''' only that interface cannot reach it.
    ''' </summary>
    Public Property SoftLockSecond() As Long
        Get
            SoftLockSecond = mStatusInfo.SFTDataSecond
        End Get
        Set(ByVal value As Long)
            mStatusInfo.SFTDataSecond = value
        End Set
    End Property
    Public Property TripPoint() As Long Implements IMotorProgrammingInfo.TripPoint
        Get
            TripPoint = mStatusInfo.tripPoint
        End Get
        Set(ByVal value As Long)
            mStatusInfo.tripPoint = value
        End Set
    End Property
    Public ReadOnly Property TaskMax() As Short Implements IMotorProgrammingInfo.TaskMax
        Get
            ' Walks programmingTbl, then ProgramSettingTbl, then programTask; every link of that
            ' chain must already be populated when this is read.
            TaskMax = mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax
        End Get
    End Property

    'メッセージ
    Public ReadOnly Property TypeChangeCheck() As String Implements IUserTemplate.TypeChangeCheck
        Get
            ' Loads the resource text on first read and keeps it in the field; once the field is
            ' not Nothing, later reads skip the resource lookup. Each message property below
            ' follows this same pattern.
            If IsNothing(mTypeChangeCheck) Then
                mTypeChangeCheck = My.Resources.Strings.TypeChangeCheck
            End If
            TypeChangeCheck = mTypeChangeCheck
        End Get
    End Property
    Public ReadOnly Property Confirmation() As String Implements IUserTemplate.Confirmation
        Get
            ' The constructor assigns this field before any read, so this lazy branch matters only
            ' if the field is reset to Nothing.
            If IsNothing(mConfirmation) Then
                mConfirmation = My.Resources.Strings.Confirmation
            End If
            Confirmation = mConfirmation
        End Get
    End Property
    Public ReadOnly Property ModeChangeCheck() As String Implements IMotorProgrammingInfo.ModeChangeCheck
        Get
            ' This is the only message property here that belongs to IMotorProgrammingInfo; the
            ' first two belong to IUserTemplate, and the rest are bound to no interface.
            If IsNothing(mModeChangeCheck) Then
                mModeChangeCheck = My.Resources.Strings.ModeChangeCheck
            End If
            ModeChangeCheck = mModeChangeCheck
        End Get
    End Property
    Public ReadOnly Property ModeChangeCheckSJP1() As String
        Get
            If IsNothing(mModeChangeCheckSJP1) Then
                mModeChangeCheckSJP1 = My.Resources.Strings.ModeChangeCheckSJP1
            End If
            ModeChangeCheckSJP1 = mModeChangeCheckSJP1
        End Get
    End Property
    Public ReadOnly Property ModeChangeGuidMessage() As String
        Get
            ' Chooses between two resource texts by calling IsSpecifiedType with the two inverter
            ' types combined by Or. The choice is made only while the cache field is Nothing; once
            ' filled, later reads return the stored text even if the result of the type check
            ' would now differ.
            If IsSpecifiedType(Draviria.Inverter.InvType.SJP1 Or Draviria.Inverter.InvType.WJC1) Then
                If IsNothing(mModeChangeGuidMessage) Then
                    mModeChangeGuidMessage = My.Resources.Strings.RatingModeChangeGuidMessage
                End If
            Else
                If IsNothing(mModeChangeGuidMessage) Then
                    mModeChangeGuidMessage = My.Resources.Strings.ModeChangeGuidMessage
                End If
            End If
            ModeChangeGuidMessage = mModeChangeGuidMessage
        End Get
    End Property
    Public ReadOnly Property ModeChangeGuidNoMessage() As String
        Get
            If IsNothing(mModeChangeGuidNoMessage) Then
                mModeChangeGuidNoMessage = My.Resources.Strings.ModeChangeGuidNoMessage
            End If
            ModeChangeGuidNoMessage = mModeChangeGuidNoMessage
        End Get
    End Property
    Public ReadOnly Property ModeDifferentMessage() As String
        Get
            ' Same type-dependent choice as ModeChangeGuidMessage: the rating variant or the plain
            ' variant, fixed by the type check at the first read.
            If IsSpecifiedType(Draviria.Inverter.InvType.SJP1 Or Draviria.Inverter.InvType.WJC1) Then
                If IsNothing(mModeDifferentMessage) Then
                    mModeDifferentMessage = My.Resources.Strings.RatingModeDifferentMessage
                End If
            Else
                If IsNothing(mModeDifferentMessage) Then
                    mModeDifferentMessage = My.Resources.Strings.ModeDifferentMessage
                End If
            End If
            ModeDifferentMessage = mModeDifferentMessage
        End Get
    End Property
    Public ReadOnly Property FuncMenuInvTypeSet() As String
        Get
            ' The constructor reads this property once, so the cache is normally filled by the
            ' time other code asks for it.
            If IsNothing(mFuncMenuInvTypeSet) Then
                mFuncMenuInvTypeSet = My.Resources.Strings.FuncMenuInvTypeSet
            End If
            FuncMenuInvTypeSet = mFuncMenuInvTypeSet
        End Get
    End Property
    Public ReadOnly Property ModeSelectTitle() As String
        Get
            If IsNothing(mModeSelectTitle) Then
                mModeSelectTitle = My.Resources.Strings.ModeSelectTitle
            End If
            ModeSelectTitle = mModeSelectTitle
        End Get
    End Property
    Public ReadOnly Property ModeSelectResultMessage() As String
        Get
            ' Also read once by the constructor, along with ModeSelectTitle and
            ' ModeSelectNowMessage, to fill their caches in advance.
            If IsNothing(mModeSelectResultMessage) Then
                mModeSelectResultMessage = My.Resources.Strings.ModeSelectResultMessage
            End If
            ModeSelectResultMessage = mModeSelectResultMessage
        End Get
    End Property
    Public ReadOnly Property RatingModeSelectResultMessage() As String
        Get
            ' Not touched by the constructor, so its resource lookup happens on the first real
            ' read.
            If IsNothing(mRatingModeSelectResultMessage) Then
                mRatingModeSelectResultMessage = My.Resources.Strings.RatingModeSelectResultMessage
            End If
            RatingModeSelectResultMessage = mRatingModeSelectResultMessage
        End Get
    End Property
    Public ReadOnly Property ModeSelectNowMessage() As String
        Get
            If IsNothing(mModeSelectNowMessage) Then
                mModeSelectNowMessage = My.Resources.Strings.ModeSelectNowMessage
            End If
            ModeSelectNowMessage = mModeSelectNowMessage
        End Get
    End Property
    Public ReadOnly Property OKWait() As String
        Get
            ' The constructor both assigns this field and reads the property, so the branch below
            ' runs only if the field is later cleared.
            If IsNothing(mOKWait) Then
                mOKWait = My.Resources.Strings.OKWait
            End If
            OKWait = mOKWait
        End Get
    End Property
    Public ReadOnly Property DeviceTypeCheck5_2() As String
        Get
            ' Assigned in the constructor like DeviceTypeCheckTitle, so both are cached before
            ' first use.
            If IsNothing(mDeviceTypeCheck5_2) Then
                mDeviceTypeCheck5_2 = My.Resources.Strings.DeviceTypeCheck5_2
            End If
            DeviceTypeCheck5_2 = mDeviceTypeCheck5_2
        End Get
    End Property
    Public ReadOnly Property DeviceTypeCheckTitle() As String
        Get
            If IsNothing(mDeviceTypeCheckTitle) Then
                mDeviceTypeCheckTitle = My.Resources.Strings.DeviceTypeCheckTitle
            End If
            DeviceTypeCheckTitle = mDeviceTypeCheckTitle
        End Get
    End Property
    Public ReadOnly Property DeviceTypeDisagreement() As String
        Get
            If IsNothing(mDeviceTypeDisagreement) Then
                mDeviceTypeDisagreement = My.Resources.Strings.DeviceTypeDisagreement
            End If
            DeviceTypeDisagreement = mDeviceTypeDisagreement
        End Get
    End Property
    Public ReadOnly Property InvModeChangeTitle() As String
        Get
            If IsNothing(mInvModeChangeTitle) Then
                mInvModeChangeTitle = My.Resources.Strings.InvModeChangeTitle
            End If
            InvModeChangeTitle = mInvModeChangeTitle
        End Get
    End Property
    Public ReadOnly Property InvModeChangeCheckMessage() As String
        Get
            If IsNothing(mInvModeChangeCheckMessage) Then
                mInvModeChangeCheckMessage = My.Resources.Strings.InvModeChangeCheckMessage
            End If
            InvModeChangeCheckMessage = mInvModeChangeCheckMessage
        End Get
    End Property
    Public ReadOnly Property InvModeChangeMessage() As String
        Get
            ' Same first-read type-dependent choice as the other rating variants; after that, the
            ' cached text is returned whatever the current type.
            If IsSpecifiedType(Draviria.Inverter.InvType.SJP1 Or Draviria.Inverter.InvType.WJC1) Then
                If IsNothing(mInvModeChangeMessage) Then
                    mInvModeChangeMessage = My.Resources.Strings.InvRatingModeChangeMessage
                End If
            Else
                If IsNothing(mInvModeChangeMessage) Then
                    mInvModeChangeMessage = My.Resources.Strings.InvModeChangeMessage
                End If
            End If
            InvModeChangeMessage = mInvModeChangeMessage
        End Get
    End Property
    Public ReadOnly Property InvModeChangeSet0Message() As String
        Get
            If IsNothing(mInvModeChangeSet0Message) Then
                mInvModeChangeSet0Message = My.Resources.Strings.InvModeChangeSet0Message
            End If
            InvModeChangeSet0Message = mInvModeChangeSet0Message
        End Get
    End Property
    Public ReadOnly Property InvModeChangeSetNonMessage() As String
        Get
            If IsNothing(mInvModeChangeSetNonMessage) Then
                mInvModeChangeSetNonMessage = My.Resources.Strings.InvModeChangeSetNonMessage
            End If
            InvModeChangeSetNonMessage = mInvModeChangeSetNonMessage
        End Get
    End Property
    Public ReadOnly Property InvModeChangeSuccess() As String
        Get
            If IsNothing(mInvModeChangeSuccess) Then
                mInvModeChangeSuccess = My.Resources.Strings.InvModeChangeSuccess
            End If
            InvModeChangeSuccess = mInvModeChangeSuccess
        End Get
    End Property
    Public ReadOnly Property InvModeChangeError() As String
        Get
            If IsNothing(mInvModeChangeError) Then
                mInvModeChangeError = My.Resources.Strings.InvModeChangeError
            End If
            InvModeChangeError = mInvModeChangeError
        End Get
    End Property
    Public ReadOnly Property DeviceTypeChangeError() As String
        Get
            ' Assigned directly in the constructor, so the lazy load here normally never runs.
            If IsNothing(mDeviceTypeChangeError) Then
                mDeviceTypeChangeError = My.Resources.Strings.DeviceTypeChangeError
            End If
            DeviceTypeChangeError = mDeviceTypeChangeError
        End Get
    End Property
    Public ReadOnly Property InverterInitializePCUnmachMessage() As String
        Get
            If IsNothing(mInverterInitializePCUnmachMessage) Then
                mInverterInitializePCUnmachMessage = My.Resources.Strings.InverterInitializePCUnmachMessage
            End If
            InverterInitializePCUnmachMessage = mInverterInitializePCUnmachMessage
        End Get
    End Property

    '   保存要求
    Public Property RequiresSave() As Boolean
        Get
            ' Returns the stored flag only; reading it never triggers a save request.
            Return mbRequiresSave
        End Get
        Set(ByVal value As Boolean)
            ' True only on a False-to-True change: old False and new True gives (True) And True =
            ' True; old True and new True gives False; old True and new False gives True And False
            ' = False. Setting True again, or clearing the flag, sends nothing.
            Dim bSaveRequest As Boolean = (mbRequiresSave Xor value) And value
            ' The field is updated before the container is called, so a reentrant read of
            ' RequiresSave during SaveRequest already sees the new value.
            mbRequiresSave = value
            If bSaveRequest Then
                ' Calls the container directly with mSystemTag, so both must already be set
                ' whenever the flag can rise.
                mIFdtContainer.SaveRequest(mSystemTag)
            End If
        End Set
    End Property

    'ReadOnly Property
    Friend ReadOnly Property InvClass() As String
        Get
            ' Returns mInvClass as it stands; this class has no setter for it.
            InvClass = mInvClass
        End Get
    End Property
    Friend ReadOnly Property InvClassSub() As String
        Get
            InvClassSub = mInvClassSub
        End Get
    End Property
    Friend ReadOnly Property SchemaPath() As String
        Get
            SchemaPath = mSchemaPath
        End Get
    End Property
    Friend ReadOnly Property SystemTag() As String
        Get
            SystemTag = mSystemTag
        End Get
    End Property
    Friend ReadOnly Property FdtContainer() As IFdtContainer
        Get
            ' Returns the container reference held since it was assigned, so callers share the
            ' same object this class uses for SaveRequest and the closing notices.
            FdtContainer = mIFdtContainer
        End Get
    End Property
    Friend ReadOnly Property DeviceName() As String
        Get
            DeviceName = mDeviceName
        End Get
    End Property
    Friend ReadOnly Property FilePrefixName() As String
        Get
            FilePrefixName = mFilePrefixName
        End Get
    End Property
    Friend ReadOnly Property ProtocolId() As String
        Get
            ProtocolId = mProtocolId
        End Get
    End Property
    Friend ReadOnly Property ProtocolList() As IList(Of String)
        Get
            ' Returns the live list, not a copy, so anything a caller adds or removes changes this
            ' instance's protocol list.
            ProtocolList = mProtocolList
        End Get
    End Property


    '   機能へのアクセスポイント作成
    Friend Property DeviceStatus() As String
        Get
            ' Starts as "ok" and is replaced by whatever string a caller assigns; nothing here
            ' restricts the values.
            DeviceStatus = mDeviceStatus
        End Get
        Set(ByVal value As String)
            mDeviceStatus = value
        End Set
    End Property
    Friend ReadOnly Property Parameter() As Draviria.Inverter.DtmParameter
        Get
            ' Returns mParameter as it stands; it is Nothing until assigned, which
            ' ParamFastAccessEnable checks before forwarding to it.
            Parameter = mParameter
        End Get
    End Property
    Friend ReadOnly Property OnlineParameter() As Draviria.Inverter.DtmOnlineParameter
        Get
            OnlineParameter = mOnlineParameter
        End Get
    End Property
    Friend ReadOnly Property FunctionInfo() As DtmFunction
        Get
            FunctionInfo = mFunction
        End Get
    End Property
    Friend ReadOnly Property OnlineList() As IDictionary(Of String, DtmCommunication)
        Get
            ' Returns the live online dictionary, which GetCommunicationList also counts, so
            ' changes made through this reference show up in that count.
            OnlineList = mOnlineList
        End Get
    End Property
    Friend ReadOnly Property ThreadManager() As AsyncronousProcessManager
        Get
            ' The manager is created in the constructor, so this never returns Nothing once
            ' construction has finished.
            ThreadManager = mThreadManager
        End Get
    End Property
    '   処理中フラグ
    Friend Property RunStatusFlag() As Boolean
        Get
            RunStatusFlag = mRunStatusFlag
        End Get
        Set(ByVal value As Boolean)
            mRunStatusFlag = value
        End Set
    End Property
    Friend Property UserParamSetFlag() As Boolean
        Get
            UserParamSetFlag = mUserParamSetFlag
        End Get
        Set(ByVal value As Boolean)
            mUserParamSetFlag = value
        End Set
    End Property
    Friend Property DataConverterFlag() As Boolean
        Get
            DataConverterFlag = mDataConverterFlag
        End Get
        Set(ByVal value As Boolean)
            mDataConverterFlag = value
        End Set
    End Property
    'インバータ形式確認ダイアログ
    Friend Property TypeSelDlgFlag() As Boolean
        Get
            ' Starts as True, while the other dialog and state flags start as False.
            TypeSelDlgFlag = mTypeSelDlgFlag
        End Get
        Set(ByVal value As Boolean)
            mTypeSelDlgFlag = value
        End Set
    End Property
    'インバータ定格選択ダイアログ
    Friend Property ModeChangeDlgFlag() As Boolean
        Get
            ModeChangeDlgFlag = mModeChangeDlgFlag
        End Get
        Set(ByVal value As Boolean)
            mModeChangeDlgFlag = value
        End Set
    End Property
    'インバータリセット中フラグ
    Friend Property InvResettingFlag() As Boolean
        Get
            InvResettingFlag = mInvResettingFlag
        End Get
        Set(ByVal value As Boolean)
            mInvResettingFlag = value
        End Set
    End Property
   
    'シーケンス機能
    Friend Property InvStoreFlag() As Boolean
        Get
            InvStoreFlag = mInvStoreFlag
        End Get
        Set(ByVal value As Boolean)
            mInvStoreFlag = value
    End Set
    End Property
    Friend Property StatusCommandFlag() As Boolean
        Get
            StatusCommandFlag = mStatusCommandFlag
        End Get
        Set(ByVal value As Boolean)
            mStatusCommandFlag = value
        End Set
    End Property
    'インバータトレース中
    Friend Property InvTraceFlag() As Boolean
        Get
            InvTraceFlag = mInvTraceFlag
        End Get
        Set(ByVal value As Boolean)
            mInvTraceFlag = value
        End Set
    End Property
    'パラメータ変換中か
    Friend Property ParameterConvertFlag() As Boolean
        Get
            ParameterConvertFlag = mParameterConvertFlag
        End Get
        Set(ByVal value As Boolean)
            mParameterConvertFlag = value
        End Set
    End Property
    'インバータ形式
    Friend Property InvType() As String
        Get
            InvType = mInvType
        End Get
        Set(ByVal value As String)
            mInvType = value
        End Set
    End Property
    Friend Property SetIniCls() As SettingIniClass
        Get
            SetIniCls = mSetIniCls
        End Get
        Set(ByVal value As SettingIniClass)
            mSetIniCls = value
        End Set
    End Property
    Friend Property ReadInvInfo() As INVInfoClass
        Get
            ReadInvInfo = mReadInvInfo
        End Get
        Set(ByVal value As INVInfoClass)
            mReadInvInfo = value
        End Set
    End Property

    Friend Property InvInfoCls() As INVInfoClass
        Get
            InvInfoCls = mInvInfoCls
        End Get
        Set(ByVal value As INVInfoClass)
            mInvInfoCls = value
        End Set
    End Property
    Friend Property WkInvInfo() As INVInfoClass
        Get
            WkInvInfo = mWkInvInfo
        End Get
        Set(ByVal value As INVInfoClass)
            mWkInvInfo = value
        End Set
    End Property
    Friend Property InvTraceInfo() As Draviria.Inverter.Trace.InvTraceInfoClass
        Get
            InvTraceInfo = mInvTraceInfo
        End Get
        Set(ByVal value As Draviria.Inverter.Trace.InvTraceInfoClass)
            mInvTraceInfo = value
        End Set
    End Property
    Friend Property EndianFlag() As Boolean
        Get
            ' Plain stored flag; the setter does not convert or reorder any data.
            EndianFlag = mEndianFlag
        End Get
        Set(ByVal value As Boolean)
            mEndianFlag = value
        End Set
    End Property
    Friend Property Culture() As CultureInfo
        Get
            ' Set in the constructor from CurrentUICulture and replaceable later, but the language
            ' ID and code are not updated when it changes.
            Culture = mCulture
        End Get
        Set(ByVal value As CultureInfo)
            mCulture = value
        End Set
    End Property
    Friend ReadOnly Property PCCulture() As CultureInfo
        Get
            ' Captures the calling thread's CurrentCulture on the first read and keeps it, so
            ' later culture changes on any thread are not reflected here.
            If IsNothing(mPCCulture) Then
                mPCCulture = Thread.CurrentThread.CurrentCulture
            End If
            PCCulture = mPCCulture
        End Get
    End Property
    Friend ReadOnly Property JapaneseCulture() As CultureInfo
        Get
            ' Created once with useUserOverride set to False, so the user's regional overrides do
            ' not alter its formats; later reads return the same instance.
            If IsNothing(mJapaneseCulture) Then
                'ja-JP
                mJapaneseCulture = New CultureInfo("ja-JP", False)
            End If
            JapaneseCulture = mJapaneseCulture
        End Get
    End Property

    Friend Property LanguageId() As Integer
        Get
            ' Defaults to 1033 but the constructor replaces it with the UI culture's LCID, so the
            ' default only matters if construction is bypassed.
            Return mLanguageId
        End Get
        Set(ByVal value As Integer)
            mLanguageId = value
        End Set
    End Property

    Friend Property LanguageCode() As String
        Get
            ' The constructor overwrites the initial value with the UI culture's IETF tag; for
            ' example an en-US UI culture gives "en-US".
            Return mLanguageCode
        End Get
        Set(ByVal value As String)
            mLanguageCode = value
        End Set
    End Property


    ''' <summary>
    ''' Sequential layout with Pack 1 keeps the fields in declaration order with no alignment
    ''' padding when marshaled; for example SoftNo follows the three byte fields directly instead of
    ''' being moved to an even offset.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Friend Structure INVTypeInfoTbl
        Public Name As String
        Public Power As Byte
        Public Voltage As Byte
        Public RegionCode As Byte
        Public SoftNo As UInt16
        Public index As Integer
        Public TypeCode As Byte
        Public VariationCode As Byte
    End Structure

    ''' <summary>
    ''' A structure is a value type, so InvTypeInfo hands out a copy; the per-field properties below
    ''' exist to change the stored fields in place.
    ''' </summary>
    Private mInvTypeInfo As INVTypeInfoTbl
    Friend Property InvTypeInfo() As INVTypeInfoTbl
        Get
            ' Callers receive a copy; editing its fields does not change this instance until the
            ' whole structure is assigned back through the setter.
            Return mInvTypeInfo
        End Get
        Set(ByVal value As INVTypeInfoTbl)
            mInvTypeInfo = value
        End Set
    End Property

    'インバータ名
    Friend Property InvTypeInfoName() As String
        Get
            ' Reads and writes mInvTypeInfo.Name in place, without copying the structure, as do
            ' the other InvTypeInfo field properties that follow.
            Return mInvTypeInfo.Name
        End Get
        Set(ByVal value As String)
            mInvTypeInfo.Name = value
        End Set
    End Property

    'インバータ能力
    Friend Property InvTypeInfoPower() As Byte
        Get
            Return mInvTypeInfo.Power
        End Get
        Set(ByVal value As Byte)
            mInvTypeInfo.Power = value
        End Set
    End Property

    '入力電圧
    Friend Property InvTypeInfoVoltage() As Byte
        Get
            Return mInvTypeInfo.Voltage
        End Get
        Set(ByVal value As Byte)
            mInvTypeInfo.Voltage = value
        End Set
    End Property

    '地域コード
    Friend Property InvTypeInfoRegionCode() As Byte
        Get
            Return mInvTypeInfo.RegionCode
        End Get
        Set(ByVal value As Byte)
            mInvTypeInfo.RegionCode = value
        End Set
    End Property

    'ソフトNo
    Friend Property InvTypeInfoSoftNo() As UInt16
        Get
            Return mInvTypeInfo.SoftNo
        End Get
        Set(ByVal value As UInt16)
            mInvTypeInfo.SoftNo = value
        End Set
    End Property

    'インバータの並び番号
    Friend Property InvTypeInfoIndex() As Integer
        Get
            ' The index is stored as an Integer with no range check.
            Return mInvTypeInfo.index
        End Get
        Set(ByVal value As Integer)
            mInvTypeInfo.index = value
        End Set
    End Property

    'インバータ形式コード
    Friend Property InvTypeInfoTypeCode() As Byte
        Get
            Return mInvTypeInfo.TypeCode
        End Get
        Set(ByVal value As Byte)
            mInvTypeInfo.TypeCode = value
        End Set
    End Property
    'インバータ形状コード
    Friend Property InvTypeInfoVariationCode() As Byte
        Get
            Return mInvTypeInfo.VariationCode
        End Get
        Set(ByVal value As Byte)
            mInvTypeInfo.VariationCode = value
        End Set
    End Property

    '   コメント変更通知を行った場合保存中コマンドが飛んでこない問題修正
    Private mProtectedConnection As Boolean = False
    Friend Property ProtectedConnection() As Boolean
        Get
            ' Plain flag that defaults to False; the setter stores the value with no other effect.
            Return mProtectedConnection
        End Get
        Set(ByVal value As Boolean)
            mProtectedConnection = value
        End Set
    End Property

    Private mConnectedOtherDevice As Draviria.Inverter.Trans.AnotherDevice = Nothing
    Friend Property ConnectedOtherDevice() As Draviria.Inverter.Trans.AnotherDevice
        Get
            ' Nothing until a caller assigns a device.
            Return mConnectedOtherDevice
        End Get
        Set(ByVal value As Draviria.Inverter.Trans.AnotherDevice)
            mConnectedOtherDevice = value
        End Set
    End Property

    ' 最速データアクセス機能
    Friend Property ParamFastAccessEnable() As Boolean
        Get
            Return mParamFastAccessEnable
        End Get
        Set(ByVal value As Boolean)
            ' Stores the value first, then forwards it to mParameter if that exists; if mParameter
            ' is still Nothing, only the field keeps the value.
            mParamFastAccessEnable = value
            If mParameter IsNot Nothing Then
                mParameter.ParamFastAccessEnable = mParamFastAccessEnable
            End If
        End Set
    End Property
    ''' <summary>
    ''' Created non-signaled; once Set, it stays signaled for every waiter until something calls
    ''' Reset.
    ''' </summary>
    Private mInvSafetyWaitSwitchEvent As ManualResetEvent = New ManualResetEvent(False)
    Friend ReadOnly Property InvSafetyWaitSwitchEvent() As ManualResetEvent
        Get
            Return mInvSafetyWaitSwitchEvent
        End Get
    End Property


    '   ProjectGraphSettings
    Private mProjectGraphSettings As Object = New ProjectGraphSettings(True, True, Color.White.ToArgb, Color.Black.ToArgb, Color.Blue.ToArgb, Color.Green.ToArgb, Color.Red.ToArgb, Color.Cyan.ToArgb)
    ''' <summary>
    ''' The backing field is typed Object but is created as ProjectGraphSettings, with two True
    ''' flags and six ARGB colour values, and it is assigned only through this setter, so the
    ''' getter's CType gets back a ProjectGraphSettings.
    ''' </summary>
    Friend Property GraphSettings() As ProjectGraphSettings
        Get
            Return CType(mProjectGraphSettings, ProjectGraphSettings)
        End Get
        Set(ByVal value As ProjectGraphSettings)
            mProjectGraphSettings = value
        End Set
    End Property

    ''' --- [Fdt100 Interface Private Member] ------------------------------------------------------------
    '   フォームマネージャー
    Private mFormManager As List(Of FormManager) = New List(Of FormManager)


    ''' --- [Fdt100 Interface Implement] ------------------------------------------------------------


    '''[Constructor]
    Public Sub New()
        ' Verbose trace events mark the start and end of construction.
        SharedResource.trace.TraceEvent(TraceEventType.Verbose, 0, "FdtInterfaceImpl instance creating.")

        ' The thread manager is created first and receives this instance, so it exists before any
        ' culture or message setup runs.
        mThreadManager = New AsyncronousProcessManager(Me)

        'メッセージCulture初期化
        Culture = CultureInfo.CurrentUICulture
        ' The language ID and code both come from the UI culture, replacing the field defaults of
        ' 1033 and "ja".
        LanguageId = Culture.LCID
        LanguageCode = Culture.IetfLanguageTag

        'メッセージ再設定
        mTypeChangeCheck = My.Resources.Strings.TypeChangeCheck
        ' These fields are filled directly, so their properties return cached text from the start.
        mDeviceTypeChangeError = My.Resources.Strings.DeviceTypeChangeError
        mConfirmation = My.Resources.Strings.Confirmation
        mOKWait = My.Resources.Strings.OKWait
        mDeviceTypeCheck5_2 = My.Resources.Strings.DeviceTypeCheck5_2
        mDeviceTypeCheckTitle = My.Resources.Strings.DeviceTypeCheckTitle
        ' Each property read fills its own cache field; BufMsg only holds the text returned by
        ' each read.
        Dim BufMsg As String = TypeChangeCheck
        BufMsg = Confirmation
        BufMsg = OKWait
        BufMsg = FuncMenuInvTypeSet
        BufMsg = ModeSelectTitle
        BufMsg = ModeSelectResultMessage
        BufMsg = ModeSelectNowMessage

        ' Points the safety-transaction field at this instance, so calls through it reach this
        ' object's own IInvSafetyTransaction members.
        mIInvSafetyTransaction = Me
        SharedResource.trace.TraceEvent(TraceEventType.Verbose, 0, "FdtInterfaceImpl instance created.")
    End Sub

    Public Sub StartForm(ByVal frm As Form)
        ' Wraps the form in a FormManager and keeps it listed, so the list holds a reference to
        ' each manager until its message loop exits.
        Dim ftmgr As New FormManager(frm)
        ' The handler is attached before the manager is added, so an exit event removes that same
        ' manager from mFormManager.
        AddHandler ftmgr.MessageLoopExit, AddressOf OnMessageLoopExit
        mFormManager.Add(ftmgr)
    End Sub
    Private Sub OnMessageLoopExit(ByVal sendor As FormManager)
        ' Removes the manager that raised the event; if it is not in the list, List.Remove does
        ' nothing.
        mFormManager.Remove(sendor)
    End Sub

    '#######################################################################[ IUserSetting ]
    Public Function GetCommunicationList() As Integer _
        Implements IDtmSingleDeviceDataAccess.GetCommunicationList

        ' Adds the sizes of the three state dictionaries; for example 1 connecting, 0
        ' disconnecting and 2 online gives 3, and a key present in two dictionaries is counted
        ' once for each.
        Return mConnectingList.Count + mDisconnectingList.Count + mOnlineList.Count
    End Function
    Public Function IsSupportSafety() As Boolean Implements IInvSafetyTransaction.IsSupportSafety
        ' Compares the protocol ID with a fixed identifier string; a Nothing protocol ID compares
        ' as empty and gives False.
        Return mProtocolId = "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2"
    End Function

    '#######################################################################[ IFdtEvents ]

    Private Sub EntryForNotify(ByVal sendorName As String, ByVal eventName As String)

        ' Locking on the queue serializes the check and the add, so two threads with the same
        ' sender cannot both pass the check and reach Add.
        SyncLock mEventQueue

            ' Keeps only the first event for each sender: after ("A", "Save") then ("A", "Close"),
            ' the queue still maps A to "Save". The check also keeps Dictionary.Add from throwing
            ' on a duplicate key, and a Nothing sender name makes ContainsKey throw.
            If mEventQueue.ContainsKey(sendorName) Then
            Else
                mEventQueue.Add(sendorName, eventName)
            End If

        End SyncLock


    End Sub

End Class
