Option Explicit On 

Imports Jigfdt.COMInterop
Imports MSXML2
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports Jigfdt
Imports Jigfdt.Fdt100
Imports Draviria
Imports Draviria.DeviceSchema
Imports Draviria.FdtChannelCollection
Imports System.Configuration

''' <summary>COMサーバ本体のメインインタフェースクラスです。</summary>
<ComClass(CommMainImpl.ClassId, CommMainImpl.InterfaceId, CommMainImpl.EventsId)> _
Public Class CommMainImpl
    Implements UCOMIPersistStreamInit
    Implements IDtm
    Implements IDtmActiveXInformation
    Implements IDtmChannel
    Implements IDtmDocumentation
    Implements IDtmDiagnosis
    Implements IDtmInformation
    Implements IDtmOnlineDiagnosis
    Implements IDtmParameter
    Implements IDtmSingleInstanceDataAccess
    Implements IFdtEvents

    ''' <summary>COMサーバ本体のクラスUUID定数</summary>
    Public Const ClassId As String = "4ba08c12-e630-4a85-9a52-01b072ea9368"

    ''' <summary>COMサーバ本体から利用されるエクセプション処理のインタフェースUUID定数</summary>
    Public Const InterfaceId As String = "D29EE826-D676-4ba0-93DA-75C82C31FA12"

    ''' <summary>COMサーバ本体から利用されるエクセプション処理のイベントUUID定数</summary>
    Public Const EventsId As String = "23A93E35-97C8-4a52-BD96-CB602E867137"
    ''' <summary>
    ''' When True, IsDirty reports the stored state as changed by returning 0; when False it returns
    ''' 1.
    ''' </summary>
    Public mbRequiresSave As Boolean

    ''' <summary>COMサーバ本体のデバイスタイプ定数</summary>
    Public Shared InverterOperatorUUID As String = "45680831-E2ED-4f7e-AC84-67C093307127"
    ''' <summary>
    ''' The display name that ComNo, Load and InitNew1 insert, together with a port label, into the
    ''' DeviceInformation resource format to build the parameter's DeviceTypeInformation text.
    ''' </summary>
    Public Shared InverterOperatorName As String = "Inverter Operator Communication"

    ''' <summary>グループチャネルタイプ（暫定値）</summary>
    Public Shared ChannelSLName As String = ""
    Private mSchemaPath As String
    Private mIFdtContainer As Jigfdt.Fdt100.IFdtContainer
    Private mSystemTag As String
    Private mDeviceName As String
    ''' <summary>
    ''' Bus category identifiers taken from the device-type XML in InitNew1, or restored by Load.
    ''' Each entry equal to InverterOperatorUUID, compared without regard to case, yields one serial
    ''' channel. Duplicate entries yield duplicate channels.
    ''' </summary>
    Private mProtocolList As IList(Of String) = New List(Of String)
    Private mDeviceType As Fdt_DtmDeviceType
    Private mProtocolId As String

    ''' <summary>
    ''' Created in InitNew1 or restored by Load, and set to Nothing by PrepareToRelease.
    ''' GetParameters, SetParameters and the ComNo setter dereference it, so they need one of the
    ''' first two calls first.
    ''' </summary>
    Private mParameter As DtmParameter
    ''' <summary>
    ''' Created and initialised in Environment, or restored by Load. GetFunctions and
    ''' InvokeFunctionRequest delegate to it. PrepareToDelete and PrepareToRelease dispose it, and
    ''' PrepareToRelease also drops the reference.
    ''' </summary>
    Private mFunction As DtmFunction

    Private mThreadManager As AsyncronousProcessManager
    Private mEventQueue As IDictionary(Of String, String) = New Dictionary(Of String, String)     'Weak Monitoring
    ''' <summary>
    ''' Written into the statusFlag attribute of the GetDeviceStatus document. It starts as "ok" and
    ''' other classes change it through the DeviceStatus property.
    ''' </summary>
    Private mDeviceStatus As String = "ok"                          'Weak Monitoring

    ''' <summary>
    ''' Channels are added only by InitNew1 and Load, from mProtocolList. SetCommunication opens
    ''' them and the release methods close them. PrepareToDelete and PrepareToRelease also clear the
    ''' list. GetChannels returns this same collection object.
    ''' </summary>
    Private mChannelList As ChannelCollection = New ChannelCollection
    ''' <summary>
    ''' Port number of the connection. Zero is shown to the user as "AUTO"; any other value n is
    ''' shown as "COMn".
    ''' </summary>
    Private mComNo As Int32 = 0

    ''' <summary>
    ''' Set True only when SetCommunication opened at least one channel and told the container the
    ''' instance is online. The release and delete paths set it back to False.
    ''' </summary>
    Private mOnline As Boolean

    Private mCulture As Globalization.CultureInfo

#Region "Property"

#Region "Set from container"

    Friend ReadOnly Property SchemaPath() As String
        Get
            Return mSchemaPath
        End Get
    End Property

    Friend ReadOnly Property SystemTag() As String
        Get
            Return mSystemTag
        End Get
    End Property

    Friend ReadOnly Property FdtContainer() As IFdtContainer
        Get
            Return mIFdtContainer
        End Get
    End Property
#End Region

#Region "Override by Setup"
    Friend ReadOnly Property DeviceName() As String
        Get
            Return mDeviceName
        End Get
    End Property

    Friend ReadOnly Property ProtocolId() As String
        Get
            Return (mProtocolId)
        End Get
    End Property

    Friend ReadOnly Property ProtocolList() As IList(Of String)
        Get
            Return mProtocolList
        End Get
    End Property
#End Region

#Region "Exchange with other class"
    Friend Property DeviceStatus() As String
        Get
            Return mDeviceStatus
        End Get
        Set(ByVal Value As String)
            mDeviceStatus = Value
        End Set
    End Property

    Friend ReadOnly Property Parameter() As DtmParameter
        Get
            Return mParameter
        End Get
    End Property

    Friend ReadOnly Property FunctionInfo() As DtmFunction
        Get
            Return mFunction
        End Get
    End Property

    Friend ReadOnly Property ThreadManager() As AsyncronousProcessManager
        Get
            Return (mThreadManager)
        End Get
    End Property

    Friend Property ComNo() As Int32
        Get
            Return (mComNo)
        End Get
        Set(ByVal Value As Int32)
            ' DeviceTypeInformation is rebuilt only when the value actually changes and a
            ' parameter object exists. For example, changing from 0 to 3 formats the label "COM3"
            ' and calls NotifyChanged, while setting 3 again does nothing extra. The field is
            ' stored in every case.
            If mComNo <> Value Then
                If Not IsNothing(mParameter) Then
                    Dim comNaiyo As String
                    If (Value = 0) Then
                        comNaiyo = "AUTO"
                    Else
                        comNaiyo = "COM" + Value.ToString
                    End If
                    mParameter.DeviceTypeInformation = String.Format(My.Resources.Strings.DeviceInformation, _
                        InverterOperatorName, comNaiyo)
                    mParameter.NotifyChanged()
                End If
            End If
            mComNo = Value
        End Set
    End Property
