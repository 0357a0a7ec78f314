Imports Jigfdt.Fdt100
Imports System.Text.RegularExpressions

''' <summary>
''' The Modbus USB link (protocol 5b5d1cb2-…) to the USB channel of the Modbus DTM. Its frames are those of the
''' HIT Modbus communication schema, as over Modbus TCP, so ModbusTCPCommunication builds and decodes them; this
''' class connects with the USB address (mb:ModbusUSB: slaveId "vendor/product/serial", slaveAddress and the
''' device's usbHeader) and sends the safety command (EnumInvSafetyCommands.SafetyCmd) as a PrivateModbusReq, whose
''' privateResponse comes back whole as ReceiveData.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ModbusUSBCommunication
	Inherits ModbusTCPCommunication

	Private Const cModbusUSBConnectRequest As String = "<?xml version=""1.0"" encoding=""utf-16"" ?><FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"" xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><ConnectRequest fdt:systemTag=""@systemTag@""><mb:ModbusUSB slaveId=""@slaveId@"" slaveAddress=""@slaveAddress@"" usbHeader=""@usbHeader@"" /></ConnectRequest></FDT>"
	Private Const cModbusUSBTransactionRequestPrivateModbus As String = "<?xml version=""1.0""?><FDT    xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""  xmlns:mb = ""x-schema:HITModbusAddressSchema.xml""><PrivateModbusReq communicationReference=""@communicationReference@"" privateRequest=""@privateRequest@""/></FDT>"

	Private mFdtInterfaceImpl As FdtInterfaceImpl
	Private mIFdtCommunication As IFdtCommunication
	''' <summary>The safety request sent and awaiting its reply; the safety tool sends the next only after it.</summary>
	Private mSafetyRequest As TransactionRequestInfo
	Private mSafetyLock As New Object

	Public Sub New(ByVal parent As FdtInterfaceImpl, ByVal iFdtCommunication As IFdtCommunication, ByVal protocolId As String, ByVal cpInvInfo As INVInfoClass)
		MyBase.New(parent, iFdtCommunication, protocolId, cpInvInfo)
		mFdtInterfaceImpl = parent
		mIFdtCommunication = iFdtCommunication
	End Sub

	''' <summary>
	''' Address is "vendor/product/serial/slaveAddress" (the DTM's slaveId and slaveAddress); with fewer than four
	''' parts nothing is sent and False is returned.
	''' </summary>
	Public Overrides Function Connect(ByVal callBack As IFdtCommunicationEvents, ByVal invokeId As String, ByVal systemtag As String) As Boolean
		SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "call ModbusUSBCommunication::ConnectRequest")

		Dim addressParts() As String = Address.Split("/"c)
		If addressParts.Length < 4 Then
			Return False
		End If
		Dim header As Byte() = mFdtInterfaceImpl.Parameter.UserDefinedBus.usbHeader
		Dim send As String = cModbusUSBConnectRequest.Replace("@systemTag@", systemtag)
		send = send.Replace("@slaveId@", addressParts(0) & "/" & addressParts(1) & "/" & addressParts(2))
		send = send.Replace("@slaveAddress@", addressParts(3))
		send = send.Replace("@usbHeader@", If(header Is Nothing, "", ByteToHexStr(header)))
		Return mIFdtCommunication.ConnectRequest(callBack, invokeId, ProtocolId, send)
	End Function

	''' <summary>The safety request while it awaits its reply (the DTM passes on only the reply of this id), else the queue's.</summary>
	Public Overrides ReadOnly Property TransmittingInvokeId() As String
		Get
			SyncLock mSafetyLock
				If mSafetyRequest IsNot Nothing Then
					Return mSafetyRequest.invokeId
				End If
			End SyncLock
			Return MyBase.TransmittingInvokeId
		End Get
	End Property

	''' <summary>
	''' The safety command goes out at once as a PrivateModbusReq of dataText (the frame as hex text); every other
	''' command takes the queue of ModbusTCPCommunication.
	''' </summary>
	Public Overrides Function TransactionRequest(ByVal invokeId As String, ByVal cmdText As String, ByVal dataId As String, ByVal dataText As String, ByVal dataText2 As String, ByVal dataText3 As String, ByVal dataText4 As String, ByVal callBack As DtmCommunication.callbackFunction) As String
		If cmdText <> CStr(EnumInvSafetyCommands.SafetyCmd) Then
			Return MyBase.TransactionRequest(invokeId, cmdText, dataId, dataText, dataText2, dataText3, dataText4, callBack)
		End If

		Dim TRInfo As New TransactionRequestInfo
		TRInfo.invokeId = invokeId
		TRInfo.command = cmdText
		TRInfo.data = dataText
		TRInfo.callBack = callBack
		TRInfo.timeStamp = System.DateTime.Now
		SyncLock mSafetyLock
			mSafetyRequest = TRInfo
		End SyncLock

		Dim ret As Boolean = False
		Try
			Dim sndText As String = cModbusUSBTransactionRequestPrivateModbus.Replace("@communicationReference@", CommunicationReference)
			sndText = Replace(sndText, "@privateRequest@", dataText)
			ret = Online AndAlso mIFdtCommunication.TransactionRequest(invokeId, sndText)
		Catch ex As Exception
			SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
			ret = False
		End Try

		If ret = False Then
			SyncLock mSafetyLock
				mSafetyRequest = Nothing
			End SyncLock
			Dim ret2 As New CommunicationResult
			ret2.InvokeId = invokeId
			ret2.CommunicationError = "Request denied."
			callBack(ret2)
		End If
		Return invokeId
	End Function

	''' <summary>
	''' The reply of the safety request: Success with the privateResponse as ReceiveData when the reference is
	''' this link's. Any other reply goes to ModbusTCPCommunication.
	''' </summary>
	Public Overrides Sub DecodeTransactionResponce(ByVal invokeId As String, ByVal response As String)
		Dim request As TransactionRequestInfo
		SyncLock mSafetyLock
			request = mSafetyRequest
			If request Is Nothing OrElse request.invokeId <> invokeId Then
				request = Nothing
			Else
				mSafetyRequest = Nothing
			End If
		End SyncLock
		If request Is Nothing Then
			MyBase.DecodeTransactionResponce(invokeId, response)
			Exit Sub
		End If

		Dim ret As New CommunicationResult
		ret.InvokeId = invokeId
		ret.CommandType = request.command
		Dim pattern As String = "<PrivateModbusRsp\s(?:[^>]*communicationReference\s*=\s*""([0-9a-fA-F-]+)""|[^>]*privateResponse\s*=\s*""([0-9a-fA-F]*)""){2}"
		Dim responseRegChkMatch As Match = Regex.Match(response, pattern)
		If responseRegChkMatch.Success And responseRegChkMatch.Groups(1).Value = CommunicationReference Then
			ret.ReceiveData = responseRegChkMatch.Groups(2).Value
			ret.Command = (ret.ReceiveData.Length \ 2).ToString()
			ret.Success = True
		Else
			ret.Success = False
		End If
		request.callBack(ret)
	End Sub
End Class
