' Sends Modbus serial requests to a device as FDT XML through an IFdtCommunication channel, and
' turns the XML replies into CommunicationResult values. Connect and Disconnect fill their
' templates, and the two connect decoders set mOnline and mCommunicationReference from the reply.
' TransactionRequest stores each request under its invokeId and appends the id to a FIFO queue.
' TransactionExecute sends the head of the queue only while online and while no request is in
' flight, using InvInfoCls to map data ids to register or coil addresses.
' DecodeTransactionResponce matches the reply to the in-flight request, runs its callback, clears
' the slot and starts the next request. The queue, the request dictionary and the in-flight slot
' are shared state, and all changes to them are made while holding mTransmittingDataLock.
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class ModbusSerialCommunication
    Inherits BasicCommunication

#Region "Class Member Declarations"
    ''' <summary>
    ''' Schema folder handed to every XdrXmlDocument the connect and disconnect decoders build. It
    ''' is read at each decode, so a new value applies from the next decode onward.
    ''' </summary>
    Private mSchemaPath As String

    ''' <summary>
    ''' Each row pairs a namespace prefix with a schema file name. The prefixes match the xmlns
    ''' declarations in the request templates below, and the last row matches their unprefixed
    ''' xmlns. The connect and disconnect decoders pass this table to XdrXmlDocument so that XPaths
    ''' such as //fdt:CommunicationError resolve.
    ''' </summary>
    Private mResponseSchemas(,) As String = New String(,) {{"mb", "FDTModbusAddressSchema.xml"}, _
                                                           {"fdtparam", "DTMParameterSchema.xml"}, _
                                                           {"fdt", "FDTDataTypesSchema.xml"}, _
                                                           {"", "FDTModbusCommunicationSchema.xml"}}

    ''' <summary>
    ''' Holds the same rows as mResponseSchemas except the fdtparam row.
    ''' </summary>
    Private mTransactionResponseSchemas(,) As String = New String(,) {{"mb", "FDTModbusAddressSchema.xml"}, _
                                                                      {"fdt", "FDTDataTypesSchema.xml"}, _
                                                                      {"", "FDTModbusCommunicationSchema.xml"}}

    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

#End Region

    ' S06-04-24 SO0170 ADD-S
    '  (追加) File separation 
#Region "File separation"
#Region "FDT Interface"
    ''' <summary>
    ''' The channel passed in by the constructor. Connect, Disconnect and TransactionExecute all
    ''' send their finished XML strings through it.
    ''' </summary>
    Private mIFdtCommunication As Jigfdt.Fdt100.IFdtCommunication
#End Region
#End Region
    ' S06-04-24 SO0170 ADD-E

#Region "Class Property Declarations"

#Region "Configuration"
    ''' <summary>
    ''' Write-only. Callers set it, and it is consumed only when a decoder builds an XdrXmlDocument.
    ''' </summary>
    Friend Overrides WriteOnly Property SchemaPath() As String
        Set(ByVal value As String)
            mSchemaPath = value
        End Set
    End Property

#End Region

#Region "Communication State"

    Private mConnecting As Boolean
    Private mDisconnecting As Boolean

    Public Overrides Property Tag() As String
        Get
            Return mTag
        End Get
        Set(ByVal value As String)
            mTag = value
        End Set
    End Property

    Private mTag As String

    ''' <summary>
    ''' Slave address put into the connect request as-is. Connect reads it at call time, so it must
    ''' be set before Connect to take effect.
    ''' </summary>
    Public Overrides Property Address() As String
        Get
            Return mAddress
        End Get
        Set(ByVal value As String)
            mAddress = value
        End Set
    End Property
    ''' <summary>
    ''' Default slave address, used when Address is never assigned.
    ''' </summary>
    Private mAddress As String = "01"

    ''' <summary>
    ''' Filled from the ConnectResponse or DisconnectResponse attribute. It is substituted into the
    ''' disconnect template and every transaction template, and transaction responses of the success
    ''' kinds are accepted only when their communicationReference equals this value.
    ''' </summary>
    Public Overrides Property CommunicationReference() As String
        Get
            Return mCommunicationReference
        End Get
        Set(ByVal value As String)
            mCommunicationReference = value
        End Set
    End Property
    Private mCommunicationReference As String