#End Region

#Region "Flags"
    Friend ReadOnly Property Online() As Boolean
        Get
            Return (mOnline)
        End Get
    End Property
#End Region

    Friend Property Culture() As Globalization.CultureInfo
        Get
            Return mCulture
        End Get
        Set(ByVal Value As Globalization.CultureInfo)
            mCulture = Value
        End Set
    End Property
#End Region

    Public Sub New()
        ' The process manager receives this instance as its owner, so it exists before any
        ' container call arrives. Culture starts as the UI culture of the current thread.
        mThreadManager = New AsyncronousProcessManager(Me)

        mOnline = False
        Me.Culture = System.Globalization.CultureInfo.CurrentUICulture

    End Sub

#Region "Connection management form"
    ''' <summary>
    ''' These delegates are created per instance and combined into ConnectSettingControl's shared
    ''' handler lists by Environment. Every registered instance therefore receives every
    ''' notification, and each handler filters on args.IDtmPtr.
    ''' </summary>
    Private CSCtrlClosingHandler As ConnectSettingControl.ActiveXControlClosingDelegate = New ConnectSettingControl.ActiveXControlClosingDelegate(AddressOf ActiveXControlClosing)
    Private CSCtrlClosedHandler As ConnectSettingControl.ApplicationClosedDelegate = New ConnectSettingControl.ApplicationClosedDelegate(AddressOf ApplicationClosed)

    ''' <summary>コネクション管理フォームの要求に応じて、プレゼンテーション制御ウィンドウを閉じます。</summary>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Friend Sub ActiveXControlClosing(ByVal args As ApplicationEventArgs)
        ' Only the instance that args identifies reacts. It asks the container to close the
        ' ActiveX control opened under the given invoke id. The container's Boolean reply is kept
        ' in rtn but not acted on.
        If Me.Equals(args.IDtmPtr) Then
            Dim rtn As Boolean = DirectCast(mIFdtContainer, Jigfdt.Fdt100.IFdtActiveX).CloseActiveXControlRequest(args.InvokeId)
        End If
    End Sub

    ''' <summary>コネクション管理フォームの要求に応じて、FDT上に通信確立されていたDTMを一旦、オフラインにします。</summary>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Friend Sub ApplicationClosed(ByVal args As ApplicationEventArgs)
        ' This tells the container, through its IDtmEvents interface, that the application started
        ' under InvokeId has closed. The cast assumes the container supports IDtmEvents.
        If Me.Equals(args.IDtmPtr) Then
            DirectCast(mIFdtContainer, Jigfdt.Fdt100.IDtmEvents).OnApplicationClosed(args.InvokeId)
        End If
    End Sub
#End Region

#Region "StartForm"
    Dim mFormManager As IList(Of FormManager) = New List(Of FormManager)
    ''' <summary>コネクション管理フォームやメッセージループのための処理実行要求を受け付けます。</summary>
    ''' <param name="frm">メッセージループを稼働するために利用する背景フォーム</param>
    ''' <remarks></remarks>
    Public Sub StartForm(ByVal frm As System.Windows.Forms.Form)
        ' The FormManager is kept in mFormManager so that a reference to it exists while its
        ' message loop runs. OnMessageLoopExit removes it again when the loop ends.
        Dim FormMan As FormManager = New FormManager(frm)
        AddHandler FormMan.MessageLoopExit, AddressOf Me.OnMessageLoopExit
        Me.mFormManager.Add(FormMan)
    End Sub

    Private Sub OnMessageLoopExit(ByVal sendor As FormManager)
        Me.mFormManager.Remove(sendor)
    End Sub
#End Region

