Imports System.Text.RegularExpressions
Imports Jigfdt.Fdt100

''' <summary>
''' The FDT channel of the operator link: the inverter under it is reached over the serial port
''' that Connection drives (COM&lt;ComNo&gt;, 4800 baud, even parity; AUTO opens no port). Device
''' DTMs connect through IFdtCommunication; each transaction carries one command header and its
''' text in hex and is answered with the device's header and text.
''' </summary>
<ComClass()> _
Public Class ChannelSerialImpl
    Implements IChannel
    Implements IFdtChannel
    Implements IFdtChannelSubTopology
    Implements IFdtCommunication

    Private Const cCommunicationNamespace As String = "xmlns=""x-schema:InverterOpeCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"""
    Private Const cConnectResponse As String = "<?xml version=""1.0"" encoding=""utf-16""?><FDT " & cCommunicationNamespace & "><ConnectResponse communicationReference=""@communicationRef@""/></FDT>"
    Private Const cDisconnectResponse As String = "<?xml version=""1.0"" encoding=""utf-16""?><FDT " & cCommunicationNamespace & "><DisconnectResponse communicationReference=""@communicationReference@""/></FDT>"
    Private Const cCommErrResponse As String = "<?xml version=""1.0"" encoding=""utf-16""?><FDT " & cCommunicationNamespace & "><fdt:CommunicationError tag=""@systemTag@"" communicationError=""@errorSymbol@""/></FDT>"
    Private Const cSupportedProtocolResponse As String = "<?xml version=""1.0"" encoding=""utf-16""?><FDT xmlns=""x-schema:DTMProtocolsSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><fdt:BusCategories><fdt:BusCategory busCategory=""@protocolId@"" busCategoryName=""@protocolName@""><fdt:CommunicationTypeEntry communicationType=""supported""/></fdt:BusCategory></fdt:BusCategories></FDT>"

    Private Const cScanResponseFrame As String = "<?xml version=""1.0"" encoding=""utf-16""?><TopologyScan xmlns=""x-schema:HITTopologyScanSchema.xml"" xmlns:hitdevice=""x-schema:HITDeviceSchema.xml"" xmlns:addr=""HITModbusAddressSchema"" xmlns:inf=""x-schema:DTMParameterSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"" >@detectDeviceItems@</TopologyScan>"
    ''' <summary>The one device of the link: its busAddress is always 1.</summary>
    Private Const cScanResponseItem As String = "<hitdevice:HitDevice fdt:manufacturerId=""{0}"" fdt:deviceTypeId=""{1}"" fdt:subDeviceType=""{2}"" busAddress=""1""><fdt:DeviceTypeVariants>{3}</fdt:DeviceTypeVariants></hitdevice:HitDevice>"
    Private Const cScanResponseVarItem As String = "<fdt:DeviceTypeVariant orderCode=""{0}"" deviceTypeVariant=""{1}""/>"

    Private mCommMainImpl As CommMainImpl
    Private mConnection As Connection
    ''' <summary>The device DTMs under this channel, keyed by system tag.</summary>
    Private mLinkedDtmList As IDictionary(Of String, DeviceConnection) = New Dictionary(Of String, DeviceConnection)

    Friend Sub New(ByVal parent As CommMainImpl)
        mCommMainImpl = parent
        mConnection = New Connection(parent)
    End Sub