#End Region
#Region "Data exchanging control"
    ''' <summary>
    ''' Assigned once by the constructor and passed to ConnectRequest so the channel knows which
    ''' protocol to open.
    ''' </summary>
    Private mProtocolId As String = Nothing
    ''' <summary>
    ''' Becomes True only when DecodeConnectResponce sees ConnectResponse. While it is False,
    ''' TransactionExecute returns without sending, so new requests just accumulate in the queue.
    ''' </summary>
    Private mOnline As Boolean = False

    Public Overrides ReadOnly Property ProtocolId() As String
        Get
            Return mProtocolId
        End Get
    End Property

    ''' <summary>
    ''' Setting False through this property discards every pending request. Assigning mOnline
    ''' directly (as the disconnect decoder does) does not discard them.
    ''' </summary>
    Public Overrides Property Online() As Boolean
        Get
            Return mOnline
        End Get
        Set(ByVal value As Boolean)
            mOnline = value
            ' Pending requests are dropped silently: their callbacks are never invoked. The
            ' in-flight request stays in mTransmitting so that its reply or its failure path can
            ' still call back and clear it.
            If Not mOnline Then
                ' リクエスト発行中のデータ
                SyncLock mTransmittingDataLock
                    ' Queue and dictionary are cleared together under the lock, which keeps
                    ' TransactionExecute's rule intact: each queued id has a dictionary entry.
                    mTransactionQueue.Clear()
                    mTransactionRequestList.Clear()
                    ' mTransmittingは放置(コールバックでNothingクリア)
                End SyncLock
            End If
        End Set
    End Property

    Private Const cModbusSerialConnectRequest As String = "<?xml version=""1.0"" encoding=""utf-16"" ?>" & _
        "<FDT xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" " & _
        "xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"" " & _
        "xmlns:mb = ""x-schema:FDTModbusAddressSchema.xml"">" & _
        "<ConnectRequest fdt:systemTag=""@systemTag@"">" & _
        "<mb:ModbusSerial slaveAddress=""@slaveAddress@""/>" & _
        "</ConnectRequest>" & _
        "</FDT>"
    ''' <summary>
    ''' A fixed status document with statusFlag "ok" and no placeholders.
    ''' </summary>
    Private Const cModbusSerialDeviceStatus As String = "<?xml version=""1.0"" encoding=""utf-16"" ?>" & _
        "<FDT xmlns=""x-schema:DTMDeviceStatusSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" & _
        "<DtmDeviceStatus fdt:statusFlag=""ok"">" & _
        "</DtmDeviceStatus></FDT>"
    Private Const cModbusSerialDisconnectRequest As String = "<?xml version=""1.0"" encoding=""utf-16"" ?>" & _
        "<FDT xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" & _
        "<DisconnectRequest communicationReference=""@communicationReference@""/></FDT>"

    ''' <summary>
    ''' Sub-function and data are fixed at 0000, so only the communication reference is filled in.
    ''' </summary>
    Private Const cModbusSerialTransactionRequestDiagnostics As String = _
    "<?xml version=""1.0""?>" & _
    "<FDT    xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:FDTModbusAddressSchema.xml"">" & _
    "<DiagnosticsReq communicationReference=""@communicationReference@"" " & _
    "diagnosticsSubFct=""0000"" diagnosticsData=""0000""/></FDT>"

    Private Const cModbusSerialTransactionRequestReadCoils As String = _
    "<?xml version=""1.0""?>" & _
    "<FDT    xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:FDTModbusAddressSchema.xml"">" & _
    "<ReadCoilsReq communicationReference=""@communicationReference@"" " & _
    "startAddress=""@startAddress@"" quantity=""@quantity@""/></FDT>"

    Private Const cModbusSerialTransactionRequestReadHoldingRegisters As String = _
    "<?xml version=""1.0""?>" & _
    "<FDT    xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:FDTModbusAddressSchema.xml"">" & _
    "<ReadHoldingRegistersReq communicationReference=""@communicationReference@"" " & _
    "startAddress=""@startAddress@"" quantity=""@quantity@""/></FDT>"

    Private Const cModbusSerialTransactionRequestWriteMultipleCoils As String = _
    "<?xml version=""1.0""?>" & _
    "<FDT    xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" & _
    "<WriteMultipleCoilsReq communicationReference=""@communicationReference@"" " & _
    "outputAddress=""@outputAddress@"" multipleCoilValues=""@multipleCoilValues@""/></FDT>"

    Private Const cModbusSerialTransactionRequestWriteMultipleRegisters As String = _
    "<?xml version=""1.0""?>" & _
    "<FDT    xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:FDTModbusAddressSchema.xml"">" & _
    "<WriteMultipleRegistersReq communicationReference=""@communicationReference@"" " & _
    "outputAddress=""@outputAddress@"" registerValues=""@registerValues@""/></FDT>"

    Private Const cModbusSerialTransactionRequestWriteSingleCoil As String = _
    "<?xml version=""1.0""?>" & _
    "<FDT    xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"" xmlns:mb = ""x-schema:FDTModbusAddressSchema.xml"">" & _
    "<WriteSingleCoilReq communicationReference=""@communicationReference@"" " & _
    "outputAddress=""@outputAddress@"" singleCoilValue=""@singleCoilValue@""/></FDT>"

    Private Const cModbusSerialTransactionRequestWriteSingleRegister As String = _
    "<?xml version=""1.0""?>" & _
    "<FDT    xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:FDTModbusAddressSchema.xml"">" & _
    "<WriteSingleRegisterReq communicationReference=""@communicationReference@"" " & _
    "outputAddress=""@outputAddress@"" singleRegister=""@singleRegister@""/></FDT>"

#End Region

#Region "Transaction management"
    Private mTransReqTemplate As String
    ' トランザクション要求情報
    Private mTransactionRequestList As IDictionary(Of String, TransactionRequestInfo) = New Dictionary(Of String, TransactionRequestInfo)
    ''' <summary>
    ''' FIFO of invokeIds waiting to be sent. The request data lives in mTransactionRequestList
    ''' under the same id. Both collections are changed only while holding mTransmittingDataLock.
    ''' </summary>
    Private mTransactionQueue As IList(Of String) = New List(Of String)
    ''' <summary>
    ''' The single request currently sent and awaiting a reply. Nothing means idle. Only
    ''' TransactionExecute fills it, and it is cleared after its callback runs.
    ''' </summary>
    Private mTransmitting As TransactionRequestInfo = Nothing
    ''' <summary>
    ''' Guards the queue, the request dictionary and mTransmitting. Callbacks run while it is held.
    ''' </summary>
    Private mTransmittingDataLock As Object = New Object

#End Region

    ' 加速度・減速度ランプ及び高速通信用
    Private mINVInfoClass As INVInfoClass
    Private callbackFunction As DtmCommunication.callbackFunction
    ''' <summary>
    ''' Public field behind DownUPDataSize, so it can be changed directly from outside.
    ''' </summary>
    Public mDownUPDataSize As Short = 32
    ''' <summary>
    ''' Public field behind StatusInterval.
    ''' </summary>
    Public mStatusInterval As Short = 100
    ' VDFネットワークエラー対応(起動リトライ処理用)
    Public Overrides ReadOnly Property TransmittingInvokeId() As String
        Get
            ' Read under the lock so the result reflects one consistent state of mTransmitting.
            SyncLock mTransmittingDataLock
                If Not mTransmitting Is Nothing Then
                    Return mTransmitting.invokeId
                Else
                    ' Returned when idle, so callers can compare against String.Empty instead of
                    ' checking for Nothing.
                    Return String.Empty
                End If
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Returns mDownUPDataSize, 32 unless it was reassigned.
    ''' </summary>
    Public Overrides ReadOnly Property DownUPDataSize() As Short
        Get
            Return mDownUPDataSize
        End Get
    End Property

    Public Overrides ReadOnly Property StatusInterval() As Short
        Get
            Return mStatusInterval
        End Get
    End Property
#End Region

#Region "初期化/終了"
    ''' <summary>
    ''' Only stores the collaborators. No connection is opened here, and mOnline stays False until a
    ''' ConnectResponse is decoded.
    ''' </summary>
    Public Sub New(ByVal parent As FdtInterfaceImpl, _
                    ByVal iFdtCommunication As Jigfdt.Fdt100.IFdtCommunication, _
                    ByVal protocolId As String, _
                    ByVal cpInvInfo As INVInfoClass)
        ' TransactionExecute reaches InvInfoCls and SetIniCls through this reference to turn data
        ' ids into Modbus addresses and sizes.
        Me.mFdtInterfaceImpl = parent   ' FDTインタフェース実装クラス内部データを生成する時にFDTインタフェース実装クラスを設定する。
        mIFdtCommunication = iFdtCommunication
        mProtocolId = protocolId
        mINVInfoClass = cpInvInfo
    End Sub
#End Region