#Region "IPersistStreamInit"
    ''' <summary>DTMのクラスIDを設定された変数に代入します。初期処理時の最初の呼び出しに利用されます。</summary>
    ''' <param name="pClassID">DTMのクラスIDを返す引数</param>
    ''' <remarks></remarks>
    Public Sub GetClassID(ByRef pClassID As System.Guid) Implements UCOMIPersistStreamInit.GetClassID
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::GetClassID")
        ' The class ID is taken from the runtime type's GUID, so it follows the type's attributes
        ' and not a stored value.
        pClassID = Me.GetType.GUID
    End Sub

    ''' <summary>DTMのクラスIDを設定された変数に代入します。Load処理時に呼び出されます。</summary>
    ''' <param name="pClassID">DTMのクラスIDを返す引数</param>
    ''' <remarks></remarks>
    Public Sub GetClassID1(ByRef pClassID As System.Guid)
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::GetClassID1")
        pClassID = Me.GetType.GUID
    End Sub

    ''' <summary>DTMインスタンスの実体である、オブジェクトコンテナの中身のサイズの横取り処理を実施します。</summary>
    ''' <param name="pcbSize">オブジェクトコンテナの中身をミラーリングした情報を設定する引数</param>
    ''' <remarks></remarks>
    Public Sub GetSizeMax(ByRef pcbSize As Long) Implements UCOMIPersistStreamInit.GetSizeMax
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::GetSizeMax")
        ' The reported maximum size is the byte length of a fixed Base64 literal after decoding.
        ' It does not depend on the instance's current state or on what Save writes.
        pcbSize = Convert.FromBase64String("test").Length
    End Sub

    ''' <summary>初期化処理を行います。</summary>
    ''' <remarks>DTMインスタンスの生成のときに呼び出されます。</remarks>
    Public Sub InitNew() Implements UCOMIPersistStreamInit.InitNew
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::InitNew1")
    End Sub

    ''' <summary>格納された情報の変更状態を返します。</summary>
    ''' <returns>S_FALSEが返されると更新されていないことが通知され、その他が返されると更新されていることが通知されます。</returns>
    ''' <remarks></remarks>
    Public Function IsDirty() As Integer Implements UCOMIPersistStreamInit.IsDirty
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::IsDirty")
        ' In COM convention, 0 is S_OK, which means the object needs saving, and 1 is S_FALSE,
        ' which means it is clean.
        If mbRequiresSave Then
            Return 0
        End If
        Return 1
    End Function

    ''' <summary>引数で与えられるストリームから、FDT_VERSION、 PARAMETER及びメタ情報が読み込まれます。</summary>
    ''' <param name="pStm">Stream オブジェクト</param>
    ''' <remarks></remarks>
    Public Sub Load(ByVal pStm As UCOMIStream) Implements UCOMIPersistStreamInit.Load
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::Load")
        ' A null stream leaves all fields unchanged, and no error is raised.
        If pStm Is Nothing Then Exit Sub
        Dim pBuf() As Byte
        Dim cbSwap As Integer
        Dim cbRead As Integer
        Dim myAssembly As AssemblyName = System.Reflection.Assembly.GetExecutingAssembly().GetName()
        Dim sSerializeVersion As String = myAssembly.Version.ToString 'SerializeVersion
        Dim lastVersion As String = ""
        Dim pcbRead2 As IntPtr
        Dim statstg As System.Runtime.InteropServices.STATSTG = New System.Runtime.InteropServices.STATSTG

        ' The stream's reported size becomes the byte count to read. The buffer is declared with
        ' bounds 0 to cbSwap, which gives cbSwap + 1 elements, but only cbSwap bytes are read and
        ' copied into the memory stream.
        pStm.Stat(statstg, 0)
        cbSwap = CType(statstg.cbSize, Integer)
        ReDim pBuf(0 To (cbSwap))

        pStm.Read(pBuf, cbSwap, pcbRead2)

        Dim strm As System.IO.Stream = New MemoryStream()
        Try
            strm.Write(pBuf, 0, cbSwap)
            ' The memory stream is rewound so that the formatter reads from the first byte just
            ' written.
            strm.Seek(0, SeekOrigin.Begin)

            ' to deserialize from / to byte 
            Dim binFor As New BinaryFormatter()
            ' The binder is attached before Deserialize, so type resolution during deserialization
            ' goes through DeserializationBinder.
            binFor.Binder = New DeserializationBinder()
            Dim table As Hashtable = CType(binFor.Deserialize(strm), Hashtable)
            ' Keys match the ones Save writes, and unknown keys are skipped, so enumeration order
            ' does not matter. Restored parameter and function objects are re-linked to this
            ' instance through FdtInterface, because that link is set here and is not left to
            ' deserialization.
            For Each key As String In table.Keys
                Select Case (key)
                    Case "mVersion"
                        lastVersion = DirectCast(table(key), String)
                    Case "mDeviceName"
                        mDeviceName = DirectCast(table(key), String)
                    Case "mDeviceType"
                        mDeviceType = DirectCast(table(key), Fdt_DtmDeviceType)
                    Case "mProtocolList"
                        mProtocolList = DirectCast(table(key), IList(Of String))

                    Case "mParameter"
                        mParameter = DirectCast(table(key), DtmParameter)
                        mParameter.FdtInterface = Me
                    Case "mFunction"
                        mFunction = DirectCast(table(key), DtmFunction)
                        mFunction.FdtInterface = Me
                    Case "mComNo"
                        mComNo = DirectCast(table(key), Int32)

                    Case Else
                        'pass
                End Select
            Next
            'mProtocolList
            For Each sProtocol As String In mProtocolList
                Select Case sProtocol.ToLowerInvariant()
                    Case InverterOperatorUUID.ToLowerInvariant()
                        mChannelList.Add(New ChannelSerialImpl(Me))
                    Case Else
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Unknown protocol : " + sProtocol)
                End Select
            Next

            Dim sComNaiyo As String
            If mComNo = 0 Then
                sComNaiyo = "AUTO"
            Else
                sComNaiyo = "COM" + mComNo.ToString
            End If
            ' This needs a restored "mParameter" entry. If the table has none, mParameter is
            ' Nothing here, and the resulting exception is shown in a message box and rethrown.
            mParameter.DeviceTypeInformation = String.Format(My.Resources.Strings.DeviceInformation, _
                InverterOperatorName, sComNaiyo)

        Catch exp As Exception
            ' Every failure is shown to the user in a critical message box and then rethrown, so
            ' the container still sees the error. The Finally block closes the memory stream on
            ' both paths.
            MsgBox(exp.Message & vbLf & exp.StackTrace, MsgBoxStyle.Critical, exp.Source)
            Throw
        Finally
            strm.Close()
        End Try
    End Sub

    ''' <summary>引数で与えられるストリームに、FDT_VERSION、 PARAMETER及びメタ情報が書き込まれます。</summary>
    ''' <param name="pStm">Stream オブジェクト</param>
    ''' <param name="fClearDirty">格納された情報の変更状態をリセットするかどうかを設定する値</param>
    ''' <remarks>
    ''' 情報の変更が常にFDTコンテナと同期し分散しないことを保証するため、すべてのプロパティに値を指定しなければなりません。
    ''' </remarks>
    Public Sub Save(ByVal pStm As UCOMIStream, ByVal fClearDirty As Boolean) Implements UCOMIPersistStreamInit.Save
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::Save")
        ' A null stream writes nothing and raises no error. fClearDirty is not consulted in this
        ' body.
        If pStm Is Nothing Then Exit Sub
        '値退避用バイトバッファの定義
        Dim strm As Stream = New MemoryStream()

        Try
            Dim ser As New BinaryFormatter()

            Dim table As Hashtable = New Hashtable()

            Dim sVersion As String
            Dim myAssembly As AssemblyName = System.Reflection.Assembly.GetExecutingAssembly().GetName()
            sVersion = myAssembly.Version.ToString 'SerializeVersion

            ' The key names here must stay identical to the Case labels in Load. A renamed key
            ' would be silently skipped on reload, and a missing "mParameter" would make Load
            ' fail. The assembly version is stored under "mVersion"; Load reads it but does not
            ' branch on it.
            table.Add("mVersion", sVersion)
            table.Add("mDeviceName", mDeviceName)
            table.Add("mDeviceType", mDeviceType)
            table.Add("mProtocolList", mProtocolList)

            table.Add("mParameter", mParameter)
            table.Add("mFunction", mFunction)
            table.Add("mComNo", mComNo)

            ser.Serialize(strm, table)

            ' The memory stream is rewound before its contents are copied out. pBuf has cbRead + 1
            ' elements, but only cbRead bytes are passed to pStm.Write.
            strm.Seek(0, SeekOrigin.Begin)

            Dim cbRead As Long = strm.Length
            Dim pBuf(0 To (CInt(cbRead))) As Byte
            Dim cbActual As Integer = strm.Read(pBuf, 0, CInt(cbRead))
            Dim pcbWritten As IntPtr
            pStm.Write(pBuf, CInt(cbRead), pcbWritten)

        Catch exp As Exception
            MsgBox(exp.Message & vbLf & exp.StackTrace, MsgBoxStyle.Critical, exp.Source)
            Throw ' reThrow
        Finally
            strm.Close()
        End Try

    End Sub
#End Region

#Region "IDtm"
    ''' <summary>FDT情報の初期化をします。FDTコンテナから処理要求を受けたときに動作します。</summary>
    ''' <param name="userInfo">FDTコンテナから情報普及するための引数</param>
    ''' <returns>
    ''' True : 処理を実行した。
    ''' False : 何も実行されなかった。
    ''' </returns>
    ''' <remarks>
    ''' オプションによっては、通信モジュールも表す。
    ''' </remarks>
    Public Function Config(ByVal userInfo As String) As Boolean Implements IDtm.Config
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::Config")
        ' The method always reports success, and userInfo is not examined.
        Return True ' No changes in configuration 

    End Function

    ''' <summary>FDT情報を取得します。DTMインスタンスが生成されたのち、各環境（FDTコンテナ）の追加情報を取得します。</summary>
    ''' <param name="systemTag">コンテナ識別子</param>
    ''' <param name="container">DtmExceptionEventsの格納されたコンテナインタフェース</param>
    ''' <returns>
    ''' True : 処理成功
    ''' False : 処理失敗
    ''' </returns>
    ''' <remarks>この関数の呼び出しの間にエラーが発生する場合、初期化引数は承認されません。</remarks>
    Public Function Environment(ByVal systemTag As String, ByVal container As IFdtContainer) As Boolean Implements IDtm.Environment
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::Environment")

        ' The tag and container are stored first because every later notification to the container
        ' passes mSystemTag. The container's schema path is copied into the shared
        ' XdrSchemaXmlDocument.SchemaPath, which is visible to every user of that class, and
        ' GetDeviceStatus later uses the stored copy.
        Me.mSystemTag = systemTag
        Me.mIFdtContainer = container
        Me.mSchemaPath = Me.mIFdtContainer.GetXmlSchemaPath
        XdrSchemaXmlDocument.SchemaPath = Me.mSchemaPath

        ' Environment creates the function object, so GetFunctions and InvokeFunctionRequest
        ' depend on Environment having run, unless Load restored mFunction.
        Me.mFunction = New DtmFunction(Me)
        Me.mFunction.Init()

        ' Delegate.Combine appends this instance's handlers to the shared lists instead of
        ' replacing them, so handlers registered by other instances stay in place.
        ConnectSettingControl.ActiveXControlClosingHandler = CType([Delegate].Combine(ConnectSettingControl.ActiveXControlClosingHandler, CSCtrlClosingHandler), ConnectSettingControl.ActiveXControlClosingDelegate)
        ConnectSettingControl.ApplicationClosedHandler = CType([Delegate].Combine(ConnectSettingControl.ApplicationClosedHandler, CSCtrlClosedHandler), ConnectSettingControl.ApplicationClosedDelegate)

        Return True
    End Function

    ''' <summary>
    ''' DTMインスタンスで提供する機能（オリジナルのFDTファンクションオブジェクトを利用））を表すXMLドキュメントを返却します。
    ''' </summary>
    ''' <param name="operationState">対象の機能が動作するのに必要なインスタンスの状態（例：オンライン、すべてのインスタンス）を表す文字列</param>
    ''' <returns>FDT_FUNCTIONS_SCHEMA</returns>
    ''' <remarks></remarks>
    Public Function GetFunctions(ByVal operationState As String) As String Implements IDtm.GetFunctions
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::GetFunctions")
        ' The FDT functions document comes entirely from DtmFunction; operationState is not used
        ' to filter it.
        Return Me.mFunction.GetXmlDocument()
    End Function

    ''' <summary>
    ''' DTMインスタンスが再作成されるとき、初期化は以前のデータを利用して実行されます。
    ''' </summary>
    ''' <param name="deviceType">再作成されるDTMインスタンスの識別子</param>
    ''' <returns>
    ''' True : 処理成功
    ''' False : 処理失敗
    ''' </returns>
    ''' <remarks>すでに、コンフィグすべき内容は2群あって、１つ目は、タイムアウトの設定である。このシステム内に１つ(本クラス)
    ''' あります。タイムアウトの設定にかかる作業は通信モジュールであるクラスに移譲して、指示することだとわかります。
    ''' ２つ目は、割り込みの許容時間の調整です。この項目は前者に含まれているべきと、察します。</remarks>
    Public Function InitNew1(ByVal deviceType As String) As Boolean Implements IDtm.InitNew
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::InitNew")
        Dim xmlObj As Draviria.DeviceSchema.DTMInitSchema = New Draviria.DeviceSchema.DTMInitSchema()
        ' Only the first DtmDeviceType is read. Its first VersionInformation supplies the device
        ' name, and every BusCategory in every BusCategories group is appended to mProtocolList.
        ' If the XML lists no device type, the protocol list stays as it was and no channels are
        ' added from this document.
        xmlObj.Deserialize(deviceType)
        If xmlObj.Items.DtmDeviceType.Length >= 1 Then
            mDeviceType = xmlObj.Items.DtmDeviceType(0)
            If xmlObj.Items.DtmDeviceType(0).VersionInformation.Length >= 1 Then
                mDeviceName = xmlObj.Items.DtmDeviceType(0).VersionInformation(0).name
            End If
            Dim busCategories As Draviria.DeviceSchema.Fdt_BusCategories
            Dim busCategory As Draviria.DeviceSchema.Fdt_BusCategory
            For Each busCategories In xmlObj.Items.DtmDeviceType(0).BusCategories
                For Each busCategory In busCategories.BusCategory
                    mProtocolList.Add(busCategory.busCategory)
                Next
            Next
        End If

        ' Each protocol equal to InverterOperatorUUID, compared without regard to case, adds one
        ' ChannelSerialImpl; any other protocol is only traced. Because this appends to the
        ' existing list, calling InitNew1 twice on one instance doubles the entries and the
        ' channels.
        For Each sProtocol As String In mProtocolList
            Select Case sProtocol.ToLowerInvariant()
                Case InverterOperatorUUID.ToLowerInvariant()
                    mChannelList.Add(New ChannelSerialImpl(Me))
                Case Else
                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Unknown protocol : " + sProtocol)
            End Select
        Next

        'Create Parameter Node
        mParameter = New DtmParameter()
        ' FdtInterface is assigned before Init and SetDeviceType, so the parameter object can
        ' reach this instance while it initialises.
        mParameter.FdtInterface = Me
        mParameter.Init()
        mParameter.SetDeviceType(mDeviceType)

        ' The label is always "AUTO" here, matching mComNo's starting value of 0. The ComNo setter
        ' changes it later.
        mParameter.DeviceTypeInformation = String.Format(My.Resources.Strings.DeviceInformation, InverterOperatorName, "AUTO")
        Return True
    End Function

    ''' <summary>FDT機能要求を開始します。</summary>
    ''' <param name="invokeId">FDTコンテナにおけるファンクションコール識別子</param>
    ''' <param name="functionCall">呼び出される機能の記述</param>
    ''' <returns>
    ''' True : 処理成功
    ''' False : 処理失敗
    ''' </returns>
    ''' <remarks></remarks>
    Public Function InvokeFunctionRequest(ByVal invokeId As String, ByVal functionCall As String) As Boolean Implements IDtm.InvokeFunctionRequest
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::InvokeFunctionRequest")
        Dim functionId As Integer
        Dim rtn As Boolean = False

        Try
            Dim funcObj As DTMFunctionCallSchema = New DTMFunctionCallSchema()
            funcObj.Deserialize(functionCall)
            ' Only the first FDTFunctionCall of the first item is read. A call without a
            ' functionId returns False before DtmFunction is involved.
            If Not funcObj.Items(0).FDTFunctionCall(0).functionIdSpecified Then
                Return False
            End If
            functionId = funcObj.Items(0).FDTFunctionCall(0).functionId

            rtn = mFunction.StartFunction(invokeId, functionId)

        Catch ex As Exception
            ' Any exception, including one from malformed XML or a missing item, is swallowed and
            ' reported to the container as False instead of being rethrown.
            rtn = False
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' FDTコンテナがオペレータによって選択されたDTMインスタンスを削除する際の終了処理の要求を実施します。
    ''' </summary>
    ''' <returns>
    ''' True : 処理成功
    ''' False : 処理失敗
    ''' </returns>
    ''' <remarks></remarks>
    Public Function PrepareToDelete() As Boolean Implements IDtm.PrepareToDelete
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::PrepareToDelete")
        Dim rtn As Boolean = False
        Dim thisChnl As IFdtChannel
        Dim success As Boolean
        Dim mgmtObj As IChannel

        ' The function object is disposed first. Channel close failures are only traced, so the
        ' method returns True even if every channel failed to close.
        Me.mFunction.Dispose()

        For Each thisChnl In Me.mChannelList
            mgmtObj = CType(thisChnl, IChannel)
            success = mgmtObj.Close()
            If Not success Then
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Channel to close is failed.")
            End If
        Next
        mChannelList.Clear()

        mOnline = False
        rtn = True
        Return rtn
    End Function

    ''' <summary>
    ''' FDTコンテナに割り当てられたDTMインスタンスとコンテナの関係を解消するための終了処理の要求を実施します。
    ''' </summary>
    ''' <returns>
    ''' True : 処理成功
    ''' False : 処理失敗
    ''' </returns>
    ''' <remarks></remarks>
    Public Function PrepareToRelease() As Boolean Implements IDtm.PrepareToRelease
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::PrepareToRelease")

        Dim exceptionObj As Jigfdt.Fdt100.IDtmEvents

        ' Teardown runs in a fixed order: dispose functions, close and clear channels, notify the
        ' container with the current mSystemTag, and only then clear the tag and container
        ' references. Clearing them earlier would make OnPreparedToRelease receive an empty tag or
        ' fail.
        Me.mFunction.Dispose()

        If True Then
            Dim thisChnl As IFdtChannel
            Dim success As Boolean
            Dim mgmtObj As IChannel
            For Each thisChnl In Me.mChannelList
                mgmtObj = CType(thisChnl, IChannel)
                success = mgmtObj.Close()
                If Not success Then
                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Channel to close is failed.")
                End If
            Next
            mChannelList.Clear()
        End If

        mOnline = False
        'Notify to FDT Container
        If TypeOf Me.mIFdtContainer Is Jigfdt.Fdt100.IDtmEvents Then
            exceptionObj = DirectCast(Me.mIFdtContainer, Jigfdt.Fdt100.IDtmEvents)
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "Call IDtm::OnPreparedToRelease")
            exceptionObj.OnPreparedToRelease(Me.mSystemTag)
        End If

        Me.mSystemTag = ""
        Me.mIFdtContainer = Nothing

        ' Once these references are dropped, GetFunctions, GetParameters, SetParameters and
        ' InvokeFunctionRequest need a fresh Environment plus InitNew1 or Load before they can run
        ' again.
        Me.mParameter = Nothing
        Me.mFunction = Nothing

        Return True
    End Function

    ''' <summary>
    ''' FDTコンテナはオペレータ介入なしでオンライン状態からオフライン状態への切り替え時に実行される終了処理の要求を実施します。
    ''' </summary>
    ''' <returns>
    ''' True : 処理成功
    ''' False : 処理失敗
    ''' </returns>
    ''' <remarks></remarks>
    Public Function PrepareToReleaseCommunication() As Boolean Implements IDtm.PrepareToReleaseCommunication
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::PrepareToReleaseCommunication")
        ' success stays True only if every channel's Close returns True. A channel that is not an
        ' IChannel is traced and then still cast, so the cast raises an exception.
        Dim success As Boolean = True 'Param'd
        Dim thisChnl As IFdtChannel
        Dim mgmtObj As IChannel
        For Each thisChnl In Me.mChannelList
            If Not TypeOf thisChnl Is IChannel Then SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Channel interface is missmatch.")
            mgmtObj = CType(thisChnl, IChannel)
            Dim ret As Boolean = mgmtObj.Close()
            If Not ret Then
                success = False 'Param'd
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Channel to close is failed.")
            End If
        Next

        Dim containerObj As Jigfdt.Fdt100.IDtmEvents
        ' The container is notified as offline, and mOnline is cleared, only when all channels
        ' closed and the container supports IDtmEvents. Otherwise, if the container offers
        ' IFdtDialog, the UserMessage.xml dialog is shown and the online flag is left unchanged.
        If success AndAlso TypeOf Me.mIFdtContainer Is Jigfdt.Fdt100.IDtmEvents Then 'Param'd
            containerObj = DirectCast(Me.mIFdtContainer, Jigfdt.Fdt100.IDtmEvents)
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "call IDtmEvents::OnOnlineStateChanged")
            containerObj.OnOnlineStateChanged(Me.mSystemTag, False)
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "call IDtmEvents::OnPreparedToReleaseCommunication")
            containerObj.OnPreparedToReleaseCommunication(Me.mSystemTag)
            mOnline = False
        ElseIf TypeOf Me.mIFdtContainer Is Jigfdt.Fdt100.IFdtDialog Then
            Dim dialogObj As Jigfdt.Fdt100.IFdtDialog = DirectCast(Me.mIFdtContainer, Jigfdt.Fdt100.IFdtDialog)
            Dim strXML As String = DocTemplate.ReadXmlTextFile("UserMessage.xml")
            Dim ret As String = dialogObj.UserDialog(Me.mSystemTag, strXML)
        End If

        ' The return value is True whatever the close results were; callers learn the outcome only
        ' through the container notifications.
        Return True
    End Function

    ''' <summary>
    ''' DTM提供のプライベートダイアログの利用の可否を設定します。
    ''' </summary>
    ''' <param name="enabled">"True"は利用可を表し、"False"は利用不可を表す。</param>
    ''' <returns>
    ''' True : 処理成功
    ''' False : 処理失敗
    ''' </returns>
    ''' <remarks>本システムではプライベートダイアログが無いため、本機能は使用されない。</remarks>
    Public Function PrivateDialogEnabled(ByVal enabled As Boolean) As Boolean Implements IDtm.PrivateDialogEnabled
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::PrivateDialogEnabled")
        ' The request is acknowledged as successful without changing any state.
        Return True
    End Function

    ''' <summary>
    ''' FDTコンテナから通信システムとの通信結合解消の要求を受け取ります。
    ''' </summary>
    ''' <returns>
    ''' True : 処理成功
    ''' False : 処理失敗
    ''' </returns>
    ''' <remarks></remarks>
    Public Function ReleaseCommunication() As Boolean Implements IDtm.ReleaseCommunication
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::ReleaseCommunication")
        ' The request is acknowledged without closing channels; PrepareToReleaseCommunication does
        ' that work.
        Return True
    End Function

    ''' <summary>
    ''' FDTコンテナからDTMインスタンスに割り当てられた通信システムへの通信結合の要求を受け取ります。
    ''' </summary>
    ''' <param name="communication">DTMインスタンスの通信インスタンスを表すFDT_COMMUNICATIONオブジェクト</param>
    ''' <returns>
    ''' True : 処理成功
    ''' False : 処理失敗
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SetCommunication(ByVal communication As IFdtCommunication) As Boolean Implements IDtm.SetCommunication
        Dim success As Boolean = True 'Param'd
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::SetCommunication")
        '1) Open each port
        '2) Inform

        Dim rtn As Boolean = False

        Dim thisChnl As IFdtChannel
        Dim mgmtObj As IChannel
        Dim ret As Boolean
        For Each thisChnl In Me.mChannelList
            If Not TypeOf thisChnl Is IChannel Then SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Channel interface is missmatch.")
            mgmtObj = CType(thisChnl, IChannel)
            ret = mgmtObj.Open()
            If ret Then
                ' Because success is constant True here, rtn becomes True as soon as at least one
                ' channel opens. With two channels where only the second opens, rtn is still True.
                ' With no channels at all, rtn stays False and the container is not told anything.
                rtn = rtn Or success 'Param'd
            Else
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Channel to open is failed.")
            End If
        Next

        If rtn Then 'Param'd
            Dim containerObj As Jigfdt.Fdt100.IDtmEvents
            ' The instance is marked online only if the container implements IDtmEvents and has
            ' been notified; otherwise the method returns True while mOnline stays False.
            If TypeOf Me.mIFdtContainer Is Jigfdt.Fdt100.IDtmEvents Then
                containerObj = DirectCast(Me.mIFdtContainer, Jigfdt.Fdt100.IDtmEvents)
                containerObj.OnOnlineStateChanged(Me.mSystemTag, True)
                mOnline = True
            End If
        End If

        Return rtn
    End Function

    ''' <summary>
    ''' FDTコンテナが表示すべき言語をDTMインスタンスに設定する際に呼ばれる関数。
    ''' </summary>
    ''' <param name="languageId">FDTコンテナが動作している言語を表す識別子（Windows OSによる国際化ローカルID）</param>
    ''' <returns>
    ''' True : 処理成功
    ''' False : 処理失敗
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SetLanguage(ByVal languageId As Integer) As Boolean Implements IDtm.SetLanguage
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::SetLanguage")
        Dim rtn As Boolean = False
        ' Only the Windows locale ID &H411 (Japanese, Japan) is accepted. Every other ID returns
        ' False, and Culture is not changed either way.
        If languageId = &H411 Then
            rtn = True
        End If
        Return rtn
    End Function