#Region "IChannel"
    Friend ReadOnly Property LinkedDtmInfo() As Object Implements IChannel.LinkedDtmInfo
        Get
            Return mLinkedDtmList
        End Get
    End Property

    Friend Function Init() As Boolean Implements IChannel.Init
        Return True
    End Function

    Friend Function Open() As Boolean Implements IChannel.Open
        Return mConnection.COM_Open()
    End Function

    Friend Function Close() As Boolean Implements IChannel.Close
        Return mConnection.COM_Close()
    End Function

    Friend Function Connect(ByVal connection As DeviceConnection, ByRef response As String) As Boolean Implements IChannel.Connect
        If mConnection.COM_Status() Then
            response = cConnectResponse
            Return True
        End If
        response = cCommErrResponse.Replace("@errorSymbol@", "connectionFailed")
        Return False
    End Function

    Friend Function Disconnect(ByVal connection As DeviceConnection, ByRef response As String) As Boolean Implements IChannel.Disconnect
        response = cDisconnectResponse
        Return True
    End Function

    ''' <summary>One command exchange on the port; one at a time.</summary>
    Friend Function Command(ByVal hedData() As Byte, ByVal txtData() As Byte, ByRef ohedData() As Byte, ByRef otxtData() As Byte, ByRef errstatus As Short) As Boolean Implements IChannel.Command
        SyncLock mConnection
            Return mConnection.Command(hedData, txtData, ohedData, otxtData, errstatus)
        End SyncLock
    End Function
#End Region

#Region "IFdtChannel"
    Public Function GetChannelParameters(ByVal parameterPath As String, ByVal protocolId As String) As String Implements IFdtChannel.GetChannelParameters
        Return Nothing
    End Function

    Public Function GetChannelPath() As String Implements IFdtChannel.GetChannelPath
        Return mCommMainImpl.SystemTag & "/" & CommMainImpl.ChannelSLName
    End Function

    Public Function SetChannelParameters(ByVal parameterPath As String, ByVal protocolId As String, ByVal XmlDocument As String) As Boolean Implements IFdtChannel.SetChannelParameters
        Return False
    End Function
#End Region

#Region "IFdtChannelSubTopology"
    Public Sub OnAddChild(ByVal childsystemTag As String) Implements IFdtChannelSubTopology.OnAddChild
        If Not mLinkedDtmList.ContainsKey(childsystemTag) Then
            Dim linkedItem As New DeviceConnection(Me)
            linkedItem.DeviceSystemTag = childsystemTag
            mLinkedDtmList.Add(childsystemTag, linkedItem)
        End If
    End Sub

    Public Sub OnRemoveChild(ByVal childsystemTag As String) Implements IFdtChannelSubTopology.OnRemoveChild
        mLinkedDtmList.Remove(childsystemTag)
    End Sub

    ''' <summary>Starts the scan of the link (ScanDevice); a channel that is not open has no scan.</summary>
    Public Function ScanRequest(ByVal invokeId As String) As Boolean Implements IFdtChannelSubTopology.ScanRequest
        If Not mConnection.COM_Status() Then
            If TypeOf mCommMainImpl.FdtContainer Is IDtmEvents Then
                DirectCast(mCommMainImpl.FdtContainer, IDtmEvents).OnErrorMessage(mCommMainImpl.SystemTag, My.Resources.Strings.ScanRequestNotAvailable)
            End If
            Return False
        End If
        StartTask(invokeId, "Category:Scan", AddressOf ScanDevice, Nothing)
        Return True
    End Function

    ''' <summary>
    ''' Reads the id registers of XmlTemplate\Rs422TranslationTable.xml from the device, one READ (22h) each
    ''' (text: STX, byte count, register number low byte first, BCC), and answers OnScanResponse with the
    ''' devices of the table whose values match ('*' matches any digit).
    ''' </summary>
    Private Sub ScanDevice(ByVal invokeId As String, ByVal args As Object)
        Dim table As New Rs422TranslationTable
        table.Deserialize(DocTemplate.ReadXmlTextFile("Rs422TranslationTable.xml"))

        Dim requests As New Dictionary(Of String, List(Of Byte()))
        For Each idRegister As Rs422TranslationTable_Register In table.IdRegisters.Items
            Dim address As Integer = Convert.ToInt32(idRegister.Address, 16)
            Dim text As Byte() = {Connection.CD_STX, CByte(2 * CInt(idRegister.Count)), CByte(address And &HFF), CByte(address >> 8), 0}
            text(4) = text(1) Xor text(2) Xor text(3)
            Dim header As Byte() = {Connection.CD_SOH, Connection.CMD_READ, 3, 0, Connection.CMD_READ Xor CByte(3)}
            requests.Add(idRegister.Address, New List(Of Byte())(New Byte()() {header, text}))
        Next
        Dim conn As New DeviceConnection(Me)
        conn.DeviceSystemTag = "00000000-0000-0000-0000-000000000000"
        Dim responses As Dictionary(Of String, String) = conn.TransactionForScan(invokeId, requests)

        ' Each value read as four hex digits per register, high byte first (the device sends the low byte first).
        Dim values As New Dictionary(Of String, String)
        If responses IsNot Nothing Then
            For Each response As KeyValuePair(Of String, String) In responses
                Dim textByte As String = AttributeOf(response.Value, "TransactionResponse", "textByte")
                If textByte IsNot Nothing Then
                    Dim value As String = String.Empty
                    For i As Integer = 0 To textByte.Length - 4 Step 4
                        value = value & textByte.Substring(i + 2, 2) & textByte.Substring(i, 2)
                    Next
                    values.Add(response.Key, value)
                End If
            Next
        End If

        Dim detectDeviceItems As String = String.Empty
        For Each device As Rs422TranslationTable_ScanDevice In table.ScanDevices
            Dim variants As String = String.Empty
            Dim matchDevice As Boolean = True
            For Each item As Rs422TranslationTable_Register In device.Items
                If Not values.ContainsKey(item.Addressref) OrElse Not values(item.Addressref) Like item.Value.Replace("*", "?") Then
                    matchDevice = False
                    Exit For
                End If
                variants = variants & String.Format(cScanResponseVarItem, item.Name, values(item.Addressref))
            Next
            If matchDevice Then
                detectDeviceItems = detectDeviceItems & String.Format(cScanResponseItem, device.ManufactureId, device.DeviceTypeId, device.SubDeviceType, variants)
            End If
        Next
        DirectCast(mCommMainImpl.FdtContainer, IDtmEvents).OnScanResponse(invokeId, cScanResponseFrame.Replace("@detectDeviceItems@", detectDeviceItems))
    End Sub

    Public Function ValidateAddChild(ByVal childsystemTag As String) As Boolean Implements IFdtChannelSubTopology.ValidateAddChild
        Return True
    End Function

    ''' <summary>A device that is online cannot be removed.</summary>
    Public Function ValidateRemoveChild(ByVal childsystemTag As String) As Boolean Implements IFdtChannelSubTopology.ValidateRemoveChild
        Return Not (mLinkedDtmList.ContainsKey(childsystemTag) AndAlso mLinkedDtmList(childsystemTag).Online)
    End Function
