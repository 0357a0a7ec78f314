' Exposes one inverter instance to a frame application as a COM object, implementing the DTM,
' parameter, online and custom programming interfaces declared on the class. Live device status
' lives in the single mStatusInfo structure, which the status properties read and write. Localized
' message strings are loaded from resources on first read and kept in fields. Callbacks to the
' container go through mIFdtContainer, tagged with mSystemTag, so both must be set before
' RequiresSave turns True or close notifications arrive. Local state changes enter through
' OnMyStateChanged and leave as the ParameterRealValueChanged and OnlineChanged events.
Option Strict On
Option Explicit On
Option Compare Binary

Imports System.Runtime.InteropServices
Imports Jigfdt.COMInterop
Imports Jigfdt.Fdt100
Imports Draviria.DeviceSchema
Imports Draviria.DtmCustomInterface
Imports System.Windows.Forms
Imports Draviria.MotorProgrammingInfo
Imports System.Globalization

''' <summary>
''' Implement IDTM Interface
''' </summary>
''' <remarks></remarks>
<ComClass(FdtInterfaceImpl.ClassId, FdtInterfaceImpl.InterfaceId, FdtInterfaceImpl.EventsId), _
Guid(FdtInterfaceImpl.ClassId), ComVisible(True)> _
Public Class FdtInterfaceImpl : Inherits UCOMIPersistStreamInit : Implements IDtm
    Implements IDtmApplication : Implements IDtmActiveXInformation : Implements IDtmInformation
    Implements IDtmOnlineDiagnosis : Implements IDtmParameter : Implements IFdtCommunicationEvents
    Implements IDtmSingleDeviceDataAccess : Implements IFdtEvents : Implements IDtmOnlineParameter
    Implements IDtmSingleInstanceDataAccess : Implements IMotorProgrammingInfo : Implements IUserTemplate

    ''' <summary>
    ''' Specify Full ID with Form Guid
    ''' </summary>
    ''' <remarks></remarks>
    Public Const ClassId As String = "2BCF4FD5-FB7A-4fda-8552-724D1E958ECA"
    ''' <summary>
    ''' Specify InterfaceId with Form Guid
    ''' </summary>
    ''' <remarks></remarks>
    Public Const InterfaceId As String = "1170E5B7-0504-46d2-A4F1-EA7503D61F8C"
    ''' <summary>
    ''' Specify Event ID with Form Guid
    ''' </summary>
    ''' <remarks></remarks>
    Public Const EventsId As String = "ECE09D99-A6E9-43a6-B2D6-F3D818EA946D"