#End Region 'IDtmImpl

#Region "IDtmActiveXInformation"
    ''' <summary>
    ''' FDTにActiveXコントロールの登録情報（ClassID）を知らせます。
    ''' </summary>
    ''' <param name="functionCall">呼び出しに必要となるファンクションコールの定義</param>
    ''' <returns>CLASS_ID要素の参照パス</returns>
    ''' <remarks>
    ''' 現在定義されているファンクションコールは2種類あります。（本システムが公開している機能外）
    ''' </remarks>
    Public Function GetActiveXGuid(ByVal functionCall As String) As String Implements IDtmActiveXInformation.GetActiveXGuid
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXInformation::GetActiveXGuid")
        'see TG-1-2-8-1
        Dim rtn As String = String.Empty
        Dim functionId As Int32
        Try
            Dim funcObj As DTMFunctionCallSchema = New DTMFunctionCallSchema()
            funcObj.Deserialize(functionCall)
            ' In this String function, Return False yields the text "False" through implicit
            ' conversion, and not an empty string.
            If Not funcObj.Items(0).FDTFunctionCall(0).functionIdSpecified Then
                Return False
            End If
            functionId = funcObj.Items(0).FDTFunctionCall(0).functionId
            ' Function id 1 maps to a fixed control GUID string, and every other id returns an
            ' empty string. Parse errors are rethrown to the caller, unlike in
            ' InvokeFunctionRequest.
            Select Case functionId
                Case 1 'Connection manager
                    rtn = "B0CACE14-6766-43c2-B01C-BF233CFC1783"
                Case Else
                    'no operation
            End Select
        Catch ex As Exception
            Throw
        End Try
        Return rtn
    End Function

    ''' <summary>
    ''' FDTにActiveXコントロールの登録情報（ProgId）を知らせます。
    ''' </summary>
    ''' <param name="functionCall">呼び出しに必要となるファンクションコールの定義</param>
    ''' <returns>PROG_ID要素の参照パス</returns>
    ''' <remarks>現在定義されているファンクションコールは3種類あります。</remarks>
    Public Function GetActiveXProgId(ByVal functionCall As String) As String Implements IDtmActiveXInformation.GetActiveXProgId
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXInformation::GetActiveXProgId")
        'see TG-1-2-8-2
        Dim rtn As String = String.Empty
        Dim functionId As Int32
        Try
            Dim funcObj As DTMFunctionCallSchema = New DTMFunctionCallSchema()
            funcObj.Deserialize(functionCall)
            If Not funcObj.Items(0).FDTFunctionCall(0).functionIdSpecified Then
                Return False
            End If
            functionId = funcObj.Items(0).FDTFunctionCall(0).functionId
            ' Id 1 maps to "ConnectSettingControl" and id 3 to "AboutBox"; ids 2 and any others
            ' return an empty string. A missing functionId returns the text "False", as in
            ' GetActiveXGuid.
            Select Case functionId
                Case 1 'Connection manager
                    rtn = "ConnectSettingControl"
                Case 2 '(reserved)
                    'no operation
                Case 3 'Information dialogue
                    rtn = "AboutBox"
                Case Else
                    'no operation
            End Select
        Catch ex As Exception
            Throw
        End Try
        Return rtn
    End Function
