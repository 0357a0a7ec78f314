' Turns inverter commands into FDT Modbus TCP request XML, sends them one at a time over an
' IFdtCommunication interface, and decodes the XML replies into CommunicationResult objects that
' go back through per-request callbacks. Connect builds the connect request from the
' "host/port/slave" address. DecodeConnectResponce stores the returned communication reference and
' sets the online flag, and every later request and response is checked against that reference.
' TransactionRequest records each request under its invokeId and appends the id to a FIFO queue.
' TransactionExecute moves the head of the queue into the single in-flight slot and sends it.
' DecodeTransactionResponce answers that slot, clears it and calls TransactionExecute again, and
' mTransmittingDataLock guards the queue, the pending table and the slot.
Imports Jigfdt.Fdt100
Imports System.Text
Imports System.Text.RegularExpressions

<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class ModbusTCPCommunication
	Inherits BasicCommunication
	''' <summary>
	''' Folder handed to XdrXmlDocument with the schema table; it must be set through SchemaPath
	''' before a connect or disconnect response is decoded.
	''' </summary>
	Private mSchemaPath As String
	''' <summary>
	''' Pairs of namespace prefix and schema file name given to XdrXmlDocument; the pair with the
	''' empty prefix covers the default namespace of the response documents.
	''' </summary>
	Private mResponseSchemas(,) As String = New String(,) {{"mb", "HITModbusAddressSchema.xml"}, {"fdtparam", "DTMParameterSchema.xml"}, {"fdt", "FDTDataTypesSchema.xml"}, {"", "HITModbusCommunicationSchema.xml"}}
	''' <summary>
	''' The same prefix-to-schema pairing without the parameter schema entry.
	''' </summary>
	Private mTransactionResponseSchemas(,) As String = New String(,) {{"mb", "HITModbusAddressSchema.xml"}, {"fdt", "FDTDataTypesSchema.xml"}, {"", "HITModbusCommunicationSchema.xml"}}
	Private disposedValue As Boolean = False '重複する呼び出しを検出するため

	''' <summary>
	''' Carries all outgoing XML: connect, disconnect and every transaction request built here are
	''' passed to this interface.
	''' </summary>
	Private mIFdtCommunication As IFdtCommunication
	Private mConnecting As Boolean
	Private mDisconnecting As Boolean
	Private mTag As String
	''' <summary>
	''' Expected as "tcpAddress/tcpPort/slaveAddress"; the empty default splits into one part, so
	''' Connect refuses to send until it is set.
	''' </summary>
	Private mAddress As String = ""
	''' <summary>
	''' Taken from the ConnectResponse, substituted into every request template, and compared with
	''' the reference in every transaction response; a response carrying a different reference is
	''' marked unsuccessful.
	''' </summary>
	Private mCommunicationReference As String
	''' <summary>
	''' Stored by the constructor; the ProtocolId property returns the parent's value rather than
	''' this field.
	''' </summary>
	Private mProtocolId As String = Nothing
	''' <summary>
	''' While False, TransactionExecute sends nothing and requests stay queued. A ConnectResponse
	''' sets it True, and a DisconnectResponse or the Online setter sets it False.
	''' </summary>
	Private mOnline As Boolean = False
	Private mTransReqTemplate As String
	''' <summary>
	''' Requests waiting to be sent, keyed by invokeId; Dictionary.Add throws on a duplicate key, so
	''' an invokeId must be unique among waiting requests.
	''' </summary>
	Private mTransactionRequestList As IDictionary(Of String, TransactionRequestInfo) = New Dictionary(Of String, TransactionRequestInfo)
	''' <summary>
	''' Send order of the waiting invokeIds; TransactionExecute always takes index 0, so requests go
	''' out first in, first out.
	''' </summary>
	Private mTransactionQueue As IList(Of String) = New List(Of String)
	''' <summary>
	''' The one request sent and not yet answered, or Nothing when idle; while it is set,
	''' TransactionExecute starts nothing new.
	''' </summary>
	Private mTransmitting As TransactionRequestInfo
	Private mINVInfoClass As INVInfoClass
	''' <summary>
	''' Lock shared by the queue, the pending table and mTransmitting, so that enqueueing,
	''' dispatching and answering do not interleave.
	''' </summary>
	Private mTransmittingDataLock As Object = New Object
	Private callbackFunction As DtmCommunication.callbackFunction
	Private Const CMD_PROG_DLOAD_READY As Byte = 100
	Private Const CMD_PROG_DLOAD_RQST As Byte = 65
	Private Const CMD_PROG_ULOAD_READY As Byte = 66
	Private Const CMD_PROG_ULOAD_RQST As Byte = 67
	Private Const CMD_PROG_EEPROM As Byte = 70
	Private Const CMD_PROG_PASSWORD As Byte = 75
	''' <summary>
	''' Byte limit for one EzSQ download frame; the EzsqDLoadReq case rejects hex data longer than
	''' twice this, so 8 allows 16 characters.
	''' </summary>
	Public mDownUPDataSize As Short = 8
	''' <summary>
	''' Returned unchanged by the StatusInterval property.
	''' </summary>
	Public mStatusInterval As Short = 100

	Private Const cModbusTCPConnectRequest As String = "<?xml version=""1.0"" encoding=""utf-16"" ?><FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"" xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><ConnectRequest fdt:systemTag=""@systemTag@""><mb:ModbusTCP tcpAddress=""@tcpAddress@"" tcpPort=""@tcpPort@"" slaveAddress=""@slaveAddress@"" /></ConnectRequest></FDT>"
	Private Const cModbusTCPDeviceStatus As String = "<?xml version=""1.0"" encoding=""utf-16"" ?><FDT xmlns=""x-schema:DTMDeviceStatusSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><DtmDeviceStatus fdt:statusFlag=""ok""></DtmDeviceStatus></FDT>"
	''' <summary>
	''' Disconnect fills in only the current communication reference.
	''' </summary>
	Private Const cModbusTCPDisconnectRequest As String = "<?xml version=""1.0"" encoding=""utf-16"" ?><FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><DisconnectRequest communicationReference=""@communicationReference@""/></FDT>"
	''' <summary>
	''' Only the communication reference is replaced; the diagnostics sub-function and data are
	''' fixed at "0000".
	''' </summary>
	Private Const cModbusTCPTransactionRequestDiagnostics As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><DiagnosticsReq communicationReference=""@communicationReference@"" diagnosticsSubFct=""0000"" diagnosticsData=""0000""/></FDT>"
	Private Const cModbusTCPTransactionRequestReadCoils As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><ReadCoilsReq communicationReference=""@communicationReference@"" startAddress=""@startAddress@"" quantity=""@quantity@""/></FDT>"
	Private Const cModbusTCPTransactionRequestReadHoldingRegisters As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><ReadHoldingRegistersReq communicationReference=""@communicationReference@"" startAddress=""@startAddress@"" quantity=""@quantity@""/></FDT>"
	Private Const cModbusTCPTransactionRequestWriteMultipleCoils As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><WriteMultipleCoilsReq communicationReference=""@communicationReference@"" outputAddress=""@outputAddress@"" multipleCoilValues=""@multipleCoilValues@""/></FDT>"
	Private Const cModbusTCPTransactionRequestWriteMultipleRegisters As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><WriteMultipleRegistersReq communicationReference=""@communicationReference@"" outputAddress=""@outputAddress@"" registerValues=""@registerValues@""/></FDT>"
	Private Const cModbusTCPTransactionRequestWriteSingleCoil As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"" xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><WriteSingleCoilReq communicationReference=""@communicationReference@"" outputAddress=""@outputAddress@"" singleCoilValue=""@singleCoilValue@""/></FDT>"
	Private Const cModbusTCPTransactionRequestWriteSingleRegister As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><WriteSingleRegisterReq communicationReference=""@communicationReference@"" outputAddress=""@outputAddress@"" singleRegister=""@singleRegister@""/></FDT>"
	''' <summary>
	''' frameCount is filled in as an eight-digit zero-padded decimal, and requestCode as plain
	''' decimal.
	''' </summary>
	Private Const cModbusTCPTransactionRequestEzsqDownLoadReady As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><EzsqDownLoadReadyReq communicationReference=""@communicationReference@"" requestCode=""@requestCode@"" frameCount=""@frameCount@""/></FDT>"
	Private Const cModbusTCPTransactionRequestEzsqDownLoadReq As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><EzsqDownLoadReqReq communicationReference=""@communicationReference@"" programData=""@programData@""/></FDT>"
	Private Const cModbusTCPTransactionRequestEzsqUpLoadReady As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><EzsqUpLoadReadyReq communicationReference=""@communicationReference@"" requestCode=""@requestCode@""/></FDT>"
	Private Const cModbusTCPTransactionRequestEzsqUpLoadReq As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><EzsqUpLoadReqReq communicationReference=""@communicationReference@"" requestCode=""@requestCode@""/></FDT>"
	''' <summary>
	''' TransactionExecute always fills requestParam with "1".
	''' </summary>
	Private Const cModbusTCPTransactionRequestEzsqEepromReq As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><EzsqEepromReqReq communicationReference=""@communicationReference@"" requestCode=""@requestCode@"" requestParam=""@requestParam@""/></FDT>"
	''' <summary>
	''' password is filled in as exactly 16 characters built from the password text.
	''' </summary>
	Private Const cModbusTCPTransactionRequestEzsqSetPassword As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><EzsqSetPasswordReq communicationReference=""@communicationReference@"" pwCtrlCode=""@pwCtrlCode@"" password=""@password@""/></FDT>"
	''' <summary>
	''' privateRequest carries the hex text built by the GetPrivateCmd helpers below.
	''' </summary>
	Private Const cModbusTcpTransactionRequestPrivateModbus As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><PrivateModbusReq communicationReference=""@communicationReference@"" privateRequest=""@privateRequest@""/></FDT>"

	''' <summary>
	''' Write-only; the value is read only when a connect or disconnect response is decoded.
	''' </summary>
	Friend Overrides WriteOnly Property SchemaPath() As String
		Set(ByVal value As String)
			mSchemaPath = value
		End Set
	End Property

	'プロパティ