#Region "Property Area"

    ''' <summary>
    ''' IDtm ProgramStatus Interface Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ProgramStatus() As String Implements IMotorProgrammingInfo.ProgramStatus
        Get
            ' Returns whatever text was last stored, with no derivation or check. Before any set
            ' it reads as Nothing, because the backing field has no initializer.
            Return mProgramStatus
        End Get
        Set(ByVal value As String)
            mProgramStatus = value
        End Set
    End Property

    ''' <summary>
    ''' IDtm DeviceAlarm Interface Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DeviceAlarm() As Boolean Implements IMotorProgrammingInfo.DeviceAlarm
        Get
            ' The status properties below are thin views over fields of mStatusInfo. They touch
            ' the field directly rather than through a property that would return a copy, so a set
            ' changes the stored structure in place and the next get sees it.
            Return mStatusInfo.alarmStatus
        End Get
        Set(ByVal value As Boolean)
            ' Writing a member of the structure field updates this instance's own copy: after
            ' setting True, DeviceAlarm reads True.
            mStatusInfo.alarmStatus = value
        End Set
    End Property

    ''' <summary>
    ''' IDtm FrequencyMonitorValue Interface Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FrequencyMonitorValue() As Double Implements IMotorProgrammingInfo.FrequencyMonitorValue
        Get
            ' d001 is the frequency monitor member of StatusInfo. It is returned as the stored
            ' Double with no scaling.
            Return mStatusInfo.d001
        End Get
        Set(ByVal value As Double)
            ' The value is already a Double, so CDbl leaves it unchanged: 60.5 is stored as 60.5.
            mStatusInfo.d001 = CDbl(value)
        End Set
    End Property

    ''' <summary>
    ''' IDtm DrivingRunStatus Interface Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DrivingRunStatus() As Long Implements IMotorProgrammingInfo.DrivingRunStatus
        Get
            ' A VB Long is 64-bit, the same width as the Int64 members of StatusInfo, so values
            ' pass between property and field with no narrowing or overflow.
            Return mStatusInfo.runStatus
        End Get
        Set(ByVal value As Long)
            ' Any 64-bit value is accepted; no range check is applied to the run status.
            mStatusInfo.runStatus = value
        End Set
    End Property

    ''' <summary>
    ''' IDtm InputStatus Interface Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property InputStatus() As Long Implements IMotorProgrammingInfo.InputStatus
        Get
            ' Input terminal status, stored as an Int64 in StatusInfo and returned unchanged.
            Return mStatusInfo.inputStatus
        End Get
        Set(ByVal value As Long)
            ' Stored without masking, so every bit of the 64-bit value is kept.
            mStatusInfo.inputStatus = value
        End Set
    End Property

    ''' <summary>
    ''' IDtm OutputStatus Interface Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OutputStatus() As Long Implements IMotorProgrammingInfo.OutputStatus
        Get
            ' Output terminal status, kept beside the input status in the same structure.
            Return mStatusInfo.outputStatus
        End Get
        Set(ByVal value As Long)
            ' Stored as given, with no bit masking or range check.
            mStatusInfo.outputStatus = value
        End Set
    End Property

    ''' <summary>
    ''' IDtm SoftLock Interface Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SoftLock() As Long Implements IMotorProgrammingInfo.SoftLock
        Get
            ' SoftLock maps onto the SFTData member, not onto a member of the same name.
            Return mStatusInfo.SFTData
        End Get
        Set(ByVal value As Long)
            mStatusInfo.SFTData = value
        End Set
    End Property

    ''' <summary>
    ''' IDtm TripPoint Interface Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TripPoint() As Long Implements IMotorProgrammingInfo.TripPoint
        Get
            ' Trip position value, read from the same shared structure as the other status
            ' properties.
            Return mStatusInfo.tripPoint
        End Get
        Set(ByVal value As Long)
            mStatusInfo.tripPoint = value
        End Set
    End Property

    ''' <summary>
    ''' IDtm TaskMax Interface Property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TaskMax() As Short Implements IMotorProgrammingInfo.TaskMax
        Get
            ' Read-only and not cached. Each read walks the nested programming table held in
            ' mProgrammingCommon and returns its current task maximum, so later changes to that
            ' table show up here.
            Return mProgrammingCommon.programmingTbl.ProgramSettingTbl.programTask.TaskMax
        End Get
    End Property

    ''' <summary>
    ''' Property For Retrieve Type Change Check Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TypeChangeCheck() As String Implements IUserTemplate.TypeChangeCheck
        Get
            ' Loads the resource on first read and keeps it in the field; later reads return the
            ' cached text. A UI culture change after the first read therefore does not change this
            ' string. The constructor already fills this field, so the resource branch runs only
            ' if the field is Nothing.
            If IsNothing(mTypeChangeCheck) Then
                mTypeChangeCheck = My.Resources.Strings.TypeChangeCheck
            End If
            Return mTypeChangeCheck
        End Get
    End Property
    ''' <summary>
    ''' Property For Retrieve Confirmation Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Confirmation() As String Implements IUserTemplate.Confirmation
        Get
            ' Same cache-on-first-read pattern. The constructor fills mConfirmation, so this
            ' normally returns the cached value at once.
            If IsNothing(mConfirmation) Then
                mConfirmation = My.Resources.Strings.Confirmation
            End If
            Return mConfirmation
        End Get
    End Property
    ''' <summary>
    ''' Property For Retrieve ModeChangeCheck Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ModeChangeCheck() As String Implements IMotorProgrammingInfo.ModeChangeCheck
        Get
            ' Not filled by the constructor, so the resource is read with the UI culture in effect
            ' at the first access of this property.
            If IsNothing(mModeChangeCheck) Then
                mModeChangeCheck = My.Resources.Strings.ModeChangeCheck
            End If
            Return mModeChangeCheck
        End Get
    End Property
    ''' <summary>
    ''' Property For Retrieve ModeChangeGuidMessage Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ModeChangeGuidMessage() As String
        Get
            ' Public but bound to no interface. COM clients can still reach it through the class
            ' interface that ComClass builds from public members. It is cached on first read like
            ' the others.
            If IsNothing(mModeChangeGuidMessage) Then
                mModeChangeGuidMessage = My.Resources.Strings.ModeChangeGuidMessage
            End If
            Return mModeChangeGuidMessage
        End Get    
    End Property
    ''' <summary>
    ''' Property For Retrieve ModeChangeGuidNoMessage Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ModeChangeGuidNoMessage() As String
        Get
            ' IsNothing is the only test, so once any string is cached it is returned for the life
            ' of the instance.
            If IsNothing(mModeChangeGuidNoMessage) Then
                mModeChangeGuidNoMessage = My.Resources.Strings.ModeChangeGuidNoMessage
            End If
            Return mModeChangeGuidNoMessage
        End Get    
    End Property


    '*****************************************************************************************************************
    '* DTM INVTypeユーティリティ実装時_機種変更用機器種別選択ダイアログ移植終了可能通知メッセージ用プロパティ
    '***************************************************************************************************************** START
    ''' <summary>
    ''' Property For Retrieve FuncMenuInvTypeSet Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property FuncMenuInvTypeSet() As String
        Get
            ' The constructor reads this property once, so the text is cached with the UI culture
            ' of the thread that created the instance.
            If IsNothing(mFuncMenuInvTypeSet) Then
                mFuncMenuInvTypeSet = My.Resources.Strings.FuncMenuInvTypeSet
            End If
            Return mFuncMenuInvTypeSet
        End Get
    End Property

    ''' <summary>
    ''' Property For Retrieve ModeSelectTitle Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ModeSelectTitle() As String
        Get
            ' Also read by the constructor, so it is cached at creation time.
            If IsNothing(mModeSelectTitle) Then
                mModeSelectTitle = My.Resources.Strings.ModeSelectTitle
            End If
            Return mModeSelectTitle
        End Get
    End Property

    ''' <summary>
    ''' Property For Retrieve ModeSelectResultMessage Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ModeSelectResultMessage() As String
        Get
            ' Filled through the constructor's property reads; later reads skip the resource
            ' lookup.
            If IsNothing(mModeSelectResultMessage) Then
                mModeSelectResultMessage = My.Resources.Strings.ModeSelectResultMessage
            End If
            Return mModeSelectResultMessage
        End Get
    End Property

    ''' <summary>
    ''' Property For Retrieve ModeSelectNowMessage Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ModeSelectNowMessage() As String
        Get
            ' Also forced into the cache during construction.
            If IsNothing(mModeSelectNowMessage) Then
                mModeSelectNowMessage = My.Resources.Strings.ModeSelectNowMessage
            End If
            Return mModeSelectNowMessage
        End Get
    End Property

    ''' <summary>
    ''' Property For Retrieve OKWait Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property OKWait() As String
        Get
            ' Set twice during construction: first directly, then through this getter, which finds
            ' it already set and just returns it.
            If IsNothing(mOKWait) Then
                mOKWait = My.Resources.Strings.OKWait
            End If
            Return mOKWait
        End Get
    End Property

    ''' <summary>
    ''' Property For Retrieve DeviceTypeCheck5.2 Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DeviceTypeCheck5_2() As String
        Get
            ' Filled directly in the constructor, so this branch is normally skipped.
            If IsNothing(mDeviceTypeCheck5_2) Then
                mDeviceTypeCheck5_2 = My.Resources.Strings.DeviceTypeCheck5_2
            End If
            Return mDeviceTypeCheck5_2
        End Get
    End Property

    ''' <summary>
    ''' Property For Retrieve DeviceTypeCheckTitle Message
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DeviceTypeCheckTitle() As String
        Get
            ' Also filled directly in the constructor.
            If IsNothing(mDeviceTypeCheckTitle) Then
                mDeviceTypeCheckTitle = My.Resources.Strings.DeviceTypeCheckTitle
            End If
            Return mDeviceTypeCheckTitle
        End Get
    End Property

    ''' <summary>
    ''' 機器固有機種不一致時のメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DeviceTypeDisagreement() As String
        Get
            ' Not filled by the constructor; fetched and cached on first read.
            If IsNothing(mDeviceTypeDisagreement) Then
                mDeviceTypeDisagreement = My.Resources.Strings.DeviceTypeDisagreement
            End If
            Return mDeviceTypeDisagreement
        End Get
    End Property

    '*****************************************************************************************************************
    '* DTM INVTypeユーティリティ実装時_機種変更用機器種別選択ダイアログ移植終了可能通知メッセージ用プロパティ
    '***************************************************************************************************************** END

    '****************************************************************************************************************
    '* DTM INVTypeユーティリティ実装時_Initialize Phase 機種変更対応
    '**************************************************************************************************************** START
    ''' <summary>
    ''' Invert機種変更時の機器種別変更確認
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InvModeChangeTitle() As String

        Get
            ' Cached on first read; the constructor does not fill it.
            If IsNothing(mInvModeChangeTitle) Then
                mInvModeChangeTitle = My.Resources.Strings.InvModeChangeTitle
            End If

            Return mInvModeChangeTitle
        End Get
    End Property

    ''' <summary>
    ''' Invert機種変更時の機器種別変更確認
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InvModeChangeCheckMessage() As String
        Get
            ' Fetched on first read with the culture current at that moment, then reused.
            If IsNothing(mInvModeChangeCheckMessage) Then
                mInvModeChangeCheckMessage = My.Resources.Strings.InvModeChangeCheckMessage
            End If
            Return mInvModeChangeCheckMessage
        End Get
    End Property
    ''' <summary>
    ''' Invert機種変更時に機種変更を行うかの確認メッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InvModeChangeMessage() As String
        Get
            ' Same lazy caching; the text is resolved once per instance.
            If IsNothing(mInvModeChangeMessage) Then
                mInvModeChangeMessage = My.Resources.Strings.InvModeChangeMessage
            End If

            Return mInvModeChangeMessage
        End Get
    End Property
    ''' <summary>
    ''' Invert機種変更時にSet0命令送信OK後の待ちメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InvModeChangeSet0Message() As String
        Get
            ' Cached on first read.
            If IsNothing(mInvModeChangeSet0Message) Then
                mInvModeChangeSet0Message = My.Resources.Strings.InvModeChangeSet0Message
            End If
            Return mInvModeChangeSet0Message
        End Get
    End Property
    ''' <summary>
    ''' Invert機種変更の機種が存在しないエラーメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InvModeChangeSetNonMessage() As String
        Get
            ' Cached on first read, like the other mode-change messages.
            If IsNothing(mInvModeChangeSetNonMessage) Then
                mInvModeChangeSetNonMessage = My.Resources.Strings.InvModeChangeSetNonMessage
            End If
            Return mInvModeChangeSetNonMessage
        End Get
    End Property
    ''' <summary>
    ''' Invert機種変更が現機種と同じ場合エラーメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InvModeChangeSetSameMessage() As String
        Get
            ' The backing field starts as Nothing, so the first read always goes to the resources.
            If IsNothing(mInvModeChangeSetSameMessage) Then
                mInvModeChangeSetSameMessage = My.Resources.Strings.InvModeChangeSetSameMessage
            End If
            Return mInvModeChangeSetSameMessage
        End Get
    End Property
    ''' <summary>
    ''' Invertの機種変更を行ったことを示すログ出力メッセージ(成功時)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InvModeChangeSuccess() As String
        Get
            ' Cached on first read.
            If IsNothing(mInvModeChangeSuccess) Then
                mInvModeChangeSuccess = My.Resources.Strings.InvModeChangeSuccess
            End If
            Return mInvModeChangeSuccess
        End Get

    End Property
    ''' <summary>
    ''' Invertの機種変更を行ったことを示すログ出力メッセージ(失敗時)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InvModeChangeError() As String
        Get
            ' Cached on first read.
            If IsNothing(mInvModeChangeError) Then
                mInvModeChangeError = My.Resources.Strings.InvModeChangeError
            End If
            Return mInvModeChangeError
        End Get
    End Property

    ''' <summary>
    ''' ユーザー選択で機種変更が行えないときのエラーメッセージ
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DeviceTypeChangeError() As String
        Get
            ' Filled in the constructor, unlike the neighbouring mode-change messages.
            If IsNothing(mDeviceTypeChangeError) Then
                mDeviceTypeChangeError = My.Resources.Strings.DeviceTypeChangeError
            End If
            Return mDeviceTypeChangeError
        End Get
    End Property

    ''' <summary>
    ''' Invter接続時のDTMのInitialize時の機種しばりMessage
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property InverterInitializePCUnmachMessage() As String
        Get
            ' Fetched on first read only.
            If IsNothing(mInverterInitializePCUnmachMessage) Then
                mInverterInitializePCUnmachMessage = My.Resources.Strings.InverterInitializePCUnmachMessage
            End If
            Return mInverterInitializePCUnmachMessage
        End Get
    End Property
    '****************************************************************************************************************
    '* DTM INVTypeユーティリティ実装時_Initialize Phase 機種変更対応
    '**************************************************************************************************************** END

    ''' <summary>
    ''' Property For Require Save
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RequiresSave() As Boolean Implements IDtm.RequiresSave, IDtmSingleDeviceDataAccess.RequiresSave, IDtmSingleInstanceDataAccess.RequiresSave
        Get
            ' Plain read of the flag; the side effect lives in the setter.
            Return mbRequiresSave
        End Get
        Set(ByVal value As Boolean)
            Dim bCallBack As Boolean

            ' True only on a False-to-True change. False then True gives (F Xor T) And T = True.
            ' True then True gives False. True then False gives (T Xor F) And F = False. So
            ' repeated sets of True raise at most one save request until the flag is cleared.
            bCallBack = ((mbRequiresSave Xor value) And value)

            ' The new value is stored before the callback, so a container that reads RequiresSave
            ' during SaveRequest already sees True.
            mbRequiresSave = value

            ' 変更開始の通知のみ行う　通知元への再呼び出し(取得)を避ける為コールバックを行う。
            If bCallBack Then
                ' Passes this instance's system tag so the container can tell which instance asks
                ' to be saved. mIFdtContainer must already be assigned.
                mIFdtContainer.SaveRequest(mSystemTag)
            End If
        End Set
    End Property