#End Region

#Region "IDtmChannel"
    ''' <summary>
    ''' チャネルリストを返却します。
    ''' </summary>
    ''' <returns>そのDTMインスタンスに含まれるFDT_CHANNELオブジェクトのリスト</returns>
    ''' <remarks></remarks>
    Public Function GetChannels() As IFdtChannelCollection Implements IDtmChannel.GetChannels

        ' The live collection is returned, so changes made later by InitNew1, Load or the release
        ' methods are visible through the reference the caller already holds.
        GetChannels = mChannelList
    End Function
#End Region

#Region "IDtmDocumentation"
    ''' <summary>
    ''' DTM機能定義ファイルに記載したDTMドキュメントのための利用可能なサービスを返却します。
    ''' </summary>
    ''' <param name="functionCall">ドキュメントのコレクションを提供する機能のパラメータ</param>
    ''' <returns>ドキュメントの選択されたコレクションを記載したXMLドキュメント</returns>
    ''' <remarks>サポートしない。</remarks>
    Public Function GetDocumentation(ByVal functionCall As String) As String _
        Implements IDtmDocumentation.GetDocumentation
        Throw New System.NotImplementedException(My.Resources.NoSupportServiceText)
    End Function
#End Region

#Region "IDtmDiagnosis"
    ''' <summary>
    ''' DTMで利用可能なまたは入手システムの現在定義に売り込まれるパラメータセットと入手デバイスの現在定義の比較を実施します。
    ''' </summary>
    ''' <returns>
    ''' True : すべてのパラメータが比較テスト条件を満たしている。
    ''' False : すべてのパラメータが比較テスト条件を満たしていない。
    ''' </returns>
    ''' <remarks>サポートしない。</remarks>
    Public Function Compare() As Boolean Implements IDtmDiagnosis.Compare
        Throw New System.NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    ''' <summary>
    ''' DTMまたは関連するデバイスとの間のいくつかの通信呼び出しを始める通信セットアップの比較の要求を実施します。
    ''' </summary>
    ''' <param name="systemTag">コンテナ識別子</param>
    ''' <returns>
    ''' True : 初期化成功
    ''' False : 初期化失敗
    ''' </returns>
    ''' <remarks>サポートしない。</remarks>
    Public Function InitCompare(ByVal systemTag As String) As Boolean Implements IDtmDiagnosis.InitCompare
        Throw New System.NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    ''' <summary>
    ''' DTMまたは関連デバイスとの通信の比較終了の要求を実施します。
    ''' </summary>
    ''' <returns>
    ''' True : すべてのパラメータが比較テスト条件を満たしている。
    ''' False : すべてのパラメータが比較テスト条件を満たしていない。
    ''' </returns>
    ''' <remarks>サポートしない。</remarks>
    Public Function ReleaseCompare() As Boolean Implements IDtmDiagnosis.ReleaseCompare
        Throw New System.NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    ''' <summary>
    ''' システム内のデータストアのコピーに関連を達成しているデバイスの動作データストアかそのサブセットをシンクロすることを要求します。
    ''' </summary>
    ''' <returns>
    ''' True : すべてのパラメータが等価テスト条件を満たしている。
    ''' False : すべてのパラメータが等価テスト条件を満たしていない。
    ''' </returns>
    ''' <remarks>サポートしない。</remarks>
    Public Function Verify() As Boolean Implements IDtmDiagnosis.Verify
        Throw New System.NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