#Region "Operations"

    ''' <summary>
    ''' Returns whatever ConnectRequest returns, meaning only that the request was handed over.
    ''' Being online depends on the later DecodeConnectResponce. Example: systemtag "T1" with the
    ''' default address gives &lt;ConnectRequest fdt:systemTag="T1"&gt;&lt;mb:ModbusSerial
    ''' slaveAddress="01"/&gt;.
    ''' </summary>
    Public Overrides Function Connect(ByVal callBack As Jigfdt.Fdt100.IFdtCommunicationEvents, ByVal invokeId As String, ByVal systemtag As String) As Boolean
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "call ModbusSerialCommunication::ConnectRequest")
        ' リクエスト文字列生成
        Dim request As String = cModbusSerialConnectRequest.Replace("@systemTag@", systemtag)
        ' The current mAddress is used verbatim, with no formatting or range check here.
        request = request.Replace("@slaveAddress@", mAddress)

        ' リクエストXMLの送信
        Return Me.mIFdtCommunication.ConnectRequest(callBack, invokeId, Me.ProtocolId, request)
    End Function

    ''' <summary>
    ''' Uses the reference stored from the connect response. mOnline is not changed here; that
    ''' happens only when DecodeDisconnectResponce sees DisconnectResponse.
    ''' </summary>
    Public Overrides Function Disconnect(ByVal invokeId As String) As Boolean
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "call ModbusSerialCommunication::DisconnectRequest")
        ' リクエスト文字列生成
        Dim request As String = cModbusSerialDisconnectRequest.Replace("@communicationReference@", mCommunicationReference)

        ' リクエストXMLの発行
        Dim result As Boolean = Me.mIFdtCommunication.DisconnectRequest(invokeId, request)

        Return result
    End Function

#Region "Command decoding"
    ''' <summary>
    ''' Loads the reply with the schema table and branches on the first child of FDT.
    ''' ConnectResponse brings the object online and stores the reference. fdt:CommunicationError
    ''' copies the four error attributes. Any other tag leaves comError at its defaults. The return
    ''' value is mOnline, not comError.Success.
    ''' </summary>
    Public Overrides Function DecodeConnectResponce(ByVal response As String, ByRef comError As CommunicationResult) As Boolean
        Dim estruct As New CommunicationResult

        ' コマンド解析
        Try
            Dim xmldoc As New XdrXmlDocument(mResponseSchemas, mSchemaPath)
            Dim result As Boolean = xmldoc.LoadXmlDoc(response)
            ' Only the element name decides the branch, for example "ConnectResponse" or the
            ' prefixed "fdt:CommunicationError".
            Dim tagname As String = xmldoc.GetXmlChildTagName("//FDT")

            If tagname = "ConnectResponse" Then
                ' From here on, TransactionExecute may send queued requests. Nothing is triggered
                ' here, though; sending starts at the next TransactionRequest or reply.
                mOnline = True
                estruct.Success = True

                ' This reference is substituted into all later transaction and disconnect
                ' requests, and transaction replies are matched against it.
                mCommunicationReference = xmldoc.GetAttributeValue("//ConnectResponse/@communicationReference")

            ElseIf tagname = "fdt:CommunicationError" Then
                estruct.Success = False
                estruct.CommunicationError = xmldoc.GetAttributeValue("//fdt:CommunicationError/@communicationError")
                estruct.Tag = xmldoc.GetAttributeValue("//fdt:CommunicationError/@tag")
                ' Integer.Parse throws on a missing or non-decimal errorCode. The catch then
                ' replaces CommunicationError with "Exception", while Tag keeps the value already
                ' copied.
                estruct.ErrorCode = Integer.Parse(xmldoc.GetAttributeValue("//fdt:CommunicationError/@errorCode"))
                estruct.Descriptor = xmldoc.GetAttributeValue("//fdt:CommunicationError/@descriptor")
            End If
        Catch ex As Exception
            ' Any failure, including a reply that does not load, is reported as Success False with
            ' CommunicationError "Exception".
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            estruct.Success = False
            estruct.CommunicationError = "Exception"
        End Try
        comError = estruct
        ' Returns the resulting online state, which is the earlier state when the reply was an
        ' error or an unknown tag.
        Return mOnline
    End Function

    ''' <summary>
    ''' Mirrors DecodeConnectResponce. A DisconnectResponse takes the object offline and stores the
    ''' reference from that reply. The return value is again mOnline.
    ''' </summary>
    Public Overrides Function DecodeDisconnectResponce(ByVal response As String, ByRef comError As CommunicationResult) As Boolean
        Dim estruct As New CommunicationResult

        ' コマンド解析
        Try
            Dim xmldoc As New XdrXmlDocument(mResponseSchemas, mSchemaPath)
            Dim result As Boolean = xmldoc.LoadXmlDoc(response)
            Dim tagname As String = xmldoc.GetXmlChildTagName("//FDT")

            If tagname = "DisconnectResponse" Then
                ' Assigning the field, not the Online property, keeps the queue and the request
                ' dictionary. Those requests are sent only after a later connect and a later call
                ' into TransactionExecute.
                mOnline = False
                estruct.Success = True

                mCommunicationReference = xmldoc.GetAttributeValue("//DisconnectResponse/@communicationReference")

            ElseIf tagname = "fdt:CommunicationError" Then
                estruct.Success = False
                estruct.CommunicationError = xmldoc.GetAttributeValue("//fdt:CommunicationError/@communicationError")
                estruct.Tag = xmldoc.GetAttributeValue("//fdt:CommunicationError/@tag")
                estruct.ErrorCode = Integer.Parse(xmldoc.GetAttributeValue("//fdt:CommunicationError/@errorCode"))
                estruct.Descriptor = xmldoc.GetAttributeValue("//fdt:CommunicationError/@descriptor")
            End If
        Catch ex As Exception
            ' Same error mapping as the connect decoder.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            estruct.Success = False
            estruct.CommunicationError = "Exception"
        End Try
        comError = estruct
        Return mOnline
    End Function