#End Region

#Region "Events For Internal Control"
    ''' <summary>
    ''' Handlers handed to the run status and data converter controls
    ''' </summary>
    ''' <remarks></remarks>
    Friend CSCtrlClosingHandler As RunStatus.ActiveXControlClosingDelegate = AddressOf ActiveXControlClosing
    ''' <summary>
    ''' The run status and data converter controls call back through these delegates, which are
    ''' bound to this instance. Each control's closing and closed delegates lead to the same two
    ''' handlers below.
    ''' </summary>
    Friend CSCtrlClosedHandler As RunStatus.ApplicationClosedDelegate = AddressOf ApplicationClosed
    Friend DataConverterCtrlClosingHandler As DataConverter.ActiveXControlClosingDelegate = AddressOf ActiveXControlClosing
    Friend DataConverterCtrlClosedHandler As DataConverter.ApplicationClosedDelegate = AddressOf ApplicationClosed

    ''' <summary>
    ''' Reception of completion event from run status control
    ''' </summary>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Friend Sub ActiveXControlClosing(ByVal args As ApplicationEventArgs)
        ' The event args carry the instance the control was opened for. An event for another
        ' instance fails this Equals check and is ignored.
        If (Me.Equals(args.IDtmPtr)) Then
            ' Asks the container to close the ActiveX control named by the invoke ID. The cast
            ' throws InvalidCastException if the container does not implement IFdtActiveX.
            Dim bResult As Boolean = CType(mIFdtContainer, IFdtActiveX).CloseActiveXControlRequest(args.InvokeId)
        End If
    End Sub
    ''' <summary>
    ''' Reception of completion event from run status control
    ''' </summary>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Friend Sub ApplicationClosed(ByVal args As ApplicationEventArgs)
        ' Same ownership check as ActiveXControlClosing.
        If (Me.Equals(args.IDtmPtr)) Then
            ' Reports the closed application's invoke ID to the container through IDtmEvents. The
            ' cast throws if the container lacks that interface.
            CType(mIFdtContainer, IDtmEvents).OnApplicationClosed(args.InvokeId)
        End If
    End Sub

#End Region

#Region "IFdtEvent Interface Implement"
    ''' <summary>
    ''' event occurs where parameter value is downloading or uploading
    ''' </summary>
    ''' <remarks></remarks>
    Public Event ParameterRealValueChanged As EventHandler(Of LocalEventArgs) Implements IFdtEvents.ParameterRealValueChanged

    ''' <summary>
    ''' event occurs when online or offline
    ''' </summary>
    ''' <remarks></remarks>
    Public Event OnlineChanged As EventHandler(Of LocalEventArgs) Implements IFdtEvents.OnlineChanged
#End Region

#Region "Properties"
    ''' <summary>
    ''' These internal accessors return their backing fields directly, with no validation on read.
    ''' </summary>
    Friend ReadOnly Property SchemaPath() As String
        Get
            Return mSchemaPath
        End Get
    End Property

    ''' <summary>
    ''' The system tag identifies this instance in every container callback made from this class.
    ''' </summary>
    Friend ReadOnly Property SystemTag() As String
        Get
            Return mSystemTag
        End Get
    End Property

    ''' <summary>
    ''' Container reference used for SaveRequest, close requests and release notifications.
    ''' </summary>
    Friend ReadOnly Property FdtContainer() As IFdtContainer
        Get
            Return mIFdtContainer
        End Get
    End Property

    Friend ReadOnly Property DeviceName() As String
        Get
            Return mDeviceName
        End Get
    End Property

    Friend ReadOnly Property FilePrefixName() As String
        Get
            Return mFilePrefixName
        End Get
    End Property

    Friend ReadOnly Property ProtocolId() As String
        Get
            Return mProtocolId
        End Get
    End Property

    Friend ReadOnly Property ProtocolList() As IList(Of String)
        Get
            Return mProtocolList
        End Get
    End Property

    ''' <summary>
    ''' Cache Keep Status
    ''' </summary>
    ''' <remarks></remarks>
    Private mDeviceStatus As String = "ok"
    ''' <summary>
    ''' Starts as "ok" and changes only through this setter.
    ''' </summary>
    Friend Property DeviceStatus() As String
        Get
            Return mDeviceStatus
        End Get
        Set(ByVal value As String)
            mDeviceStatus = value
        End Set
    End Property

    Friend ReadOnly Property Parameter() As DtmParameter
        Get
            Return mParameter
        End Get
    End Property

    Friend ReadOnly Property OnlineParameter() As DtmOnlineParameter
        Get
            Return mOnlineParameter
        End Get
    End Property

    Friend ReadOnly Property FunctionInfo() As DtmFunction
        Get
            Return mFunction
        End Get
    End Property

    ''' <summary>
    ''' Online Channel List
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property OnlineList() As IDictionary(Of String, DtmCommunication)
        Get
            ' Keyed by string, with each entry holding the DtmCommunication for an online channel.
            Return mOnlineList
        End Get
    End Property

    ''' <summary>
    ''' AsyncronousProcessManager
    ''' </summary>
    ''' <remarks></remarks>
    Private mThreadManager As AsyncronousProcessManager
    ''' <summary>
    ''' Created in the constructor with a reference to this instance, so it is never Nothing after
    ''' construction.
    ''' </summary>
    Friend ReadOnly Property ThreadManager() As AsyncronousProcessManager
        Get
            Return mThreadManager
        End Get
    End Property

#End Region

#Region "Flags"
    ''' <summary>
    ''' The flags below are plain booleans with no side effects on set; their meaning comes from the
    ''' code that reads them.
    ''' </summary>
    Friend Property RunStatusFlag() As Boolean
        Get
            Return mRunStatusFlag
        End Get
        Set(ByVal value As Boolean)
            mRunStatusFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Private mUserParamSetFlag As Boolean = False
    Friend Property UserParamSetFlag() As Boolean
        Get
            Return mUserParamSetFlag
        End Get
        Set(ByVal value As Boolean)
            mUserParamSetFlag = value
        End Set
    End Property

    Friend Property DataConverterFlag() As Boolean
        Get
            Return mDataConverterFlag
        End Get
        Set(ByVal value As Boolean)
            mDataConverterFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other flags, this one starts True.
    ''' </summary>
    Private mTypeSelDlgFlag As Boolean = True
    Friend Property TypeSelDlgFlag() As Boolean
        Get
            Return mTypeSelDlgFlag
        End Get
        Set(ByVal value As Boolean)
            mTypeSelDlgFlag = value
        End Set
    End Property

    '****************************************************************************************************************
    '* INV機種変更用機種選択ユーザーコントロール実装時_機種変更用機種選択用ユーザーフラグを追加
    '**************************************************************************************************************** START
    ''' <summary>
    ''' 機種変更時の機種選択用ユーザーコントロールアクティブフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private mModeChangeDlgFlag As Boolean = False
    ''' <summary>
    ''' Starts False and changes only through this setter.
    ''' </summary>
    Friend Property ModeChangeDlgFlag() As Boolean
        Get
            Return mModeChangeDlgFlag
        End Get
        Set(ByVal value As Boolean)
            mModeChangeDlgFlag = value
        End Set
    End Property
    '****************************************************************************************************************
    '* INV機種変更用機種選択ユーザーコントロール実装時_機種変更用機種選択用ユーザーフラグを追加
    '**************************************************************************************************************** END

    Private mInvResettingFlag As Boolean = False
    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Friend Property InvResettingFlag() As Boolean
        Get
            Return mInvResettingFlag
        End Get
        Set(ByVal value As Boolean)
            mInvResettingFlag = value
        End Set
    End Property

    ''' <summary>
    ''' ステータスによる通信発生フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property StatusCommandFlag() As Boolean
        Get
            Return mStatusCommandFlag
        End Get
        Set(ByVal value As Boolean)
            mStatusCommandFlag = value
        End Set
    End Property

#End Region

#Region "Information Dictionary and Culture Property"
    ''' <summary>
    ''' Stored and returned unchanged; nothing here checks it against InvTypeInfo.
    ''' </summary>
    Friend Property InvType() As String
        Get
            Return mInvType
        End Get
        Set(ByVal value As String)
            mInvType = value
        End Set
    End Property


    Friend Property SetIniCls() As SettingIniClass
        Get
            Return mSetIniCls
        End Get
        Set(ByVal value As SettingIniClass)
            mSetIniCls = value
        End Set
    End Property

    ''' <summary>
    ''' INV情報の保持変数　読込用
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property ReadInvInfo() As INVInfoClass
        Get
            Return mReadInvInfo
        End Get
        Set(ByVal value As INVInfoClass)
            mReadInvInfo = value
        End Set
    End Property
    ''' <summary>
    ''' INV情報の保持変数　編集、計算用　ReadInvInfoを使用すること！
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property InvInfoCls() As INVInfoClass
        Get
            ' Setting this does not touch ReadInvInfo or WkInvInfo; the three holders are separate
            ' fields.
            Return mInvInfoCls
        End Get
        Set(ByVal value As INVInfoClass)
            mInvInfoCls = value
        End Set
    End Property

    '* DTM INVTypeユーティリティ実装時_INVリセット送信処理移植
    ''' <summary>
    ''' INV情報の保持変数　編集、計算用＿Carrer　ReadInvInfoを使用すること！
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property WkInvInfo() As INVInfoClass
        Get
            Return mWkInvInfo
        End Get
        Set(ByVal value As INVInfoClass)
            mWkInvInfo = value
        End Set
    End Property

    ''' <summary>
    ''' A plain flag; the byte-order handling that reads it is not in this property.
    ''' </summary>
    Friend Property EndianFlag() As Boolean
        Get
            Return mEndianFlag
        End Get
        Set(ByVal value As Boolean)
            mEndianFlag = value
        End Set
    End Property

    ''' <summary>
    ''' Set in the constructor from CurrentUICulture, while PCCulture comes from CurrentCulture. The
    ''' two can differ, for example an English UI with Japanese number formats.
    ''' </summary>
    Friend Property Culture() As CultureInfo
        Get
            Return mCulture
        End Get
        Set(ByVal value As CultureInfo)
            mCulture = value
        End Set
    End Property

    ''' <summary>
    ''' PCのカレントカルチャ
    ''' </summary>
    ''' <remarks></remarks>
    Private mPCCulture As CultureInfo = Nothing

    Friend ReadOnly Property PCCulture() As CultureInfo
        Get
            If IsNothing(mPCCulture) Then
                ' Captured from the thread that first reads the property, then cached. Later
                ' culture changes on that thread, and reads from other threads, still get the
                ' first value.
                mPCCulture = Threading.Thread.CurrentThread.CurrentCulture
            End If
            Return mPCCulture
        End Get
    End Property

    ''' <summary>
    ''' 日本語カルチャ
    ''' </summary>
    ''' <remarks></remarks>
    Private mJapaneseCulture As CultureInfo = Nothing
    ''' <summary>
    ''' 日本語カルチャ
    ''' </summary>
    ''' <remarks>
    '''- 2010.11.14  日付がゴミになる するため直接日本語のCultureInfo を生成するように変更　=>CultureInfo("ja-JP", False)
    '''</remarks>
    Friend ReadOnly Property JapaneseCulture() As CultureInfo
        Get
            If IsNothing(mJapaneseCulture) Then
                ' Passing False for useUserOverride ignores the user's regional overrides, so
                ' dates and numbers format in the stock ja-JP style whatever the PC settings are.
                mJapaneseCulture = New CultureInfo("ja-JP", False)
            End If
            Return mJapaneseCulture
        End Get
    End Property

    ''' <summary>
    ''' Only a default: the constructor overwrites it with the LCID of CurrentUICulture, for example
    ''' 1041 for ja-JP.
    ''' </summary>
    Private mLanguageId As Integer = 1033
    Friend Property LanguageId() As Integer
        Get
            Return mLanguageId
        End Get
        Set(ByVal value As Integer)
            mLanguageId = value
        End Set
    End Property

    ''' <summary>
    ''' Also overwritten by the constructor, with an IETF tag such as "ja-JP" or "en-US". The bare
    ''' "ja" exists only before the constructor body runs.
    ''' </summary>
    Private mLanguageCode As String = "ja"
    Friend Property LanguageCode() As String
        Get
            Return mLanguageCode
        End Get
        Set(ByVal value As String)
            mLanguageCode = value
        End Set
    End Property


#End Region

#Region "INVTypeInfo Table Property"
    ''' <summary>
    ''' A value type, so copies of it are independent. Changing one member therefore goes through
    ''' the per-member properties below, which write into mInvTypeInfo itself.
    ''' </summary>
    Friend Structure INVTypeInfoTbl
        Dim Name As String  ' 機種名
        Dim Power As Byte    ' 動力
        Dim Voltage As Byte  ' 電圧
        Dim RegionCode As Byte  ' 輸出地域コード
        Dim SoftNo As UInt16    ' 対応ソフトNo
        Dim TypeCode As Byte    ' イニシャライズコード
        Dim index As Integer    ' インデックス No
    End Structure

    ''' <summary>
    ''' The getter returns a copy, so changing a member of that copy leaves mInvTypeInfo as it was.
    ''' The setter replaces every member at once.
    ''' </summary>
    Friend Property InvTypeInfo() As INVTypeInfoTbl
        Get
            Return mInvTypeInfo
        End Get
        Set(ByVal value As INVTypeInfoTbl)
            mInvTypeInfo = value
        End Set
    End Property

    ''' <summary>
    ''' Each of these properties writes one member of the stored structure in place and leaves the
    ''' others untouched.
    ''' </summary>
    Friend Property InvTypeInfoName() As String
        Get
            Return mInvTypeInfo.Name
        End Get
        Set(ByVal value As String)
            mInvTypeInfo.Name = value
        End Set
    End Property

    Friend Property InvTypeInfoPower() As Byte
        Get
            Return mInvTypeInfo.Power
        End Get
        Set(ByVal value As Byte)
            mInvTypeInfo.Power = value
        End Set
    End Property

    Friend Property InvTypeInfoVoltage() As Byte
        Get
            Return mInvTypeInfo.Voltage
        End Get
        Set(ByVal value As Byte)
            mInvTypeInfo.Voltage = value
        End Set
    End Property

    Friend Property InvTypeInfoRegionCode() As Byte
        Get
            Return mInvTypeInfo.RegionCode
        End Get
        Set(ByVal value As Byte)
            mInvTypeInfo.RegionCode = value
        End Set
    End Property

    ''' <summary>
    ''' SoftNo is unsigned 16-bit, so it holds 0 through 65535.
    ''' </summary>
    Friend Property InvTypeInfoSoftNo() As UInt16
        Get
            Return mInvTypeInfo.SoftNo
        End Get
        Set(ByVal value As UInt16)
            mInvTypeInfo.SoftNo = value
        End Set
    End Property

    ''' <summary>
    ''' index is a plain Integer with no range check here.
    ''' </summary>
    Friend Property InvTypeInfoIndex() As Integer
        Get
            Return mInvTypeInfo.index
        End Get
        Set(ByVal value As Integer)
            mInvTypeInfo.index = value
        End Set
    End Property

    Friend Property InvTypeInfoTypeCode() As Byte
        Get
            Return mInvTypeInfo.TypeCode
        End Get
        Set(ByVal value As Byte)
            mInvTypeInfo.TypeCode = value
        End Set
    End Property
#End Region

#Region "CommitManager Methods"
    ''' <summary>
    ''' 1:Invter_IPの二重接続を避けるためのフラグ
    ''' </summary>
    ''' <remarks></remarks>
    Private mProtectedConnection As Boolean = False
    ''' <summary>
    ''' 二重接続保証用のプロパティ
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property ProtectedConnection() As Boolean
        Set(ByVal value As Boolean)
            ' Setting the flag has no side effect; the code that acts on it reads it through the
            ' getter.
            mProtectedConnection = value
        End Set
        Get
            Return mProtectedConnection
        End Get
    End Property

    ''' <summary>
    ''' 1: [パラメータ読み出し]で使用されているInvterの保持用フィールド
    ''' </summary>
    ''' <remarks></remarks>
    Private mConnectedOtherDevice As AnotherDevice = Nothing
    ''' <summary>
    ''' 二重接続保証用のプロパティ
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property ConnectedOtherDevice() As AnotherDevice
        Set(ByVal value As AnotherDevice)
            ' Nothing until a device is assigned.
            mConnectedOtherDevice = value
        End Set
        Get
            Return mConnectedOtherDevice
        End Get
    End Property
#End Region

#Region "FormManager Methods"
    ''' <summary>
    ''' Builds the thread manager, captures the UI culture and language identifiers, then fills the
    ''' message cache. Those strings therefore use the UI culture of the creating thread.
    ''' </summary>
    Public Sub New()
        SharedResource.trace.TraceEvent(Diagnostics.TraceEventType.Verbose, 0, "FdtInterfaceImpl instance creating.")

        ' Field initializers have already run at this point, so the manager receives an instance
        ' whose default fields are set.
        mThreadManager = New AsyncronousProcessManager(Me)

        ' Get Current Locale.
        Culture = Globalization.CultureInfo.CurrentUICulture

        ' For example, en-US gives 1033 and ja-JP gives 1041.
        LanguageId = Culture.LCID
        ' A tag such as "en-US", replacing the "ja" default.
        LanguageCode = Culture.IetfLanguageTag

        ' Get Resource
        mTypeChangeCheck = My.Resources.Strings.TypeChangeCheck
        ' Sets these fields directly, so their getters never take the resource branch unless a
        ' field is Nothing again.
        mDeviceTypeChangeError = My.Resources.Strings.DeviceTypeChangeError
        mConfirmation = My.Resources.Strings.Confirmation
        mOKWait = My.Resources.Strings.OKWait
        mDeviceTypeCheck5_2 = My.Resources.Strings.DeviceTypeCheck5_2
        mDeviceTypeCheckTitle = My.Resources.Strings.DeviceTypeCheckTitle

        ' Each read forces the property's lazy branch, so the function-menu and mode-select
        ' messages are cached now. The first three reads find their fields already set. Only the
        ' side effect of each read matters; Temp itself is not read.
        Dim Temp As String
        Temp = TypeChangeCheck
        Temp = Confirmation
        Temp = OKWait
        Temp = FuncMenuInvTypeSet
        Temp = ModeSelectTitle
        Temp = ModeSelectResultMessage
        Temp = ModeSelectNowMessage

        SharedResource.trace.TraceEvent(Diagnostics.TraceEventType.Verbose, 0, "FdtInterfaceImpl instance created.")
    End Sub


    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="frm"></param>
    ''' <remarks></remarks>
    Public Sub StartForm(ByVal frm As Form)
        ' Each form gets its own FormManager, which stays in mFormManager until its message loop
        ' ends.
        Dim fmgr As New FormManager(frm)

        ' When the manager's message loop ends, OnMessageLoopExit removes this manager from the
        ' list.
        AddHandler fmgr.MessageLoopExit, AddressOf OnMessageLoopExit
        mFormManager.Add(fmgr)
    End Sub

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sendor"></param>
    ''' <remarks></remarks>
    Private Sub OnMessageLoopExit(ByVal sendor As FormManager)
        ' Removes the manager that raised the exit, found by the reference passed in.
        mFormManager.Remove(sendor)
    End Sub

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sendorName"></param>
    ''' <param name="eventName"></param>
    ''' <remarks></remarks>
    Private Sub EntryForNotify(ByVal sendorName As String, ByVal eventName As String)
        ' Locks the queue object, so EntryForNotify and NotifyIfEntry never change it at the same
        ' time.
        SyncLock mEventQueue
            ' It is to do something when there is no entry. 
            If Not mEventQueue.ContainsKey(sendorName) Then

                ' Only the first entry per sender is kept. EntryForNotify("X","A") followed by
                ' ("X","B") leaves "A" queued until NotifyIfEntry removes it.
                mEventQueue.Add(sendorName, eventName)
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sendorName"></param>
    ''' <remarks></remarks>
    Private Sub NotifyIfEntry(ByVal sendorName As String)
        SyncLock mEventQueue
            ' Looks up the event name queued for this sender while still holding the lock.
            Dim v As String = mEventQueue(sendorName)
            ' Only the release-communication name is acted on; an entry with any other name stays
            ' queued. For that name the entry is removed even when the container does not
            ' implement IDtmEvents and no call is made.
            Select Case v
                ' It is to do something when it entries with this method.   
                Case "OnPreparedToReleaseCommunication"

                    ' Call IDtmEvents#OnPreparedToReleaseCommunication
                    If TypeOf mIFdtContainer Is IDtmEvents Then
                        SharedResource.trace.TraceEvent(Diagnostics.TraceEventType.Information, 0, "call IDtmEvents::OnPreparedToReleaseCommunication")
                        Dim targetPtr2 As IDtmEvents = CType(mIFdtContainer, IDtmEvents)

                        ' Passes the system tag so the container knows which instance is ready to
                        ' release communication.
                        targetPtr2.OnPreparedToReleaseCommunication(mSystemTag)
                    End If

                    ' remove handler and entry.
                    mEventQueue.Remove(sendorName)

            End Select
        End SyncLock

    End Sub


    ''' <summary>
    ''' Null args are ignored, and event types other than the four below raise nothing.
    ''' </summary>
    Public Sub OnMyStateChanged(ByVal args As LocalEventArgs)
        If IsNothing(args) Then
            Return
        End If

        ' Uploaded and downloaded both raise ParameterRealValueChanged, and connected and
        ' disconnected both raise OnlineChanged. The same args are passed on, so handlers can tell
        ' the cases apart by args.type.
        Select Case args.type
            ' RunSts用イベントハンドラ起動後の処理としてオートセーブを開始するため、
            ' RunSts用のイベント処理完了後を通知するイベント「Uploaded」等を受信し通知処理を現在の場所で実行することで
            ' イベント受信元への参照へのイベント処理中の呼び出しを回避している
            Case LocalEventArgs.EventNames.Uploaded
                ' If no handler is attached, RaiseEvent does nothing.
                RaiseEvent ParameterRealValueChanged(Me, args)
            Case LocalEventArgs.EventNames.Dowinloaded
                RaiseEvent ParameterRealValueChanged(Me, args)
            Case LocalEventArgs.EventNames.Connected
                RaiseEvent OnlineChanged(Me, args)
            Case LocalEventArgs.EventNames.Disconnected
                RaiseEvent OnlineChanged(Me, args)
        End Select
    End Sub

#End Region

End Class