#End Region

#Region "IDtmInformation"

    ''' <summary>
    ''' DTM情報（タイトル、バージョン、など）を取得します。
    ''' </summary>
    ''' <returns>DTM_INFORMATIONタグの規定された文書</returns>
    ''' <remarks></remarks>
    Public Function GetInformation() As String Implements IDtmInformation.GetInformation
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmInformation::GetInformation")
        'see TG-1-2-10-1
        Dim xmlstr As String = DocTemplate.ReadXmlTextFile("InverterOpeInformation.xml")
        Dim assyname As Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim assemblyCompany As AssemblyCompanyAttribute = _
            TryCast(Attribute.GetCustomAttribute(assyname, _
            GetType(System.Reflection.AssemblyCompanyAttribute)), _
            AssemblyCompanyAttribute)
        Dim assemblyProduct As AssemblyProductAttribute = _
            TryCast(Attribute.GetCustomAttribute(assyname, _
            GetType(System.Reflection.AssemblyProductAttribute)), _
            AssemblyProductAttribute)
        xmlstr = xmlstr.Replace("@productname@", assemblyProduct.Product)
        xmlstr = xmlstr.Replace("@version@", System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())

        Return xmlstr
    End Function

#End Region

#Region "IDtmOnlineDiagnosis"
#Region "Compare (Stub)"
    ''' <summary>
    ''' DTM提供の診断ユーティリティの比較機能を呼び出します。
    ''' </summary>
    ''' <returns>DOC_RESULTタグの規定された文書</returns>
    ''' <remarks></remarks>
    Public Function Compare1() As String Implements IDtmOnlineDiagnosis.Compare
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmOnlineDiagnosis::Compare")
        Throw New System.NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