#Region "プロパティとの対応"

	Public Overrides Property Tag() As String
		Get
			Return mTag
		End Get
		Set(ByVal value As String)
			mTag = value
		End Set
	End Property

	Public Overrides Property Address() As String
		Get
			Return mAddress
		End Get
		Set(ByVal value As String)
			mAddress = value
		End Set
	End Property

	Public Overrides Property CommunicationReference() As String
		Get
			Return mCommunicationReference
		End Get
		Set(ByVal value As String)
			mCommunicationReference = value
		End Set
	End Property

	Public Overrides ReadOnly Property ProtocolId() As String
		Get
			' Reads from the parent object, not from the mProtocolId field, and Connect passes
			' this value to the interface.
			Return mFdtInterfaceImpl.ProtocolId
		End Get
	End Property

	''' <summary>
	''' Reading gives the flag set by connect and disconnect decoding or by this setter.
	''' </summary>
	Public Overrides Property Online() As Boolean
		Get
			Return mOnline
		End Get
		Set(ByVal value As Boolean)
			mOnline = value
			' Going offline drops every queued and pending request without calling their
			' callbacks. mTransmitting is left alone, so a request already sent still waits for
			' its response.
			If Not mOnline Then
				SyncLock mTransmittingDataLock
					mTransactionQueue.Clear()
					mTransactionRequestList.Clear()
				End SyncLock
			End If
		End Set
	End Property

	''' <summary>
	''' Gives the invokeId of the request in flight, or an empty string when nothing is being sent.
	''' </summary>
	Public Overrides ReadOnly Property TransmittingInvokeId() As String
		Get
			SyncLock mTransmittingDataLock
				If mTransmitting IsNot Nothing Then
					Return mTransmitting.invokeId
				End If
				Return String.Empty
			End SyncLock
		End Get
	End Property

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

	'メソッド
	'未対応
	'Execute
	'GetStatus