#Region " Define transaction responses "
    ''' <summary>
    ''' Accepts a reply only for the request in mTransmitting. It reads the first element name with
    ''' a regex, validates and extracts fields per reply kind, hands the result to the request's
    ''' callback, frees the slot and starts the next queued request.
    ''' </summary>
    Public Overrides Sub DecodeTransactionResponce(ByVal invokeId As String, ByVal response As String)

        SyncLock mTransmittingDataLock
            ' A reply for a stale or unknown invokeId is dropped. No callback runs and the
            ' in-flight request keeps waiting.
            If mTransmitting Is Nothing OrElse mTransmitting.invokeId <> invokeId Then
                Return
            End If
        End SyncLock

        ' The result carries the original request's command and data id, so the callback can tell
        ' which request finished.
        Dim estruct As New CommunicationResult
        estruct.InvokeId = invokeId
        estruct.CommandType = mTransmitting.command
        estruct.ParameterID = mTransmitting.dataId

        ' コマンド解析
        Try
            ' レスポンスFrameの先頭タグを取得
            Dim reg1str = "<FDT[^>]*>[^<]*<([\w:]+)"
            ' Captures the first element name after the FDT start tag, allowing text such as
            ' whitespace between them. \w plus ":" keeps prefixes, so "<FDT
            ' xmlns=...><fdt:CommunicationError ..." yields "fdt:CommunicationError".
            Dim reg1 As New System.Text.RegularExpressions.Regex(reg1str)
            Dim mth1 As System.Text.RegularExpressions.Match = reg1.Match(response)
            If Not mth1.Success Then
                ' A reply without that shape goes to the catch and is reported as "Exception".
                Throw New System.ArgumentException("fieldbusFrame")
            End If
            Dim resptag As String = mth1.Groups(1).Value

            ' 通信コマンドに応じて サクセスパターンとエラーパターンを解析
            Dim regstr As String
            Dim succFlag As Boolean = True

            If resptag = "ReadCoilsRsp" Then
                ' Read Coilレスポンスの場合
                regstr = "<ReadCoilsRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*multipleCoilValues\s*=\s*""(\d+)""){2}"
                ' The alternation repeated {2} accepts the two attributes in either order. Group 1
                ' is the reference and group 2 the coil bits. Example:
                ' communicationReference="1a-2b" multipleCoilValues="101" gives group 1 "1a-2b"
                ' and group 2 "101".
                Dim reg As New System.Text.RegularExpressions.Regex(regstr)
                Dim mth As System.Text.RegularExpressions.Match = reg.Match(response)
                Dim commrefstr As String = mth.Groups(1).Value
                ' Success needs a match, a non-empty value string and the same reference as the
                ' current connection. A reply for another connection counts as failure.
                If mth.Success And mth.Groups(2).Value.Length > 0 And commrefstr = mCommunicationReference Then
                    estruct.ReceiveData = mth.Groups(2).Value ' レスポンスから取得できるSingleCoilValueは読み出しビット値
                    ' Command is reused to carry the number of coil digits returned. For example,
                    ' "101" gives "3".
                    estruct.Command = estruct.ReceiveData.Length.ToString
                    estruct.Success = True
                Else
                    estruct.Success = False
                End If

            ElseIf resptag = "ReadHoldingRegistersRsp" Then
                ' Read Holding Registerストレスポンスの場合
                regstr = "<ReadHoldingRegistersRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*registerValues\s*=\s*""([0-9a-fA-F]+)""){2}"
                ' Same two-attribute pattern as for coils, but registerValues is hex text.
                Dim reg As New System.Text.RegularExpressions.Regex(regstr)
                Dim mth As System.Text.RegularExpressions.Match = reg.Match(response)
                Dim commrefstr As String = mth.Groups(1).Value
                If mth.Success And mth.Groups(2).Value.Length > 0 And commrefstr = mCommunicationReference Then
                    estruct.ReceiveData = mth.Groups(2).Value ' レスポンスから取得できるregisterValuesは16進４桁表記文字列
                    ' Gives the byte count: two hex digits per byte, so "00640001" (8 digits)
                    ' gives "4".
                    estruct.Command = (estruct.ReceiveData.Length / 2).ToString
                    estruct.Success = True
                Else
                    estruct.Success = False
                End If

            ElseIf resptag = "WriteSingleCoilRsp" Then
                ' Write Single Coilストレスポンスの場合
                regstr = "<WriteSingleCoilRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
                ' Write replies carry no data, so only the reference is checked.
                Dim reg As New System.Text.RegularExpressions.Regex(regstr)
                Dim mth As System.Text.RegularExpressions.Match = reg.Match(response)
                Dim commrefstr As String = mth.Groups(1).Value
                If mth.Success And commrefstr = mCommunicationReference Then
                    estruct.Success = True
                Else
                    estruct.Success = False
                End If

            ElseIf resptag = "WriteSingleRegisterRsp" Then
                ' Write Single Registerストレスポンスの場合
                regstr = "<WriteSingleRegisterRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
                ' As for single coils, only a matching reference is required for success.
                Dim reg As New System.Text.RegularExpressions.Regex(regstr)
                Dim mth As System.Text.RegularExpressions.Match = reg.Match(response)
                Dim commrefstr As String = mth.Groups(1).Value
                If mth.Success And commrefstr = mCommunicationReference Then
                    estruct.Success = True
                Else
                    estruct.Success = False
                End If

            ElseIf resptag = "DiagnosticsRsp" Then
                ' Diagストレスポンスの場合
                regstr = "<DiagnosticsRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
                ' The diagnostics echo data is not read; only the reference decides success.
                Dim reg As New System.Text.RegularExpressions.Regex(regstr)
                Dim mth As System.Text.RegularExpressions.Match = reg.Match(response)
                Dim commrefstr As String = mth.Groups(1).Value
                If mth.Success And commrefstr = mCommunicationReference Then
                    estruct.Success = True
                Else
                    estruct.Success = False
                End If

            ElseIf resptag = "WriteMultipleCoilsRsp" Then
                ' Write Multiple Coilsレスポンスの場合
                regstr = "<WriteMultipleCoilsRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
                ' Same reference-only check as the other write replies.
                Dim reg As New System.Text.RegularExpressions.Regex(regstr)
                Dim mth As System.Text.RegularExpressions.Match = reg.Match(response)
                Dim commrefstr As String = mth.Groups(1).Value
                If mth.Success And commrefstr = mCommunicationReference Then
                    estruct.Success = True
                Else
                    estruct.Success = False
                End If

            ElseIf resptag = "WriteMultipleRegistersRsp" Then
                ' Write Multiple Registersレスポンスの場合
                regstr = "<WriteMultipleRegistersRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
                ' Reference-only check. The written values are not compared.
                Dim reg As New System.Text.RegularExpressions.Regex(regstr)
                Dim mth As System.Text.RegularExpressions.Match = reg.Match(response)
                Dim commrefstr As String = mth.Groups(1).Value
                If mth.Success And commrefstr = mCommunicationReference Then
                    estruct.Success = True
                Else
                    estruct.Success = False
                End If

            ElseIf resptag = "fdt:CommunicationError" Then
                '　上記コマンドでない場合、かつFrameの先頭タグが"fdt:CommunicationError"の場合
                ' エラーレスポンスの場合
                regstr = "<fdt:CommunicationError\s(?:[^>]*communicationError\s*=\s*""(.+)""|[^>]*tag\s*=\s*""(.*)""|[^>]*errorCode\s*=\s*""(.*)""|[^>]*descriptor\s*=\s*""(.*)""){4}"
                ' {4} lets the four attributes come in any order. Groups 1–4 are
                ' communicationError, tag, errorCode and descriptor. No reference check is made
                ' for this reply kind.
                Dim reg As New System.Text.RegularExpressions.Regex(regstr)
                Dim mth As System.Text.RegularExpressions.Match = reg.Match(response)
                If mth.Success Then
                    estruct.CommunicationError = mth.Groups(1).Value   ' タグ"fdt:CommunicationError"のcommunicationError属性
                    estruct.Tag = mth.Groups(2).Value                  ' タグ"fdt:CommunicationError"のtag属性
                    ' errorCode is parsed as hex, so "10" becomes 16. If parsing fails, TryParse
                    ' leaves ErrorCode at 0.
                    Integer.TryParse(mth.Groups(3).Value, Globalization.NumberStyles.AllowLeadingWhite Or _
                            Globalization.NumberStyles.AllowTrailingWhite Or _
                            Globalization.NumberStyles.AllowHexSpecifier, Globalization.CultureInfo.InvariantCulture, estruct.ErrorCode) ' 文字列->Integerへ変換
                    estruct.Descriptor = mth.Groups(4).Value           ' タグ"fdt:CommunicationError"のdescriptor属性
                Else
                    ' Fallback used when the attributes cannot be matched. 9999 marks an error
                    ' reply whose details could not be read.
                    estruct.CommunicationError = "unknown"
                    estruct.Tag = ""
                    estruct.ErrorCode = 9999
                    estruct.Descriptor = ""
                End If
                ' An error reply is a failure whether or not its details were parsed.
                estruct.Success = False

            ElseIf resptag = "ModbusExceptionRsp" Then
                ' Modbusエラーレスポンスの場合
                regstr = "<ModbusExceptionRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*modbusExceptionCode\s*=\s*""([0-9a-fA-F]+)""){2}"
                ' Group 1 is the reference and group 2 the exception code, with the two attributes
                ' in either order.
                Dim reg As New System.Text.RegularExpressions.Regex(regstr)
                Dim mth As System.Text.RegularExpressions.Match = reg.Match(response)
                Dim commrefstr As String = mth.Groups(1).Value
                ' The code is taken only when the reference matches. Otherwise ErrorCode keeps its
                ' default.
                If mth.Success And commrefstr = mCommunicationReference Then
                    ' レスポンスXMLからの取得値はmodbusExceptionCodeは16進数２桁表記文字列 (例: ""01"")
                    estruct.ErrorCode = CByte("&H" + mth.Groups(2).Value.Substring(0, 2))
                End If
                ' Tag holds the reply's reference, or an empty string when the pattern did not
                ' match.
                estruct.Tag = commrefstr
                estruct.Descriptor = "ModbusException"
                estruct.Success = False
            End If

        Catch ex As Exception
            ' A reply kind not listed above raises nothing and reaches the callback with estruct
            ' at its defaults.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            estruct.Success = False
            estruct.CommunicationError = "Exception"
        End Try

        ' The callback runs while holding the lock, which a Monitor lets the same thread re-enter.
        ' If the callback calls TransactionRequest, that call's TransactionExecute still sees
        ' mTransmitting set and returns as busy. The new request is then sent by the
        ' TransactionExecute below.
        SyncLock mTransmittingDataLock
            mTransmitting.callBack(estruct)
            ' The slot is freed only after the callback returns, so no other request can be sent
            ' while the callback runs.
            mTransmitting = Nothing
        End SyncLock

        ' 待機中の要求があれば実行する
        TransactionExecute()
    End Sub
#End Region

    ''' <summary>
    ''' Delegates to the four-data overload. The missing data fields receive 0, which becomes the
    ''' string "0".
    ''' </summary>
    Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal callBack As DtmCommunication.callbackFunction) As String
        Return Me.TransactionRequest(invokeId, cmdText, dataId, dataText, 0, 0, 0, callBack)
    End Function

    ''' <summary>
    ''' Same delegation, with data3 and data4 set to "0".
    ''' </summary>
    Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal dataText2 As String, ByVal callBack As DtmCommunication.callbackFunction) As String
        Return Me.TransactionRequest(invokeId, cmdText, dataId, dataText, dataText2, 0, 0, callBack)
    End Function

    ''' <summary>
    ''' Same delegation, with data4 set to "0".
    ''' </summary>
    Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal dataText2 As String, ByVal dataText3 As String, ByVal callBack As DtmCommunication.callbackFunction) As String
        Return Me.TransactionRequest(invokeId, cmdText, dataId, dataText, dataText2, dataText3, 0, callBack)
    End Function

    ''' <summary>
    ''' Records the request, queues it and tries to send at once. If another request is in flight,
    ''' it waits in the queue. The given invokeId is returned unchanged.
    ''' </summary>
    Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal dataText2 As String, ByVal dataText3 As String, ByVal dataText4 As String, ByVal callBack As DtmCommunication.callbackFunction) As String
        ' リクエスト情報の作成
        Dim reqInfo As TransactionRequestInfo = New TransactionRequestInfo

        reqInfo.invokeId = invokeId
        reqInfo.command = cmdText
        reqInfo.dataId = dataId
        reqInfo.data = dataText
        reqInfo.data2 = dataText2
        reqInfo.data3 = dataText3
        reqInfo.data4 = dataText4
        reqInfo.callBack = callBack
        ' The creation time is stored with the request. Nothing here reads it back.
        reqInfo.timeStamp = DateTime.Now

        ' リクエスト情報の登録
        SyncLock mTransmittingDataLock
            ' Dictionary.Add throws ArgumentException on a duplicate invokeId. Because it runs
            ' before the queue append, a rejected duplicate leaves the queue untouched.
            mTransactionRequestList.Add(invokeId, reqInfo)
            mTransactionQueue.Add(invokeId)
        End SyncLock

        ' リクエストの発行
        Me.TransactionExecute()

        Return invokeId
    End Function
    ''' <summary>
    ''' Same steps as the four-data overload, plus data5. It does not delegate, so changes to the
    ''' registration logic must be made in both places.
    ''' </summary>
    Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal dataText2 As String, ByVal dataText3 As String, ByVal dataText4 As String, ByVal dataText5 As String, ByVal callBack As DtmCommunication.callbackFunction) As String
        ' リクエスト情報の作成
        Dim reqInfo As TransactionRequestInfo = New TransactionRequestInfo

        reqInfo.invokeId = invokeId
        reqInfo.command = cmdText
        reqInfo.dataId = dataId
        reqInfo.data = dataText
        reqInfo.data2 = dataText2
        reqInfo.data3 = dataText3
        reqInfo.data4 = dataText4
        reqInfo.data5 = dataText5
        reqInfo.callBack = callBack
        reqInfo.timeStamp = DateTime.Now

        ' リクエスト情報の登録
        SyncLock mTransmittingDataLock
            mTransactionRequestList.Add(invokeId, reqInfo)
            mTransactionQueue.Add(invokeId)
        End SyncLock

        ' リクエストの発行
        Me.TransactionExecute()

        Return invokeId
    End Function

    ''' <summary>
    ''' Returns False when the id is already in flight, because a sent request cannot be withdrawn.
    ''' Otherwise it removes any queued copy and returns True, even when the id was never queued.
    ''' </summary>
    Public Overrides Function TransactionCancel(ByVal invokeId As String) As Boolean
        ' 既に発行されている場合
        If (Not mTransmitting Is Nothing) AndAlso mTransmitting.invokeId = invokeId Then
            Return False
        Else
            ' キューに残っていれば削除
            SyncLock mTransmittingDataLock
                ' List.Remove removes only the first occurrence of the id.
                If mTransactionQueue.Contains(invokeId) Then mTransactionQueue.Remove(invokeId)
                If mTransactionRequestList.ContainsKey(invokeId) Then mTransactionRequestList.Remove(invokeId)
            End SyncLock
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sends at most one request. It takes the queue head into mTransmitting, maps the numeric
    ''' command and data id to a Modbus template, and sends it. If building or sending fails, it
    ''' calls back with "Request denied." and moves on to the next queued request.
    ''' </summary>
    Private Sub TransactionExecute()
        ' Filled through ByRef by InvInfoCls lookups: mudata receives the register or coil
        ' address, and mudata1 the data size in bytes or the coil count.
        Dim mudata As UInt16
        Dim mudata1 As Byte

        ' 待機中の要求がなければ処理をしない
        If Not mOnline OrElse mTransactionQueue.Count = 0 Then
            ' Offline or empty: nothing is sent, and queued requests stay for a later call.
            Return
        End If

        Dim invokeId As String = Nothing

        ' すでに要求が発行されていないかチェック
        SyncLock mTransmittingDataLock
            ' Only an idle slot may take the next request. This keeps exactly one request
            ' outstanding on the channel.
            If mTransmitting Is Nothing Then
                ' 要求がなければキューの先頭を取得
                Try
                    ' The head id is removed from the queue before its data is looked up. If the
                    ' dictionary lookup throws, the id is dropped and mTransmitting stays Nothing.
                    invokeId = mTransactionQueue.Item(0)
                    mTransactionQueue.RemoveAt(0)
                    mTransmitting = mTransactionRequestList.Item(invokeId)
                    mTransactionRequestList.Remove(invokeId)
                Catch ex As Exception
                    SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
                    invokeId = Nothing
                    ' Leaving from inside SyncLock releases the lock.
                    Return
                End Try
            Else
                ' Busy: the reply handler will call this method again once the current request
                ' completes.
                Return  ' ビジー状態
            End If
        End SyncLock

        If invokeId Is Nothing Then
            SyncLock mTransmittingDataLock
                mTransmitting = Nothing
            End SyncLock
            '# 無限ルーチン防止 (初期化時に呼ぶこともあり, そのときmTranactionQueue数が０)
            TransactionExecute()
            Return
        End If

        ' 通信コマンドタイプ判定
        Dim modbusRequest As String = Nothing

        ' Send the command to the Inverter Dll
        Dim inverterResult As Boolean = False

        Dim CmdType As Short
        Try
            ' The command text must parse as a Short. Non-numeric text throws, and the catch turns
            ' that into a "Request denied." callback.
            CmdType = Short.Parse(mTransmitting.command)
            ' Bit 0x100 marks a two-byte command, which is rejected. For example, "259" gives 259
            ' And 256 = 256.
            If (CmdType And 256) = 256 Then
                ' Does not support two-byte command
                Throw New InvalidOperationException("TransactionExecute")
            End If
            Dim success As Boolean
            ' The string command is compared with integer cases through conversion, so "3" selects
            ' Case 3.
            Select Case mTransmitting.command

                ' Writes the fixed value 1 to coil 4. No request data is used.
                Case 3
                    ' Modbusコマンドセット作成
                    modbusRequest = cModbusSerialTransactionRequestWriteSingleCoil.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@outputAddress@", "4")
                    modbusRequest = Replace(modbusRequest, "@singleCoilValue@", "1")

                ' Writes the fixed value 1 to register 2304.
                Case 4
                    ' Modbusコマンドセット作成
                    modbusRequest = cModbusSerialTransactionRequestWriteSingleRegister.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@outputAddress@", "2304")
                    modbusRequest = Replace(modbusRequest, "@singleRegister@", "1")

                ' data "1" and "2" each write a two-bit pattern starting at coil 1. Any other data
                ' writes a single 0 to coil 1.
                Case 5
                    ' Modbusコマンドセット作成

                    If mTransmitting.data = 1 Then
                        modbusRequest = cModbusSerialTransactionRequestWriteMultipleCoils.Replace("@communicationReference@", mCommunicationReference)
                        modbusRequest = Replace(modbusRequest, "@outputAddress@", "1")
                        modbusRequest = Replace(modbusRequest, "@multipleCoilValues@", "10") 'AFE
                    ElseIf mTransmitting.data = 2 Then
                        modbusRequest = cModbusSerialTransactionRequestWriteMultipleCoils.Replace("@communicationReference@", mCommunicationReference)
                        modbusRequest = Replace(modbusRequest, "@outputAddress@", "1")
                        modbusRequest = Replace(modbusRequest, "@multipleCoilValues@", "11") 'Resend
                    Else
                        modbusRequest = cModbusSerialTransactionRequestWriteSingleCoil.Replace("@communicationReference@", mCommunicationReference)
                        modbusRequest = Replace(modbusRequest, "@outputAddress@", "1")
                        modbusRequest = Replace(modbusRequest, "@singleCoilValue@", "0") 'Normal
                    End If

                ' Write by data id. A registered id is written as one register (1 or 2 bytes) or
                ' as 2 or 4 registers (4 or 8 bytes). Any other id is looked up as a coil.
                Case 1
                    ' データの前処理等(SetData デバイス依存）
                    ' Modbusコマンドセット作成
                    Dim buf As Byte() = New Byte(8) {}
                    Dim odata1 As String = Nothing
                    Dim odata As String = Nothing
                    success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mTransmitting.dataId, mudata, mudata1)
                    If success = True Then 'INV info
                        If mudata1 = 1 Or mudata1 = 2 Then
                            ' One-byte values are still converted as 2 bytes, because a holding
                            ' register holds two bytes.
                            success = mFdtInterfaceImpl.InvInfoCls.ChangeWriteData(mTransmitting.dataId, mTransmitting.data, 2, buf, False)
                            If Not success Then Throw New InvalidOperationException("Commands.SetData")
                            ' Example: if ChangeWriteData leaves 01 F4 in buf, odata becomes
                            ' "01F4".
                            ChangeSendData(2, buf, odata)
                            modbusRequest = cModbusSerialTransactionRequestWriteSingleRegister.Replace("@communicationReference@", mCommunicationReference)
                            modbusRequest = Replace(modbusRequest, "@outputAddress@", mudata.ToString)
                            modbusRequest = Replace(modbusRequest, "@singleRegister@", odata)
                        ElseIf mudata1 = 4 Then
                            ' 4 bytes are sent as two registers, so odata gets 8 hex digits.
                            success = mFdtInterfaceImpl.InvInfoCls.ChangeWriteData(mTransmitting.dataId, mTransmitting.data, mudata1, buf, False)
                            ChangeSendData(mudata1, buf, odata)
                            ' Modbusコマンドセット作成
                            modbusRequest = cModbusSerialTransactionRequestWriteMultipleRegisters.Replace("@communicationReference@", mCommunicationReference)
                            modbusRequest = Replace(modbusRequest, "@outputAddress@", mudata.ToString)
                            modbusRequest = Replace(modbusRequest, "@registerValues@", odata)
                        ElseIf mudata1 = 8 Then
                            ' 8 bytes are sent as four registers, so odata gets 16 hex digits.
                            success = mFdtInterfaceImpl.InvInfoCls.ChangeWriteData(mTransmitting.dataId, mTransmitting.data, mudata1, buf, False)
                            ChangeSendData(mudata1, buf, odata)
                            ' Modbusコマンドセット作成
                            modbusRequest = cModbusSerialTransactionRequestWriteMultipleRegisters.Replace("@communicationReference@", mCommunicationReference)
                            modbusRequest = Replace(modbusRequest, "@outputAddress@", mudata.ToString)
                            modbusRequest = Replace(modbusRequest, "@registerValues@", odata)
                        Else
                            ' Does not support two-byte command
                            Throw New InvalidOperationException("TransactionExecute")
                        End If
                    Else
                        ' A data id with no register mapping is tried as a coil. If both lookups
                        ' fail, the request is denied.
                        success = mFdtInterfaceImpl.InvInfoCls.GetCoilNo(mTransmitting.dataId, mudata, mudata1)
                        If success = True Then 'bit define
                            ' Modbusコマンドセット作成
                            modbusRequest = cModbusSerialTransactionRequestWriteSingleCoil.Replace("@communicationReference@", mCommunicationReference)
                            modbusRequest = Replace(modbusRequest, "@outputAddress@", mudata.ToString)
                            ' The request data is inserted unchanged as the coil value.
                            modbusRequest = Replace(modbusRequest, "@singleCoilValue@", mTransmitting.data)
                        Else 'error
                            Throw New InvalidOperationException("Commands.SetData.Coil")
                        End If
                    End If
                ' Read by data id. The register count follows the byte size, two bytes per
                ' register: 1 or 2 bytes read 1, 4 read 2, 8 read 4.
                Case 2
                    Dim odata As String = Nothing
                    success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mTransmitting.dataId, mudata, mudata1)
                    If success = True Then ' INV info
                        ' Modbusコマンドセット作成
                        modbusRequest = cModbusSerialTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
                        modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                        If mudata1 = 1 Or mudata1 = 2 Then
                            modbusRequest = Replace(modbusRequest, "@quantity@", "1")
                        ElseIf mudata1 = 4 Then
                            modbusRequest = Replace(modbusRequest, "@quantity@", "2")
                        ElseIf mudata1 = 8 Then
                            modbusRequest = Replace(modbusRequest, "@quantity@", "4")
                        Else
                            ' Does not support two-byte command
                            Throw New InvalidOperationException("TransactionExecute")
                        End If
                    Else
                        ' For coils, mudata1 is used directly as the number of coils to read.
                        success = mFdtInterfaceImpl.InvInfoCls.GetCoilNo(mTransmitting.dataId, mudata, mudata1)
                        If success = True Then 'bit define
                            ' Modbusコマンドセット作成
                            modbusRequest = cModbusSerialTransactionRequestReadCoils.Replace("@communicationReference@", mCommunicationReference)
                            modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                            modbusRequest = Replace(modbusRequest, "@quantity@", mudata1.ToString)
                        Else 'error
                            Throw New InvalidOperationException("Commands.GetData.Coil")
                        End If
                    End If

                ' Reads one register for the fixed id "d003". The lookup result is not consulted.
                Case 6
                    success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("d003", mudata, mudata1)
                    modbusRequest = cModbusSerialTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                    modbusRequest = Replace(modbusRequest, "@quantity@", "1")

                ' Reads one register for the fixed id "d005".
                Case 7

                    ' データの前処理等(SetData デバイス依存）
                    ' Modbusコマンドセット作成
                    success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("d005", mudata, mudata1)
                    modbusRequest = cModbusSerialTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                    modbusRequest = Replace(modbusRequest, "@quantity@", "1")

                ' Reads one register for the fixed id "d006".
                Case 8

                    ' データの前処理等(SetData デバイス依存）
                    ' Modbusコマンドセット作成
                    success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("d006", mudata, mudata1)
                    modbusRequest = cModbusSerialTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                    modbusRequest = Replace(modbusRequest, "@quantity@", "1")

                ' Reads one coil at address 3.
                Case 9 'SetAccessMode
                    modbusRequest = cModbusSerialTransactionRequestReadCoils.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@startAddress@", "3")
                    modbusRequest = Replace(modbusRequest, "@quantity@", "1")

                ' Reads one register for the fixed id "b031".
                Case 10    ' GetInvFirmwareVersion
                    success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("b031", mudata, mudata1)
                    modbusRequest = cModbusSerialTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                    modbusRequest = Replace(modbusRequest, "@quantity@", "1")

                ' The id depends on the inverter type selected by InvTypeInfoIndex in SetIniCls.
                ' One register is read.
                Case 14 'Model num id (d105 or b312)
                    success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).CdIDType, mudata, mudata1)
                    modbusRequest = cModbusSerialTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                    modbusRequest = Replace(modbusRequest, "@quantity@", "1")
                ' Same pattern as command 14, using the CdIDRegion id of the selected inverter
                ' type.
                Case 15 'Select Region (d109 or b314)
                    success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).CdIDRegion, mudata, mudata1)
                    modbusRequest = cModbusSerialTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                    modbusRequest = Replace(modbusRequest, "@quantity@", "1")
                ' Same pattern, using the CdIDPower id.
                Case 16 'Select Power Class (d104 or b316)
                    success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).CdIDPower, mudata, mudata1)
                    modbusRequest = cModbusSerialTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                    modbusRequest = Replace(modbusRequest, "@quantity@", "1")
                ' Same pattern, using the CdIDVolt id.
                Case 17 'Select Voltage Class (d103 or b317)
                    success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).CdIDVolt, mudata, mudata1)
                    modbusRequest = cModbusSerialTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
                    modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                    modbusRequest = Replace(modbusRequest, "@quantity@", "1")

                ' With a data id, the address and size come from the id. Without one, they come
                ' from INVInfo's set-frequency register and size. The quantity then follows the
                ' same byte-size rule as command 2.
                Case 12 'Add GetFrequecy
                    Dim odata As String = Nothing
                    modbusRequest = cModbusSerialTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
                    If Not IsNothing(mTransmitting.dataId) Then
                        success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mTransmitting.dataId, mudata, mudata1)
                    Else
                        mudata = mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencyRegisterNo
                        mudata1 = mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencySize
                    End If

                    modbusRequest = Replace(modbusRequest, "@startAddress@", mudata.ToString)
                    If mudata1 = 1 Or mudata1 = 2 Then
                        modbusRequest = Replace(modbusRequest, "@quantity@", "1")
                    ElseIf mudata1 = 4 Then
                        modbusRequest = Replace(modbusRequest, "@quantity@", "2")
                    ElseIf mudata1 = 8 Then
                        modbusRequest = Replace(modbusRequest, "@quantity@", "4")
                    Else
                        ' Does not support two-byte command
                        Throw New InvalidOperationException("TransactionExecute")
                    End If

                ' Writes a frequency. Size 1 is raised to 2 so that a whole register is written.
                ' With a data id, the value is converted by id. Otherwise it uses INVInfo's
                ' set-frequency register, decimal places and min/max.
                Case 13 'SetFrequency
                    Dim buf As Byte() = New Byte(8) {}
                    Dim odata1 As String = Nothing
                    Dim odata As String = Nothing
                    If Not IsNothing(mTransmitting.dataId) Then
                        success = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mTransmitting.dataId, mudata, mudata1)
                        If mudata1 = 1 Then mudata1 = 2
                        success = mFdtInterfaceImpl.InvInfoCls.ChangeWriteData(mTransmitting.dataId, mTransmitting.data, mudata1, buf, False)
                    Else 'Hotfix*3
                        mudata1 = mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencySize
                        ' 2011/12/9 for sh-n
                        If mudata1 = 1 Then
                            mudata1 = 2
                        End If
                        mudata = mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencyRegisterNo
                        success = mFdtInterfaceImpl.InvInfoCls.ChangeWriteData(mTransmitting.data, mudata1, mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencyDecimalPlaces, mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencyMinValue, mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencyMaxValue, buf, False)
                    End If
                    ' Register layout after size promotion: 2 bytes go to one register, while 4
                    ' and 8 bytes go to multiple-register writes.
                    If mudata1 = 1 Or mudata1 = 2 Then
                        ChangeSendData(2, buf, odata)
                        modbusRequest = cModbusSerialTransactionRequestWriteSingleRegister.Replace("@communicationReference@", mCommunicationReference)
                        modbusRequest = Replace(modbusRequest, "@outputAddress@", mudata.ToString)
                        modbusRequest = Replace(modbusRequest, "@singleRegister@", odata)
                    ElseIf mudata1 = 4 Then
                        ChangeSendData(mudata1, buf, odata)
                        ' Modbusコマンドセット作成
                        modbusRequest = cModbusSerialTransactionRequestWriteMultipleRegisters.Replace("@communicationReference@", mCommunicationReference)
                        modbusRequest = Replace(modbusRequest, "@outputAddress@", mudata.ToString)
                        modbusRequest = Replace(modbusRequest, "@registerValues@", odata)
                    ElseIf mudata1 = 8 Then
                        ChangeSendData(mudata1, buf, odata)
                        ' Modbusコマンドセット作成
                        modbusRequest = cModbusSerialTransactionRequestWriteMultipleRegisters.Replace("@communicationReference@", mCommunicationReference)
                        modbusRequest = Replace(modbusRequest, "@outputAddress@", mudata.ToString)
                        modbusRequest = Replace(modbusRequest, "@registerValues@", odata)
                    Else
                        ' Does not support two-byte command
                        Throw New InvalidOperationException("TransactionExecute")
                    End If

                    ' サポートしていない場合
                Case Else
                    ' 非対応
                    Throw New InvalidOperationException("TransactionExecute")
            End Select

            ' XMLリクエストの発行
            inverterResult = Me.mIFdtCommunication.TransactionRequest(invokeId, modbusRequest)

        Catch ex As Exception
            ' Any exception while building or sending the request, including lookup failures and
            ' unsupported commands, is treated as a failed send.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            ' A False return from the channel's TransactionRequest takes the same path as an
            ' exception.
            inverterResult = False
        End Try

        ' 発行に失敗した場合
        If inverterResult = False Then
            ' リクエスト情報を未発行に戻す
            Dim response As CommunicationResult = New CommunicationResult
            ' The failed request is reported with its invokeId and "Request denied.", and Success
            ' is left at its default.
            response.InvokeId = invokeId
            response.CommunicationError = "Request denied."
            SyncLock mTransmittingDataLock
                ' Freeing the slot and recursing lets the next queued request go out, so one bad
                ' request does not stall the queue.
                mTransmitting.callBack(response)
                mTransmitting = Nothing
            End SyncLock

            ' 待機中の要求があれば実行する
            TransactionExecute()
        End If
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Concatenates 4-digit uppercase hex register numbers counting up from startregNo. Example:
    ''' regcount 3 with start 4096 gives "100010011002". A count of 0 or less returns without
    ''' touching odata.
    ''' </summary>
    Sub ChangeRegData(ByVal regcount As Short, ByVal startregNo As Long, ByRef odata As String)
        Dim loopcnt As Integer
        If regcount <= 0 Then Return
        odata = ""

        For loopcnt = 0 To regcount - 1
            ' "X4" pads to at least four digits. Values above FFFF produce more digits.
            odata = odata & (startregNo + loopcnt).ToString("X4", Globalization.CultureInfo.InvariantCulture)
        Next

    End Sub

    ''' <summary>
    ''' Turns the first dtsize bytes of ibuf into two uppercase hex digits each. Example: {1, 244}
    ''' with size 2 gives "01F4". dtsize must not exceed the buffer length, and 0 or less leaves
    ''' odata unchanged.
    ''' </summary>
    Sub ChangeSendData(ByVal dtsize As Short, ByVal ibuf() As Byte, ByRef odata As String)
        Dim loopcnt As Integer
        If dtsize <= 0 Then Return
        odata = ""

        For loopcnt = 0 To dtsize - 1
            ' Invariant culture keeps the hex formatting the same on every system locale.
            odata = odata & ibuf(loopcnt).ToString("X2", Globalization.CultureInfo.InvariantCulture)
        Next loopcnt
    End Sub

End Class