#End Region
    ''' <summary>
    ''' FDTコンテナに、この機能のために定義されたDTM状態情報を返却します。
    ''' </summary>
    ''' <returns>DTM_DEVICE_STATUSタグの規定された文書</returns>
    ''' <remarks></remarks>
    Public Function GetDeviceStatus() As String Implements IDtmOnlineDiagnosis.GetDeviceStatus
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmOnlineDiagnosis::GetDeviceStatus")
        Dim rtn As Boolean
        ' The array pairs namespace prefixes with schema files: the "fdt" prefix goes with the FDT
        ' data-types schema, and the empty prefix with the device-status schema. Both are resolved
        ' against mSchemaPath, which Environment sets.
        Dim assoc(0 To 1, 0 To 1) As String
        assoc(0, 0) = "fdt" : assoc(0, 1) = "FDTDataTypesSchema.xml"
        assoc(1, 0) = "" : assoc(1, 1) = "DTMDeviceStatusSchema.xml"

        Dim xmlstr As String = DocTemplate.ReadXmlTextFile("InverterOpeDeviceStatus.xml")
        Dim xmlDoc As XdrXmlDocument = New XdrXmlDocument(assoc, mSchemaPath)
        rtn = xmlDoc.LoadXmlDoc(xmlstr)
        ' The template's statusFlag attribute is overwritten with mDeviceStatus, "ok" unless
        ' another class changed it. The Boolean result of LoadXmlDoc is not checked before this.
        xmlDoc.SetXmlAttrValue("//DtmDeviceStatus/@fdt:statusFlag", mDeviceStatus)
        Return (CType(xmlDoc.XmlObject, MSXML2.IXMLDOMDocument2).xml)
    End Function
#End Region

#Region "IDtmParameter"
    ''' <summary>
    ''' DTMにおけるオペレータのために利用可能なパラメータをXMLドキュメントで返却します。
    ''' </summary>
    ''' <param name="parameterPath">
    ''' オプション。
    ''' パラメータを含むサブセットに対するパス（データストア内のノードパス）を表す文字列。
    ''' </param>
    ''' <returns>選択されたパラメータを表すXMLドキュメント</returns>
    ''' <remarks></remarks>
    Public Function GetParameters(ByVal parameterPath As String) As String Implements IDtmParameter.GetParameters
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmParameter::GetParameters")

        Dim rtnXmlDoc As String = mParameter.GetXmlDocument()
        ' Every @DeviceType@ placeholder in the parameter document is replaced with the install
        ' path. parameterPath is not used, so the whole document is always returned.
        rtnXmlDoc = rtnXmlDoc.Replace("@DeviceType@", SharedResource.installPath)
        Return rtnXmlDoc
    End Function

    ''' <summary>
    ''' DTMのパラメータを設定します。
    ''' </summary>
    ''' <param name="parameterPath">
    ''' オプション。
    ''' パラメータを含むサブセットに対するパス（データストア内のノードパス）を表す文字列。
    ''' </param>
    ''' <param name="FdtXmlDocument">選択されたパラメータサブセットを表すXMLドキュメント</param>
    ''' <returns>
    ''' True : パラメータ設定成功
    ''' False : パラメータ設定失敗
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SetParameters(ByVal parameterPath As String, ByVal FdtXmlDocument As String) As Boolean Implements IDtmParameter.SetParameters
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmParameter::SetParameters")
        Dim rtn As Boolean = False
        Dim succeed As Boolean
        ' The container's data-set lock must be obtained first. Without it the method traces a
        ' warning and returns False without touching the parameters.
        succeed = Me.mIFdtContainer.LockDataSet(Me.mSystemTag)
        If succeed = True Then
            Try
                ' A SaveRequest goes to the container only after SetParameter succeeds. The
                ' Finally block releases the lock whether SetParameter returns False or throws.
                succeed = mParameter.SetParameter(parameterPath, FdtXmlDocument)
                If succeed Then
                    rtn = True
                    Me.mIFdtContainer.SaveRequest(Me.mSystemTag)
                End If
            Finally
                succeed = Me.mIFdtContainer.UnlockDataSet(Me.mSystemTag)
            End Try
        Else
            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Now parameter is locked. SetParameters can not proceed.")
        End If
        Return rtn
    End Function

#End Region

#Region "IDtmSingleInstanceDataAccess"
    ''' <summary>
    ''' DTMインスタンスが（データを）交換する単一アイテムのリストを取得する機能。
    ''' </summary>
    ''' <returns>リストのXML文書</returns>
    ''' <remarks>サポートしない。</remarks>
    Public Function GetItemList() As String Implements IDtmSingleInstanceDataAccess.GetItemList
        Throw New System.NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    ''' <summary>
    ''' DTMインスタンスが交換する単一の写しを取得する機能。
    ''' </summary>
    ''' <param name="itemSelectionList">
    ''' ItemSelectionListはGet-ItemListで返却されるXML文書の要素ItemListId要素の内容から作成されます。
    ''' SubSetを要求するオプションの子ノードをもつ要求項目のリストを含みます。
    ''' </param>
    ''' <returns>取得データを含むデータセット</returns>
    ''' <remarks>サポートしない。</remarks>
    Public Function Read(ByVal itemSelectionList As String) As String Implements IDtmSingleInstanceDataAccess.Read
        Throw New System.NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    ''' <summary>
    ''' DTMインスタンスが交換する単一の書き込みを開始する機能。
    ''' </summary>
    ''' <param name="itemList">それぞれの設定されるアイテムを含むデータセット（XML文書）</param>
    ''' <returns>ターゲットのために書き込まれていない追加情報を含むデータセット（XML文書）</returns>
    ''' <remarks>サポートしない。</remarks>
    Public Function Write(ByVal itemList As String) As String Implements IDtmSingleInstanceDataAccess.Write
        Throw New System.NotImplementedException(My.Resources.NoSupportServiceText)
    End Function
#End Region

#Region "IFdtEvents"

    Public Sub OnChildParameterChanged(ByVal systemTag As String) Implements IFdtEvents.OnChildParameterChanged
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleDeviceDataAccess::OnChildParameterChanged")
        'not used (always empty)
    End Sub

    ''' <summary>
    ''' ユーザ（オペレータ）が同一FDT情報へのアクセス権を取得したときに事象の発行の要求を受けます。
    ''' </summary>
    ''' <param name="systemTag">FDTデータへの鍵開通権が取得された時の識別（コンテナ識別子）。</param>
    ''' <param name="userName">FDTデータを鍵開通するユーザ名</param>
    ''' <remarks></remarks>
    Public Sub OnLockDataSet(ByVal systemTag As String, ByVal userName As String) _
    Implements IFdtEvents.OnLockDataSet
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IFdtEvents::OnLockDataSet")
        'not used (always empty)
    End Sub

    ''' <summary>
    ''' パラメータの変化事象要求における内部処理（未定義）。
    ''' </summary>
    ''' <param name="systemTag">FDTコンテナにおいてオペレータによって選択されたDTMインスタンス</param>
    ''' <param name="parameter">変更されたパラメータを含むFDTデバイス、チャネル、プロトコルを示すXML文書</param>
    ''' <remarks>サポートしない。</remarks>
    Public Sub OnParameterChanged(ByVal systemTag As String, ByVal parameter As String) _
        Implements IFdtEvents.OnParameterChanged
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IFdtEvents::OnParameterChanged")
        Throw New System.NotImplementedException(My.Resources.NoSupportServiceText)
    End Sub

    ''' <summary>
    ''' 同一FDT情報へのアクセス権が開放されるときに事象の発行の要求を受けます。
    ''' </summary>
    ''' <param name="systemTag">FDTデータへの鍵が開放された時の識別（コンテナ識別子）。</param>
    ''' <param name="userName">FDTデータを鍵開放するユーザ名</param>
    ''' <returns>
    ''' True : 通信のためにロックされたデバイス群を開放する。
    ''' False : 通信のためにロックされたデバイス群を開放しない。
    ''' </returns>
    ''' <remarks>
    ''' DTM群はコンテナによって管理されており、コンテナによってイベントが通知される場合があります。
    ''' この場合それぞれのDTMやチャネルは、コンテナから直接イベントの通知を受けるのではなく、コンテナ上で管理されるDTMを通じてイベントを受け取ることとなり、
    ''' このメソッドが呼び出されます
    ''' </remarks>
    Public Function OnUnlockDataSet(ByVal systemTag As String, ByVal userName As String) As Boolean _
        Implements IFdtEvents.OnUnlockDataSet
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IFdtEvents::OnUnlockDataSet")
        'return true すべての鍵を開放する
        'return false すべての鍵を開放しない

        Return True
    End Function

#End Region

End Class