#Region "メソッドの実装"

	''' <summary>
	''' Stores the parent used for inverter register lookups, the communication interface, the
	''' protocol id and the inverter information; no connection is made here.
	''' </summary>
	Public Sub New(ByVal parent As FdtInterfaceImpl, ByVal iFdtCommunication As IFdtCommunication, ByVal protocolId As String, ByVal cpInvInfo As INVInfoClass)
		mFdtInterfaceImpl = parent
		mIFdtCommunication = iFdtCommunication
		mProtocolId = protocolId
		mINVInfoClass = cpInvInfo
	End Sub

	''' <summary>
	''' Splits mAddress on "/": "h/502/1" gives tcpAddress "h", tcpPort "502" and slaveAddress "1",
	''' and any parts after the third are ignored. Fewer than three parts return False without
	''' calling the interface. The online flag is not set here but only when DecodeConnectResponce
	''' later sees a ConnectResponse.
	''' </summary>
	Public Overrides Function Connect(ByVal callBack As IFdtCommunicationEvents, ByVal invokeId As String, ByVal systemtag As String) As Boolean
		SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "call ModbusTCPCommunication::ConnectRequest")

		Dim ip As String = mAddress
		Dim addressParts() As String
		Dim send As String
		addressParts = ip.Split("/"c)
		If addressParts.Length >= 3 Then
			send = cModbusTCPConnectRequest.Replace("@systemTag@", systemtag)
			send = send.Replace("@tcpAddress@", addressParts(0))
			send = send.Replace("@tcpPort@", addressParts(1))
			send = send.Replace("@slaveAddress@", addressParts(2))

			' The return value only says whether the interface accepted the request; the outcome
			' of the connection arrives later as a response string.
			Return mIFdtCommunication.ConnectRequest(callBack, invokeId, ProtocolId, send)
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' Uses the reference stored at connect time; before a connect it is Nothing and the token is
	''' replaced with an empty value.
	''' </summary>
	Public Overrides Function Disconnect(ByVal invokeId As String) As Boolean
		SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "call ModbusTCPCommunication::DisconnectRequest")
		Dim send As String

		send = cModbusTCPDisconnectRequest.Replace("@communicationReference@", mCommunicationReference)
		Return mIFdtCommunication.DisconnectRequest(invokeId, send)
	End Function

	''' <summary>
	''' Picks the branch from the name of the first element under FDT. A ConnectResponse sets online
	''' and stores the new reference. A CommunicationError copies its fields into comError. The
	''' return value is the online flag, not comErr.Success, so with any other root name it reports
	''' the state from before the call.
	''' </summary>
	Public Overrides Function DecodeConnectResponce(ByVal response As String, ByRef comError As CommunicationResult) As Boolean
		Dim comErr As New CommunicationResult
		Try
			Dim rootName As String
			Dim success As Boolean
			Dim doc As New XdrXmlDocument(mResponseSchemas, mSchemaPath)
			' The load result is not consulted; only the root element name below decides the
			' branch.
			success = doc.LoadXmlDoc(response)
			rootName = doc.GetXmlChildTagName("//FDT")
			If rootName = "ConnectResponse" Then
				mOnline = True
				comErr.Success = True
				mCommunicationReference = doc.GetAttributeValue("//ConnectResponse/@communicationReference")
			ElseIf rootName = "fdt:CommunicationError" Then
				comErr.Success = False
				comErr.CommunicationError = doc.GetAttributeValue("//fdt:CommunicationError/@communicationError")
				comErr.Tag = doc.GetAttributeValue("//fdt:CommunicationError/@tag")
				' errorCode is parsed as decimal here, but as hex in transaction responses. An
				' empty or non-numeric value throws into the Catch, which sets CommunicationError
				' to "Exception" and keeps the fields already copied.
				comErr.ErrorCode = Integer.Parse(doc.GetAttributeValue("//fdt:CommunicationError/@errorCode"))
				comErr.Descriptor = doc.GetAttributeValue("//fdt:CommunicationError/@descriptor")
			End If
		Catch ex As Exception
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
			comErr.Success = False
			comErr.CommunicationError = "Exception"
		End Try

		comError = comErr
		Return mOnline
	End Function

	''' <summary>
	''' Mirrors DecodeConnectResponce. A DisconnectResponse clears the online flag and overwrites
	''' the stored reference with the one in the response, and the return value is again the online
	''' flag.
	''' </summary>
	Public Overrides Function DecodeDisconnectResponce(ByVal response As String, ByRef comError As CommunicationResult) As Boolean
		Dim comErr As New CommunicationResult
		Try
			Dim rootName As String
			Dim success As Boolean
			Dim doc As New XdrXmlDocument(mResponseSchemas, mSchemaPath)
			success = doc.LoadXmlDoc(response)

			rootName = doc.GetXmlChildTagName("//FDT")
			If rootName = "DisconnectResponse" Then
				' Sets the field directly rather than through Online, so queued and pending
				' requests are not flushed by a disconnect response.
				mOnline = False
				comErr.Success = True
				mCommunicationReference = doc.GetAttributeValue("//DisconnectResponse/@communicationReference")
			ElseIf rootName = "fdt:CommunicationError" Then
				comErr.Success = False
				comErr.CommunicationError = doc.GetAttributeValue("//fdt:CommunicationError/@communicationError")
				comErr.Tag = doc.GetAttributeValue("//fdt:CommunicationError/@tag")
				comErr.ErrorCode = Integer.Parse(doc.GetAttributeValue("//fdt:CommunicationError/@errorCode"))
				comErr.Descriptor = doc.GetAttributeValue("//fdt:CommunicationError/@descriptor")
			End If
		Catch ex As Exception
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
			comErr.Success = False
			comErr.CommunicationError = "Exception"
		End Try

		comError = comErr
		Return mOnline
	End Function

	''' <summary>
	''' Answers the request in flight. It checks the invokeId, finds the response element by regular
	''' expression, fills a CommunicationResult according to the element, invokes the request's
	''' callback, clears the in-flight slot and dispatches the next queued request.
	''' </summary>
	Public Overrides Sub DecodeTransactionResponce(ByVal invokeId As String, ByVal response As String)
		SharedResource.trace.TraceEvent(TraceEventType.Verbose, 0, "DecodeTransactionResponce(Modbus-TCP)" & invokeId)

		'TransactionRequestオリジナルの処理。 OK
		SyncLock mTransmittingDataLock
			' A response for any other invokeId, or one arriving when nothing is in flight, is
			' logged and dropped; the request in flight keeps waiting for its own answer.
			If mTransmitting Is Nothing OrElse mTransmitting.invokeId <> invokeId Then
				SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Unmatch invokeId(" & invokeId & "), This response have " & response)
				If mTransmitting IsNot Nothing Then
					SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "wating invokeId" & mTransmitting.invokeId)
				End If
				Exit Sub
			End If
		End SyncLock

		' Reponse Decode

		Dim ret As New CommunicationResult
		' The command and dataId are copied from the request in flight so that the callback can
		' tell which request this result answers.
		ret.InvokeId = invokeId
		ret.CommandType = mTransmitting.command
		ret.ParameterID = mTransmitting.dataId

		Try
			Dim pattern As String
			' Captures the first element name after the FDT start tag: "<FDT
			' xmlns=...><ReadCoilsRsp ..." gives "ReadCoilsRsp". [\w:] keeps a prefix, so
			' "fdt:CommunicationError" is captured whole. With no match the ArgumentException
			' leads to the Catch below.
			pattern = "<FDT[^>]*>[^<]*<([\w:]+)"
			Dim interpret As New Regex(pattern)
			Dim matchInterpret As Match
			matchInterpret = interpret.Match(response)
			If matchInterpret.Success = False Then
				Throw New ArgumentException("fieldbusFrame")
			End If
			Dim documentTopName As String = matchInterpret.Groups(1).Value
			Dim checkCommRef As Boolean
			checkCommRef = True
			If documentTopName = "ReadCoilsRsp" Then
				' The alternation repeated {2} lets the two attributes appear in either order,
				' with group 1 holding the reference and group 2 the coil digits. If one
				' alternative matches twice, group 2 stays empty, which is why its length is
				' checked below.
				pattern = "<ReadCoilsRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*multipleCoilValues\s*=\s*""(\d+)""){2}"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				' The reference must equal the stored one character for character. Command becomes
				' the number of coil digits, so "101" gives "3".
				If responseRegChkMatch.Success And responseRegChkMatch.Groups(2).Value.Length > 0 And responseCommRef = mCommunicationReference Then
					ret.ReceiveData = responseRegChkMatch.Groups(2).Value
					ret.Command = ret.ReceiveData.Length.ToString()
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "ReadHoldingRegistersRsp" Then
				' registerValues must be hex; the same two-attribute pattern as for coils.
				pattern = "<ReadHoldingRegistersRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*registerValues\s*=\s*""([0-9a-fA-F]+)""){2}"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseRegChkMatch.Groups(2).Value.Length > 0 And responseCommRef = mCommunicationReference Then
					ret.ReceiveData = responseRegChkMatch.Groups(2).Value
					' "/" is floating division and the quotient is formatted as text: "00C8" has 4
					' characters, which gives "2", the byte count.
					ret.Command = (ret.ReceiveData.Length / 2).ToString()
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "WriteSingleCoilRsp" Then
				' Write, diagnostics and EEPROM replies carry no data; only a matching reference
				' is needed for success.
				pattern = "<WriteSingleCoilRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseCommRef = mCommunicationReference Then
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "WriteSingleRegisterRsp" Then
				pattern = "<WriteSingleRegisterRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseCommRef = mCommunicationReference Then
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "DiagnosticsRsp" Then
				pattern = "<DiagnosticsRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseCommRef = mCommunicationReference Then
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "WriteMultipleCoilsRsp" Then
				pattern = "<WriteMultipleCoilsRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseCommRef = mCommunicationReference Then
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "WriteMultipleRegistersRsp" Then
				pattern = "<WriteMultipleRegistersRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseCommRef = mCommunicationReference Then
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "EzsqDownLoadReadyRsp" Then
				pattern = "<EzsqDownLoadReadyRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseCommRef = mCommunicationReference Then
					' No data comes back for download-ready, so a fixed "00" is returned and
					' Command becomes "2", its length.
					ret.ReceiveData = "00"
					ret.Command = ret.ReceiveData.Length.ToString()
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "EzsqDownLoadReqRsp" Then
				' frameNo is captured in group 2 but neither required nor returned; success
				' depends only on the reference.
				pattern = "<EzsqDownLoadReqRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*frameNo\s*=\s*""(\d+)""){2}"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseCommRef = mCommunicationReference Then
					ret.ReceiveData = "00"
					ret.Command = ret.ReceiveData.Length.ToString()
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "EzsqUpLoadReadyRsp" Then
				' frameCount hex digits are returned as text, and Command is their character
				' count, not a byte count.
				pattern = "<EzsqUpLoadReadyRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*frameCount\s*=\s*""([0-9a-fA-F]+)""){2}"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseRegChkMatch.Groups(2).Value.Length > 0 And responseCommRef = mCommunicationReference Then
					ret.ReceiveData = responseRegChkMatch.Groups(2).Value
					ret.Command = ret.ReceiveData.Length.ToString()
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "EzsqUpLoadReqRsp" Then
				' programData is returned as hex text, and Command is half its length, the number
				' of bytes: 16 characters give "8".
				pattern = "<EzsqUpLoadReqRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*programData\s*=\s*""([0-9a-fA-F]+)""){2}"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseRegChkMatch.Groups(2).Value.Length > 0 And responseCommRef = mCommunicationReference Then
					ret.ReceiveData = responseRegChkMatch.Groups(2).Value
					ret.Command = (ret.ReceiveData.Length / 2).ToString()
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "EzsqEepromReqRsp" Then
				pattern = "<EzsqEepromReqRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)"")"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseCommRef = mCommunicationReference Then
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "EzsqSetPasswordRsp" Then
				'<EzsqSetPasswordRsp xmlns="" communicationReference="12345678-9012-3456-7890-123456789abc" monitorState="241"/>
				pattern = "<EzsqSetPasswordRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*monitorState\s*=\s*""(\d+)""){2}"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseRegChkMatch.Groups(2).Value.Length > 0 And responseCommRef = mCommunicationReference Then
					ret.ReceiveData = responseRegChkMatch.Groups(2).Value
					ret.Command = ret.ReceiveData.Length.ToString()
					ret.Success = True
				Else
					ret.Success = False
				End If
			ElseIf documentTopName = "PrivateModbusRsp" Then
				'<PrivateModbusRsp communicationReference="00000000-0000-0000-0000-000000000001" privateResponse="070001030040ABD0"/>
				pattern = "<PrivateModbusRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*privateResponse\s*=\s*""(.+)""){2}"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseRegChkMatch.Groups(2).Value.Length > 0 And responseCommRef = mCommunicationReference Then
					Dim getData As String = Nothing
					Dim retbool As Boolean
					Dim getSize As UShort
					retbool = GetRecvData(responseRegChkMatch.Groups(2).Value, getSize, getData)
					If retbool Then
						ret.ReceiveData = getData
						ret.Command = getSize.ToString()
						ret.Success = True
					Else
						ret.Command = "0"
						ret.ReceiveData = ""
						ret.Success = False
					End If
				Else
					ret.Command = "0"
					ret.ReceiveData = ""
					ret.Success = False
				End If

			ElseIf documentTopName = "fdt:CommunicationError" Then
				'<fdt:CommunicationError xmlns = "" communicationError = "CommunicationError" tag = "" errorCode = "" descriptor = "" />
				pattern = "<fdt:CommunicationError\s(?:[^>]*communicationError\s*=\s*""(.+)""|[^>]*tag\s*=\s*""(.*)""|[^>]*errorCode\s*=\s*""(.*)""|[^>]*descriptor\s*=\s*""(.*)""){4}"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				responseRegChkMatch = responseRegChk.Match(response)
				If responseRegChkMatch.Success Then
					ret.CommunicationError = responseRegChkMatch.Groups(1).Value
					ret.Tag = responseRegChkMatch.Groups(2).Value
					Int32.TryParse(responseRegChkMatch.Groups(3).Value, Globalization.NumberStyles.HexNumber, System.Globalization.CultureInfo.InvariantCulture, ret.ErrorCode)
					ret.Descriptor = responseRegChkMatch.Groups(4).Value
				Else
					ret.CommunicationError = "unknown"
					ret.Tag = ""
					ret.ErrorCode = 9999
					ret.Descriptor = ""
				End If
				ret.Success = False
			ElseIf documentTopName = "ModbusExceptionRsp" Then
				' The first two hex digits of modbusExceptionCode become ErrorCode, so "02" gives
				' 2, and only when the reference matches. Tag gets the reference from the
				' response, which is empty if nothing matched, and the result is always
				' unsuccessful.
				pattern = "<ModbusExceptionRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*modbusExceptionCode\s*=\s*""([0-9a-fA-F]+)""){2}"
				Dim responseRegChk As New Regex(pattern)
				Dim responseRegChkMatch As Match
				Dim responseCommRef As String
				responseRegChkMatch = responseRegChk.Match(response)
				responseCommRef = responseRegChkMatch.Groups(1).Value
				If responseRegChkMatch.Success And responseCommRef = mCommunicationReference Then
					ret.ErrorCode = CByte("&H" & responseRegChkMatch.Groups(2).Value.Substring(0, 2))
				End If
				ret.Tag = responseCommRef
				ret.Descriptor = "ModbusException"
				ret.Success = False
			End If

		Catch ex As Exception
			' Any exception in the decoding, including a missing FDT element, still completes the
			' request with an unsuccessful result instead of leaving it in flight.
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
			ret.Success = False
			ret.CommunicationError = "Exception"
		End Try

		'TransactionRequestオリジナルの処理。 OK
		SyncLock mTransmittingDataLock
			' The callback runs while the lock is held. SyncLock is reentrant, so a callback on
			' this thread may queue another request, and TransactionExecute afterward sends the
			' next one.
			mTransmitting.callBack(ret)
			mTransmitting = Nothing
		End SyncLock
		TransactionExecute()
	End Sub

	''' <summary>
	''' The missing data fields are passed as the integer 0, which converts to the text "0" for
	''' data2, data3 and data4.
	''' </summary>
	Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal callBack As DtmCommunication.callbackFunction) As String
		Return TransactionRequest(invokeId, cmdText, dataId, dataText, 0, 0, 0, callBack)
	End Function

	Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal dataText2 As String, ByVal callBack As DtmCommunication.callbackFunction) As String
		Return TransactionRequest(invokeId, cmdText, dataId, dataText, dataText2, 0, 0, callBack)
	End Function

	Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal dataText2 As String, ByVal dataText3 As String, ByVal callBack As DtmCommunication.callbackFunction) As String
		Return TransactionRequest(invokeId, cmdText, dataId, dataText, dataText2, dataText3, 0, callBack)
	End Function

	''' <summary>
	''' Stores the request with a timestamp, queues its id and tries to send at once. The invokeId
	''' is returned before any reply, and the result arrives only through callBack. A duplicate
	''' invokeId throws from Dictionary.Add before the id is queued. While offline the request waits
	''' until a later TransactionExecute call finds the connection online.
	''' </summary>
	Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal dataText2 As String, ByVal dataText3 As String, ByVal dataText4 As String, ByVal callBack As DtmCommunication.callbackFunction) As String
		Dim TRInfo As New TransactionRequestInfo
		TRInfo.invokeId = invokeId
		TRInfo.command = cmdText
		TRInfo.dataId = dataId
		TRInfo.data = dataText
		TRInfo.data2 = dataText2
		TRInfo.data3 = dataText3
		TRInfo.data4 = dataText4
		TRInfo.callBack = callBack
		TRInfo.timeStamp = System.DateTime.Now
		SyncLock mTransmittingDataLock
			mTransactionRequestList.Add(invokeId, TRInfo)
			mTransactionQueue.Add(invokeId)
		End SyncLock
		TransactionExecute()
		Return invokeId
	End Function

	''' <summary>
	''' Same as the overload above, with a fifth data field stored in data5.
	''' </summary>
	Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal dataText2 As String, ByVal dataText3 As String, ByVal dataText4 As String, ByVal dataText5 As String, ByVal callBack As DtmCommunication.callbackFunction) As String
		Dim TRInfo As New TransactionRequestInfo
		TRInfo.invokeId = invokeId
		TRInfo.command = cmdText
		TRInfo.dataId = dataId
		TRInfo.data = dataText
		TRInfo.data2 = dataText2
		TRInfo.data3 = dataText3
		TRInfo.data4 = dataText4
		TRInfo.data5 = dataText5
		TRInfo.callBack = callBack
		TRInfo.timeStamp = System.DateTime.Now
		SyncLock mTransmittingDataLock
			mTransactionRequestList.Add(invokeId, TRInfo)
			mTransactionQueue.Add(invokeId)
		End SyncLock
		TransactionExecute()
		Return invokeId
	End Function

	''' <summary>
	''' A request already in flight cannot be cancelled and gives False. Otherwise the id is removed
	''' from both the queue and the pending table, and True is returned even for unknown ids. A
	''' cancelled request's callback is never called.
	''' </summary>
	Public Overrides Function TransactionCancel(ByVal invokeId As String) As Boolean
		Dim transmitting As TransactionRequestInfo = mTransmitting
		If transmitting IsNot Nothing AndAlso transmitting.invokeId = invokeId Then
			Return False
		End If

		SyncLock mTransmittingDataLock
			If mTransactionQueue.Contains(invokeId) Then
				mTransactionQueue.Remove(invokeId)
			End If
			If mTransactionRequestList.ContainsKey(invokeId) Then
				mTransactionRequestList.Remove(invokeId)
			End If
		End SyncLock
		Return True
	End Function

	''' <summary>
	''' Sends the head of the queue if the connection is online and nothing is in flight. A request
	''' that cannot be built or sent is answered at once with "Request denied." and the method moves
	''' on to the next.
	''' </summary>
	Private Sub TransactionExecute()
		' This check runs outside the lock; the check of mTransmitting inside the lock is what
		' stops two sends from overlapping.
		If mOnline = False Or mTransactionQueue.Count = 0 Then
			Exit Sub
		End If
		Dim targetInvokeId As String = Nothing

		SyncLock mTransmittingDataLock
			If mTransmitting IsNot Nothing Then
				Exit Sub
			End If
			Try
				' The id leaves the queue before the lookup. If it has no pending entry, the
				' lookup throws and the method returns with nothing in flight, leaving the rest of
				' the queue for the next call.
				targetInvokeId = mTransactionQueue(0)
				mTransactionQueue.RemoveAt(0)
				mTransmitting = mTransactionRequestList(targetInvokeId)
				mTransactionRequestList.Remove(targetInvokeId)
			Catch ex As Exception
				SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
				targetInvokeId = Nothing
				Exit Sub
			End Try
		End SyncLock
		' Reached when the queue held a Nothing id; the slot is cleared and the next id is tried.
		If targetInvokeId Is Nothing Then
			SyncLock mTransmittingDataLock
				mTransmitting = Nothing
			End SyncLock
			TransactionExecute()
			Exit Sub
		End If

		Dim ret As Boolean = False
		Dim privateRequest As String = Nothing
		Dim sndText As String = Nothing
		Dim nRegNo As UShort
		Dim nRegSize As Byte

		' Set to False by cases that build nothing to send. ret then stays False, so those
		' requests are answered "Request denied." without contacting the device.
		Dim transmitResult As Boolean = True

		Try
			' Each case fills one template into sndText. Register and coil numbers are written as
			' decimal text, and single-register values as hex text from ChangeSendData.
			Select Case mTransmitting.command
				' Writes coil 4 with value 1.
				Case Commands.SetCoilRevStart
					sndText = cModbusTCPTransactionRequestWriteSingleCoil.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@outputAddress@", "4")
					sndText = Replace(sndText, "@singleCoilValue@", "1")
				' Writes "0001" to a holding register whose address depends on whether the parent
				' reports one of the inverter types in the combined InvType mask.
				Case Commands.SetCoilRevStop
					sndText = cModbusTCPTransactionRequestWriteSingleRegister.Replace("@communicationReference@", mCommunicationReference)
					If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
						sndText = Replace(sndText, "@outputAddress@", "9000")
						sndText = Replace(sndText, "@singleRegister@", "0001")
					Else
						sndText = Replace(sndText, "@outputAddress@", "2304")
						sndText = Replace(sndText, "@singleRegister@", "0001")
					End If
				' data "1" writes coils "10" starting at coil 1, "2" writes "11", and any other
				' number writes a single 0 to coil 1. Non-numeric data makes CDbl throw, and the
				' request is denied.
				Case Commands.SetCoilRunFwd
					If CDbl(mTransmitting.data) = 1 Then
						sndText = cModbusTCPTransactionRequestWriteMultipleCoils.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@outputAddress@", "1")
						sndText = Replace(sndText, "@multipleCoilValues@", "10")
					ElseIf CDbl(mTransmitting.data) = 2 Then
						sndText = cModbusTCPTransactionRequestWriteMultipleCoils.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@outputAddress@", "1")
						sndText = Replace(sndText, "@multipleCoilValues@", "11")
					Else
						sndText = cModbusTCPTransactionRequestWriteSingleCoil.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@outputAddress@", "1")
						sndText = Replace(sndText, "@singleCoilValue@", "0")
					End If
				' The dataId is looked up as a register first and then as a coil; if it is
				' neither, the request is denied.
				Case Commands.SetData
					Dim sndData(8) As Byte
					Dim sndRegNo As String = Nothing
					Dim rfData As String = Nothing

					ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mTransmitting.dataId, _
													 nRegNo, nRegSize)
					If ret Then

						' Sizes 1 and 2 both become a two-byte value sent as one register. Size 4
						' becomes two registers (8 hex characters) and size 8 four registers (16
						' hex characters).
						If nRegSize = &H1 Or nRegSize = &H2 Then
							ret = mFdtInterfaceImpl.InvInfoCls.ChangeWriteData( _
								mTransmitting.dataId, CDbl(mTransmitting.data), 2, sndData, False)
							If ret = False Then
								Throw New InvalidOperationException("Commands.SetData.Value")
							End If

							' Takes the first two bytes of the converted value: bytes 01 and F4
							' give "01F4".
							ChangeSendData(2, sndData, rfData)
							sndText = cModbusTCPTransactionRequestWriteSingleRegister.Replace("@communicationReference@", mCommunicationReference)
							sndText = Replace(sndText, "@outputAddress@", nRegNo.ToString)
							sndText = Replace(sndText, "@singleRegister@", rfData)
						ElseIf nRegSize = &H4 Then
							ret = mFdtInterfaceImpl.InvInfoCls.ChangeWriteData( _
								mTransmitting.dataId, CDbl(mTransmitting.data), nRegSize, sndData, False)
							If ret = False Then
								Throw New InvalidOperationException("Commands.SetData.Value")
							End If

							ChangeSendData(nRegSize, sndData, rfData)
							sndText = cModbusTCPTransactionRequestWriteMultipleRegisters.Replace("@communicationReference@", mCommunicationReference)
							sndText = Replace(sndText, "@outputAddress@", nRegNo.ToString)
							sndText = Replace(sndText, "@registerValues@", rfData)
						ElseIf nRegSize = &H8 Then
							ret = mFdtInterfaceImpl.InvInfoCls.ChangeWriteData( _
								mTransmitting.dataId, CDbl(mTransmitting.data), nRegSize, sndData, False)
							If ret = False Then
								Throw New InvalidOperationException("Commands.SetData.Value")
							End If

							ChangeSendData(nRegSize, sndData, rfData)
							sndText = cModbusTCPTransactionRequestWriteMultipleRegisters.Replace("@communicationReference@", mCommunicationReference)
							sndText = Replace(sndText, "@outputAddress@", nRegNo.ToString)
							sndText = Replace(sndText, "@registerValues@", rfData)
						Else
							Throw New InvalidOperationException("Commands.SetData.Register")
						End If
					ElseIf mFdtInterfaceImpl.InvInfoCls.GetCoilNo(mTransmitting.dataId, _
														  nRegNo, nRegSize) Then
						' For a coil the data text is sent as the coil value without conversion.
						sndText = cModbusTCPTransactionRequestWriteSingleCoil.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@outputAddress@", nRegNo.ToString)
						sndText = Replace(sndText, "@singleCoilValue@", mTransmitting.data)
					Else
						Throw New InvalidOperationException("Commands.SetData.Coil")
					End If
				' Reads in 16-bit registers: size 1 or 2 reads 1 register, size 4 reads 2 and size
				' 8 reads 4. For a coil, the size from the lookup becomes the quantity of coils
				' read.
				Case Commands.GetData
					Dim rfData As String = Nothing
					ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mTransmitting.dataId, _
													 nRegNo, nRegSize)
					If ret Then
						sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
						If nRegSize = &H1 Or nRegSize = &H2 Then
							sndText = Replace(sndText, "@quantity@", "1")
						ElseIf nRegSize = &H4 Then
							sndText = Replace(sndText, "@quantity@", "2")
						ElseIf nRegSize = &H8 Then
							sndText = Replace(sndText, "@quantity@", "4")
						Else
							Throw New InvalidOperationException("Commands.GetData.Register")
						End If
					ElseIf mFdtInterfaceImpl.InvInfoCls.GetCoilNo(mTransmitting.dataId, _
														   nRegNo, nRegSize) Then
						sndText = cModbusTCPTransactionRequestReadCoils.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
						sndText = Replace(sndText, "@quantity@", nRegSize.ToString)
					Else
						Throw New InvalidOperationException("Commands.GetData.Coil")
					End If
				' The lookup result in ret is overwritten by the send result at the end, so a
				' failed lookup does not stop this read. nRegNo keeps whatever the lookup left
				' there.
				Case Commands.GetSPValue
					If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("dA-03", nRegNo, nRegSize)
					Else
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("d003", nRegNo, nRegSize)
					End If
					sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
					sndText = Replace(sndText, "@quantity@", "1")
				Case Commands.GetSPFrequency
					If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("dA-51", nRegNo, nRegSize)
					Else
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("d005", nRegNo, nRegSize)
					End If
					sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
					sndText = Replace(sndText, "@quantity@", "1")
				Case Commands.GetSPUpperLimitFrequency
					If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("dA-54", nRegNo, nRegSize)
					Else
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("d006", nRegNo, nRegSize)
					End If
					sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
					sndText = Replace(sndText, "@quantity@", "1")
				' For the listed types the value is read from a register; for others coil 24 is
				' read. Both read a quantity of 1.
				Case Commands.GetSPLowerLimitFrequency
					If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
						sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("dC-11", nRegNo, nRegSize)
						sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
					Else
						sndText = cModbusTCPTransactionRequestReadCoils.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@startAddress@", "24")
					End If
					sndText = Replace(sndText, "@quantity@", "1")
				Case Commands.GetSoftLock
					If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("UA-16", nRegNo, nRegSize)
						sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
						sndText = Replace(sndText, "@quantity@", "1")
					Else
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("b031", nRegNo, nRegSize)
						sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
						sndText = Replace(sndText, "@quantity@", "1")
					End If
				' Types outside the mask have no register for this value, so the request is denied
				' without sending.
				Case Commands.GetReferenceVolt
					If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg("UA-17", nRegNo, nRegSize)
						sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
						sndText = Replace(sndText, "@quantity@", "1")
					Else
						transmitResult = False
					End If
				Case Commands.GetCtrlOrderSelected
					' The parameter id comes from the parent's settings entry at the current type
					' index and is then mapped to a register number.
					ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).CdIDType, nRegNo, nRegSize)
					SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "Commands.GetTypeCode--")
					sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
					sndText = Replace(sndText, "@quantity@", "1")
				Case Commands.GetAreaOrderSelected
					ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).CdIDRegion, nRegNo, nRegSize)
					sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
					sndText = Replace(sndText, "@quantity@", "1")
				Case Commands.GetInputPowerSelected
					ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).CdIDPower, nRegNo, nRegSize)
					sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
					sndText = Replace(sndText, "@quantity@", "1")
				Case Commands.GetInputVoltageSelected
					ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).CdIDVolt, nRegNo, nRegSize)
					sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
					sndText = Replace(sndText, "@quantity@", "1")
				' Uses the register of dataId when one is given; otherwise it falls back to the
				' set-frequency register and size from the parent's inverter information. The
				' quantity follows the same size rule as GetData.
				Case Commands.GetFrequency
					Dim rfData As String = Nothing
					sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
					If IsNothing(mTransmitting.dataId) = False Then
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mTransmitting.dataId, nRegNo, nRegSize)
					Else
						nRegNo = mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencyRegisterNo
						nRegSize = mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencySize
					End If

					sndText = Replace(sndText, "@startAddress@", nRegNo.ToString)
					If nRegSize = &H1 Or nRegSize = &H2 Then
						sndText = Replace(sndText, "@quantity@", "1")
					ElseIf nRegSize = &H4 Then
						sndText = Replace(sndText, "@quantity@", "2")
					ElseIf nRegSize = &H8 Then
						sndText = Replace(sndText, "@quantity@", "4")
					Else
						Throw New InvalidOperationException("Commands.GetFrequency")
					End If
				' Converts the numeric data with the register's own scaling, either by dataId or
				' by the set-frequency decimal places and limits when dataId is Nothing. Size 1 is
				' raised to 2 so that a full register is written.
				Case Commands.SetFrequency
					Dim nPackode(8) As Byte
					Dim rfData As String = Nothing
					Dim sndData As String = Nothing
					If IsNothing(mTransmitting.dataId) = False Then
						ret = mFdtInterfaceImpl.InvInfoCls.GetIDToReg(mTransmitting.dataId, nRegNo, nRegSize)
						If nRegSize = &H1 Then nRegSize = &H2
						ret = mFdtInterfaceImpl.InvInfoCls.ChangeWriteData( _
																   mTransmitting.dataId, CDbl(mTransmitting.data), nRegSize, nPackode, False)
					Else
						nRegSize = mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencySize
						If (nRegSize = 1) Then
							nRegSize = 2
						End If
						nRegNo = mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencyRegisterNo
						ret = mFdtInterfaceImpl.InvInfoCls.ChangeWriteData( _
																		 CDbl(mTransmitting.data), nRegSize, mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencyDecimalPlaces, _
																		 mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencyMinValue, mFdtInterfaceImpl.InvInfoCls.INVInfo.SetFrequencyMaxValue, nPackode, False)
					End If
					If nRegSize = &H1 Or nRegSize = &H2 Then
						ChangeSendData(2, nPackode, sndData)
						sndText = cModbusTCPTransactionRequestWriteSingleRegister.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@outputAddress@", nRegNo.ToString)
						sndText = Replace(sndText, "@singleRegister@", sndData)
					ElseIf nRegSize = &H4 Then
						ChangeSendData(nRegSize, nPackode, sndData)
						sndText = cModbusTCPTransactionRequestWriteMultipleRegisters.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@outputAddress@", nRegNo.ToString)
						sndText = Replace(sndText, "@registerValues@", sndData)
					ElseIf nRegSize = &H8 Then
						ChangeSendData(nRegSize, nPackode, sndData)
						sndText = cModbusTCPTransactionRequestWriteMultipleRegisters.Replace("@communicationReference@", mCommunicationReference)
						sndText = Replace(sndText, "@outputAddress@", nRegNo.ToString)
						sndText = Replace(sndText, "@registerValues@", sndData)
					Else
						Throw New InvalidOperationException("Commands.SetFrequency")
					End If
				' Builds a holding-register read at the address given directly as text in dataId,
				' with quantity 1.
				Case Commands.SetSPValue
					sndText = cModbusTCPTransactionRequestReadHoldingRegisters.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@startAddress@", mTransmitting.dataId)
					sndText = Replace(sndText, "@quantity@", "1")
				' These command values have no Modbus TCP request and are always denied.
				Case Commands.Unknown
					Throw New InvalidOperationException("Commands.Unknown")
				Case Commands.DataId
					Throw New InvalidOperationException("Commands.Unknown")
				Case Commands.EzsqDataBlockID
					Throw New InvalidOperationException("Commands.Unknown")
				Case Commands.EzsqDLoadReady
					sndText = cModbusTCPTransactionRequestEzsqDownLoadReady.Replace("@communicationReference@", mCommunicationReference)
					' CUShort throws for values outside 0 to 65535, which leads to a denial.
					' frameCount "12" becomes "00000012".
					sndText = Replace(sndText, "@requestCode@", CUShort(mTransmitting.data).ToString)
					Dim buf As String = CUShort(mTransmitting.data2).ToString("00000000")
					sndText = Replace(sndText, "@frameCount@", buf)
				Case Commands.EzsqDLoadReq
					sndText = cModbusTCPTransactionRequestEzsqDownLoadReq.Replace("@communicationReference@", mCommunicationReference)
					' Limits the hex text to twice the frame size, so with the default of 8 at
					' most 16 characters are allowed.
					If mTransmitting.data.Length > DownUPDataSize * 2 Then
						Throw New InvalidOperationException("EzSQ Download Request : Programming data is too long.")
					End If
					sndText = Replace(sndText, "@programData@", mTransmitting.data)
				Case Commands.EzsqULoadReady
					Throw New InvalidOperationException("Commands.Unknown")
				Case Commands.EzsqUpLoadReady
					sndText = cModbusTCPTransactionRequestEzsqUpLoadReady.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@requestCode@", CUShort(mTransmitting.data).ToString)
				Case Commands.EzsqULoadReq
					sndText = cModbusTCPTransactionRequestEzsqUpLoadReq.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@requestCode@", CUShort(mTransmitting.data).ToString)
				Case Commands.EzsqEeprom
					Throw New InvalidOperationException("Commands.Unknown")
				Case Commands.EzsqEepromReq
					sndText = cModbusTCPTransactionRequestEzsqEepromReq.Replace("@communicationReference@", mCommunicationReference)
					' requestCode is sent as decimal text of data, and requestParam is fixed.
					sndText = Replace(sndText, "@requestCode@", CUShort(mTransmitting.data).ToString)
					sndText = Replace(sndText, "@requestParam@", "1")
				Case Commands.EzsqInitData
					Throw New InvalidOperationException("Commands.Unknown")
				Case Commands.EzsqSetPassword
					sndText = cModbusTCPTransactionRequestEzsqSetPassword.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@pwCtrlCode@", CByte(mTransmitting.data).ToString)
					' パスワードをsjis形式でASCIIに変換、16桁になるまで0で埋める。
					Dim cnvText As String
					' data2 is encoded as Shift_JIS bytes and turned into text. Zeros are then
					' appended and only the first 16 characters kept, so short passwords are
					' padded and longer ones cut.
					cnvText = ByteToHexStr(System.Text.Encoding.GetEncoding("Shift_JIS").GetBytes(mTransmitting.data2))
					cnvText = cnvText & "0000000000000000"
					cnvText = cnvText.Substring(0, 16)
					sndText = Replace(sndText, "@password@", cnvText)
				' Nothing is sent for this command, so it is always answered "Request denied."
				Case Commands.EzsqAllClear
					transmitResult = False
				Case Commands.PrivateCmdTraceGetiTrcA
					' The private trace requests are built by the helpers below; text data fields
					' are converted to UShort when they are passed, and a non-numeric value throws
					' and is denied.
					GetPrivateCmdTraceGetiTrcA(privateRequest)
					sndText = cModbusTcpTransactionRequestPrivateModbus.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@privateRequest@", privateRequest)
				Case Commands.PrivateCmdTraceGetiTrcB
					GetPrivateCmdTraceGetiTrcB(mTransmitting.data, privateRequest)
					sndText = cModbusTcpTransactionRequestPrivateModbus.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@privateRequest@", privateRequest)

				Case Commands.PrivateCmdTraceStartiTrcA
					GetPrivateCmdTraceStartiTrcA(mTransmitting.data, mTransmitting.data2, mTransmitting.data3, mTransmitting.data4, privateRequest)
					sndText = cModbusTcpTransactionRequestPrivateModbus.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@privateRequest@", privateRequest)

				Case Commands.PrivateCmdTraceStartiTrcB
					GetPrivateCmdTraceStartiTrcB(mTransmitting.data, mTransmitting.data2, mTransmitting.data3, mTransmitting.data4, privateRequest)
					sndText = cModbusTcpTransactionRequestPrivateModbus.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@privateRequest@", privateRequest)

				Case Commands.PrivateCmdTraceStopiTrc
					GetPrivateCmdTraceStopiTrc(privateRequest)
					sndText = cModbusTcpTransactionRequestPrivateModbus.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@privateRequest@", privateRequest)

				Case Commands.PrivateCmdTraceReadiTrcSt
					GetPrivateCmdTraceReadiTrcSt(privateRequest)
					sndText = cModbusTcpTransactionRequestPrivateModbus.Replace("@communicationReference@", mCommunicationReference)
					sndText = Replace(sndText, "@privateRequest@", privateRequest)
				Case Else
					Throw New InvalidOperationException("Commands.Unknown")
			End Select

			SharedResource.trace.TraceEvent(TraceEventType.Verbose, 0, "TransactionRequest(Modbus-TCP):" & targetInvokeId)
			If transmitResult Then
				' ret takes the interface's acceptance, which replaces any lookup result stored in
				' ret earlier.
				ret = mIFdtCommunication.TransactionRequest(targetInvokeId, sndText)
			End If
		Catch ex As Exception
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
			ret = False
		End Try

		' A build error, an unsent command or a refused send completes the request at once with
		' "Request denied." and moves on, so one bad request does not stall the queue.
		If ret = False Then
			Dim ret2 As New CommunicationResult
			ret2.InvokeId = targetInvokeId
			ret2.CommunicationError = "Request denied."
			SyncLock mTransmittingDataLock
				mTransmitting.callBack(ret2)
				mTransmitting = Nothing
			End SyncLock
			TransactionExecute()
		End If
	End Sub

#End Region

	'データ確認用関数

	' **********************************************
	' 送信データ・応答データの数値・文字列相互変換
	' **********************************************
	'送信データ(Byte配列)を文字列に変換
	Public Sub ChangeSendData(ByVal dtsize As Short, ByVal ibuf() As Byte, ByRef odata As String)
		If dtsize <= 0 Then
			Exit Sub
		End If
		odata = ""
		For i As Integer = 0 To dtsize - 1
			odata += ibuf(i).ToString("X2", System.Globalization.CultureInfo.InvariantCulture)
		Next
	End Sub

	'受信データEXCEL応答フレームから取得するデーターを求める
	Public Function GetRecvData(ByVal textData As String, ByRef oSize As UShort, ByRef odata As String) As Boolean
		GetRecvData = False
		If textData.Length >= 8 Then
			Dim devID As Byte = CByte("&H" & textData.Substring(0, 2))
			Dim cmd As Byte = CByte("&H" & textData.Substring(2, 2))

			If cmd = &H0 Then
				Dim size(1) As Byte
				size(0) = CByte("&H" & textData.Substring(4, 2))
				size(1) = CByte("&H" & textData.Substring(6, 2))
				oSize = ByteToInt16(size, 0)
				If textData.Length = 128 Or textData.Length = (4 + oSize) * 2 Then
					odata = textData.Substring(8, oSize * 2)
				Else
					Exit Function
				End If
				GetRecvData = True
			End If
		End If
	End Function

	' **********************************************
	' 3章 0x10 データトレース
	' **********************************************
	'iTrc_A（データトレーススタートID取得）コマンドフレーム作成
	Public Sub GetPrivateCmdTraceGetiTrcA(ByRef textData As String)
		Dim wktext As New StringBuilder
		Try
			wktext.Append(DraviriaGetTrciA_Key)
			textData = wktext.ToString
		Catch ex As Exception
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
		End Try
	End Sub
	'iTrc_B（データトレース応答データ取得）コマンドフレーム作成
	Public Sub GetPrivateCmdTraceGetiTrcB(ByVal maxReceiveSize As UShort, ByRef textData As String)
		Dim wktext As New StringBuilder
		Try
			wktext.Append(DraviriaGetTrciB_Key)
			wktext.Append(maxReceiveSize.ToString("X4", System.Globalization.CultureInfo.InvariantCulture))
			textData = wktext.ToString
		Catch ex As Exception
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
		End Try
	End Sub
	'iTrc_A（データトレース設定(アドレス/データの種類)・起動）コマンドフレーム作成
	Public Sub GetPrivateCmdTraceStartiTrcA(ByVal unitSize As UShort, ByVal buffSize As UShort, ByVal packSize As UShort, _
								ByVal traceMode As UShort, ByRef textData As String)
		Dim wktext As New StringBuilder
		Try
			wktext.Append(DraviriaStartiTrcA_Key)
			wktext.Append(unitSize.ToString("X4", System.Globalization.CultureInfo.InvariantCulture))
			wktext.Append(buffSize.ToString("X4", System.Globalization.CultureInfo.InvariantCulture))
			wktext.Append(packSize.ToString("X4", System.Globalization.CultureInfo.InvariantCulture))
			wktext.Append(traceMode.ToString("X4", System.Globalization.CultureInfo.InvariantCulture))
			textData = wktext.ToString
		Catch ex As Exception
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
		End Try
	End Sub
	'iTrc_B（データトレース設定(アドレスの種類)・起動）コマンドフレーム作成
	Public Sub GetPrivateCmdTraceStartiTrcB(ByVal unitSize As UShort, ByVal buffSize As UShort, ByVal packSize As UShort, _
								ByVal traceMode As UShort, ByRef textData As String)
		Dim wktext As New StringBuilder
		Try
			wktext.Append(DraviriaStartiTrcB_Key)
			wktext.Append(unitSize.ToString("X4", System.Globalization.CultureInfo.InvariantCulture))
			wktext.Append(buffSize.ToString("X4", System.Globalization.CultureInfo.InvariantCulture))
			wktext.Append(packSize.ToString("X4", System.Globalization.CultureInfo.InvariantCulture))
			wktext.Append(traceMode.ToString("X4", System.Globalization.CultureInfo.InvariantCulture))
			textData = wktext.ToString
		Catch ex As Exception
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
		End Try
	End Sub
	'iTrc_C（データトレース停止）コマンドフレーム作成
	Public Sub GetPrivateCmdTraceStopiTrc(ByRef textData As String)
		Dim wktext As New StringBuilder
		Try
			wktext.Append(DraviriaStopiTrc_Key)
			textData = wktext.ToString
		Catch ex As Exception
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
		End Try
	End Sub
	'iTrc_D（データトレース状態取得）コマンドフレーム作成
	Public Sub GetPrivateCmdTraceReadiTrcSt(ByRef textData As String)
		Dim wktext As New StringBuilder
		Try
			wktext.Append(DraviriaReadiTrcSt_Key)
			textData = wktext.ToString
		Catch ex As Exception
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
		End Try
	End Sub

	''' <summary>
	''' Each key is a fixed 40-character hex text placed at the front of a private request by the
	''' helper that uses it.
	''' </summary>
	Private DraviriaProtocol1_Key As String = "486974616368692E50726F746F636F6C31202020"
	Private DraviriaGetTrciA_Key As String = "486974616368692E476574695472634120202020"
	Private DraviriaGetTrciB_Key As String = "486974616368692E476574695472634220202020"
	Private DraviriaStartiTrcA_Key As String = "486974616368692E537461727469547263412020"
	Private DraviriaStartiTrcB_Key As String = "486974616368692E537461727469547263422020"
	Private DraviriaStopiTrc_Key As String = "486974616368692E53746F706954726320202020"
	Private DraviriaReadiTrcSt_Key As String = "486974616368692E526561646954726353742020"
End Class