#End Region

#Region "IFdtCommunication"
    ''' <summary>The value of attribute name of the first element under FDT whose name is element.</summary>
    Private Shared Function AttributeOf(ByVal fieldbusFrame As String, ByVal element As String, ByVal name As String) As String
        Dim m As Match = Regex.Match(fieldbusFrame, "<" & element & "\s[^>]*?\b(?:\w+:)?" & name & "\s*=\s*""([^""]*)""")
        If Not m.Success Then
            Return Nothing
        End If
        Return m.Groups(1).Value
    End Function

    Private Function FindOnline(ByVal communicationReference As String) As DeviceConnection
        For Each conn As DeviceConnection In mLinkedDtmList.Values
            If conn.Online AndAlso conn.CommunicationReference = communicationReference Then
                Return conn
            End If
        Next
        Return Nothing
    End Function

    Private Sub StartTask(ByVal invokeId As String, ByVal category As String, ByVal strategy As SingleTask.strategyFunction, ByVal args As Object)
        Dim task As New SingleTask(category)
        task.Argument = args
        task.StrategyDelegate = strategy
        mCommMainImpl.ThreadManager.Start(invokeId, task)
    End Sub

    ''' <summary>ConnectRequest fdt:systemTag="..." of a device DTM added under this channel.</summary>
    Public Function ConnectRequest(ByVal callBack As IFdtCommunicationEvents, ByVal invokeId As String, ByVal protocolId As String, ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.ConnectRequest
        If callBack Is Nothing Then
            Throw New ArgumentNullException(NameOf(callBack))
        End If
        If protocolId Is Nothing OrElse protocolId.ToLowerInvariant() <> CommMainImpl.InverterOperatorUUID.ToLowerInvariant() Then
            Return False
        End If
        Dim systemTag As String = AttributeOf(fieldbusFrame, "ConnectRequest", "systemTag")
        If systemTag Is Nothing OrElse Not mLinkedDtmList.ContainsKey(systemTag) Then
            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "ConnectRequest: no device with the systemTag")
            Return False
        End If
        Dim conn As DeviceConnection = mLinkedDtmList(systemTag)
        conn.FdtCommunicationEvents = callBack
        StartTask(invokeId, "Category:Connect", AddressOf conn.Connect, Nothing)
        Return True
    End Function

    ''' <summary>DisconnectRequest communicationReference="...".</summary>
    Public Function DisconnectRequest(ByVal invokeId As String, ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.DisconnectRequest
        Dim conn As DeviceConnection = FindOnline(AttributeOf(fieldbusFrame, "DisconnectRequest", "communicationReference"))
        If conn Is Nothing Then
            Return False
        End If
        StartTask(invokeId, "Category:Disconnect", AddressOf conn.Disconnect, Nothing)
        Return True
    End Function

    ''' <summary>TransactionRequest communicationReference="..." headerByte="hex" textByte="hex".</summary>
    Public Function TransactionRequest(ByVal invokeId As String, ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.TransactionRequest
        Dim conn As DeviceConnection = FindOnline(AttributeOf(fieldbusFrame, "TransactionRequest", "communicationReference"))
        If conn Is Nothing Then
            Return False
        End If
        Dim args As String() = {AttributeOf(fieldbusFrame, "TransactionRequest", "headerByte"), AttributeOf(fieldbusFrame, "TransactionRequest", "textByte")}
        StartTask(invokeId, conn.CommunicationReference, AddressOf conn.Transaction, args)
        Return True
    End Function

    Public Sub Abort(ByVal fieldbusFrame As String) Implements IFdtCommunication.Abort
    End Sub

    Public Function GetSupportedProtocols() As String Implements IFdtCommunication.GetSupportedProtocols
        Return cSupportedProtocolResponse.Replace("@protocolId@", CommMainImpl.InverterOperatorUUID).Replace("@protocolName@", CommMainImpl.InverterOperatorName)
    End Function

    Public Function SequenceBegin(ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.SequenceBegin
        Return False
    End Function

    Public Function SequenceEnd(ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.SequenceEnd
        Return False
    End Function

    Public Function SequenceStart(ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.SequenceStart
        Return False
    End Function
#End Region
End Class
