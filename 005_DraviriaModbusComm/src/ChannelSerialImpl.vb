' Implements a serial Modbus RTU channel for an FDT host. It keeps the child DTMs linked under it,
' turns their XML transaction requests into Modbus PDUs, and turns device replies back into XML
' responses. Host calls such as ConnectRequest, DisconnectRequest, TransactionRequest and
' ScanRequest are checked here and then handed as SingleTask work to the parent CommMainImpl's
' ThreadManager. Connect, Disconnect, Send, Receive and MakeCommResponse form the IChannel side,
' and each takes the DeviceConnection it serves. One AutoResetEvent serializes all port traffic:
' Send takes it and on success leaves it held, so the following Receive reads the reply and
' releases it, and a scan holds it for the whole sweep. Open must run first because it creates
' both the port and the event, and Close tears both down.
Imports System.IO.Ports
Imports System.Text.RegularExpressions
<ComClass()> _
Public Class ChannelSerialImpl
    Implements IChannel
    Implements IHITInvTraceChannel
    Implements Jigfdt.Fdt100.IFdtChannel
    Implements Jigfdt.Fdt100.IFdtChannelSubTopology
    Implements Jigfdt.Fdt100.IFdtCommunication
    Implements Jigfdt.Fdt100.IFdtFunctionBlockData

    Private Const cConnectResponse As String = "<?xml version=""1.0"" encoding=""utf-16""?><FDT xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><ConnectResponse communicationReference=""@communicationReference@""/></FDT>"

    Private Const cDisconnectResponse As String = "<?xml version=""1.0"" encoding=""utf-16""?><FDT xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><DisconnectResponse communicationReference=""@communicationReference@""/></FDT>"

    Private Const cTransactResponse As String = "<?xml version=""1.0"" encoding=""utf-16""?><FDT xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><@command@ communicationReference=""@communicationReference@"" @attribute1@/></FDT>"

    Private Const cReadDeviceIdResponse As String = "<?xml version=""1.0"" encoding=""utf-16""?><FDT xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><ReadDeviceIdentificationRsp communicationReference=""@communicationReference@"" readDeviceIdCode=""@readDeviceIdCode@"" conformityLevel=""@conformityLevel@"" moreFollows=""@moreFollows@"" nextObjectId=""@nextObjectId@"" numberOfObjects=""@numberOfObjects@""/>@objectList@</FDT>"

    Private Const cCommErrResponse As String = "<?xml version=""1.0"" encoding=""utf-16""?><FDT xmlns=""x-schema:FDTModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><fdt:CommunicationError tag=""@systemTag@"" communicationError=""@errorSymbol@"" @errorCodeAttribute@/></FDT>"
    ''' <summary>
    ''' Filled by GetSupportedProtocols with the Modbus serial protocol id and name.
    ''' </summary>
    Private Const cSupportedProtocolResponse As String = "<?xml version=""1.0"" encoding=""utf-16""?><FDT xmlns=""x-schema:DTMProtocolsSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><fdt:BusCategories><fdt:BusCategory busCategory=""@protocolId@"" busCategoryName=""@protocolName@""><fdt:CommunicationTypeEntry communicationType=""supported""/></fdt:BusCategory></fdt:BusCategories></FDT>"

    Private Const cScanResponseFrame As String = "<?xml version=""1.0"" encoding=""utf-16""?><TopologyScan xmlns=""x-schema:HITTopologyScanSchema.xml"" xmlns:hitdevice=""x-schema:HITDeviceSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"" >@detectDeviceItems@</TopologyScan>"

    ''' <summary>
    ''' Unlike the other templates, this one uses String.Format slots: {0} manufacturer, {1} device
    ''' type, {2} sub type and {3} bus address.
    ''' </summary>
    Private Const cScanResponseItem As String = "<hitdevice:HitDevice fdt:manufacturerId=""{0}"" fdt:deviceTypeId=""{1}"" fdt:subDeviceType=""{2}"" busAddress=""{3}""/>"

    ''' <summary>
    ''' Second half of the path returned by GetChannelPath; it can be changed through ChannelName.
    ''' </summary>
    Private mChannelTag As String = CommMainImpl.ChannelSLName
    ''' <summary>
    ''' Names of the channel parameters listed under the Modbus serial name, read once in the
    ''' constructor.
    ''' </summary>
    Private mChannelParameterNameList As String()
    ''' <summary>
    ''' Channel parameter values by name. Open reads PortName, Baudrate, DataLength, Parity and
    ''' StopBit from here. Send, Receive and CalcReadTime read SilentInterval and ResponseTimeout on
    ''' each call, so timing changes apply on the next transfer, while framing changes wait for the
    ''' next Open.
    ''' </summary>
    Private mChannelParameterValueList As IDictionary(Of String, DeviceSchema.Fdt_Variant)

    Private mCommMainImpl As CommMainImpl

    ''' <summary>
    ''' Nothing until Open succeeds. It is set back to Nothing by Close, by a failed Open and by the
    ''' DSR-drop handler, and Send and Receive treat Nothing as a removed device.
    ''' </summary>
    Private mSerialPort As SerialPort = Nothing
    ''' <summary>
    ''' Every DTM added under this channel, keyed by system tag, whether connected or not.
    ''' ValidateAddChild caps it at 32 entries.
    ''' </summary>
    Private mLinkedDtmList As IDictionary(Of String, DeviceConnection) = New Generic.Dictionary(Of String, DeviceConnection)

    ''' <summary>
    ''' The linked connections that are currently connected, keyed by communication reference rather
    ''' than system tag. Connect adds, Disconnect removes and Close clears, each under SyncLock on
    ''' the dictionary itself.
    ''' </summary>
    Private mOnlineDtmList As IDictionary(Of String, DeviceConnection) = New Generic.Dictionary(Of String, DeviceConnection)

    ''' <summary>
    ''' True only between a successful Open and Close. ConnectRequest and ScanRequest refuse work
    ''' while it is False.
    ''' </summary>
    Private mIsOpened As Boolean = False
    ''' <summary>
    ''' Single-holder lock for the port, created signalled by Open and closed by Close. Connect,
    ''' Disconnect and Send wait at most 3 seconds for it. A successful Send keeps it and the
    ''' matching Receive releases it, while ScanDevice holds it for the whole sweep.
    ''' </summary>
    Private mCommResourceLock As System.Threading.AutoResetEvent

    ''' <summary>
    ''' Set from the port's ErrorReceived thread and cleared at the start of each read, so it
    ''' reports only errors seen during that read.
    ''' </summary>
    Private mCommPortError As Boolean = False

    ''' <summary>
    ''' Time of the last Send or Receive. Send sleeps until the silent gap after this time has
    ''' passed before writing again.
    ''' </summary>
    Private mLastSendOrRecvTime As DateTime = DateTime.Now
    ''' <summary>
    ''' mScaning is raised by ScanDevice itself and lowered after it has reported. mScanStop is
    ''' polled before each probe, so ScanRequest and Close can cut a running scan short.
    ''' </summary>
    Private mScaning As Boolean = False
    Private mScanStop As Boolean = False

    'jigatd 2.0
    Private mTransactionEnable As Boolean = False

    'Channel Statistics
    Private mTransactionCount As UInteger
    ''' <summary>
    ''' Counters for the line-quality check in Receive. Connect resets them, and so does every
    ''' completed block of 100 transactions.
    ''' </summary>
    Private mParityErrorCount As UInteger
    Private mTimeoutErrorCount As UInteger
    Private mLineErrorLevel As Integer
    '0:normal,1:warning,2:error

    'warn low speed DSR 
    Private mDsrSignal As Boolean

#Region "Public method - communication"

    ''' <summary>
    ''' Stores the parent and reads the channel parameter names and values from its Parameter
    ''' object; the port is not touched until Open.
    ''' </summary>
    Sub New(ByVal parent As CommMainImpl)
        mCommMainImpl = parent
        mChannelParameterNameList = mCommMainImpl.Parameter.VariablesList.GetValues(CommMainImpl.ModbusSLName)
        mChannelParameterValueList = mCommMainImpl.Parameter.VariantList
    End Sub

    ''' <summary>
    ''' Returns Nothing for every path and protocol.
    ''' </summary>
    Public Function GetChannelParameters(ByVal parameterPath As String, ByVal protocolId As String) As String Implements Jigfdt.Fdt100.IFdtChannel.GetChannelParameters
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtChannel::GetChannelParameters")

        Dim response As String = Nothing

        Return response
    End Function

    ''' <summary>
    ''' The path is the parent's system tag and mChannelTag joined by a slash.
    ''' </summary>
    Public Function GetChannelPath() As String Implements Jigfdt.Fdt100.IFdtChannel.GetChannelPath
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtChannel::GetChannelPath")
        Return mCommMainImpl.SystemTag & "/" & mChannelTag
    End Function

    ''' <summary>
    ''' Rejects every parameter change by returning False.
    ''' </summary>
    Public Function SetChannelParameters(ByVal parameterPath As String, ByVal protocolId As String, ByVal XmlDocument As String) As Boolean Implements Jigfdt.Fdt100.IFdtChannel.SetChannelParameters
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtChannel::SetChannelParameters")
        Return False
    End Function

    ''' <summary>
    ''' Links a child DTM. It reads the child's FDT parameter document from the container, releases
    ''' the DTM again, and stores a DeviceConnection holding the slave address found under
    ''' BusInformation. A tag that is already linked is only traced.
    ''' </summary>
    Public Sub OnAddChild(ByVal childsystemTag As String) Implements Jigfdt.Fdt100.IFdtChannelSubTopology.OnAddChild
        If mLinkedDtmList.ContainsKey(childsystemTag) Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0,"Already add")
            Exit Sub
        End If

        Dim linkedItem As New DeviceConnection(Me, Me)
        linkedItem.DeviceSystemTag = childsystemTag
        Dim topologyItf As Jigfdt.Fdt100.IFdtTopology = mCommMainImpl.FdtContainer
        ' GetDtmForSystemTag and ReleaseDtmForSystemTag are paired here. The parameter text is
        ' read in between, and all later parsing works on that string only.
        Dim dtmItf As Jigfdt.Fdt100.IDtmParameter = topologyItf.GetDtmForSystemTag(childsystemTag)
        Dim fieldbusFrame As String = dtmItf.GetParameters("FDT")
        Dim ret As Boolean = topologyItf.ReleaseDtmForSystemTag(childsystemTag)

        Dim namespaceList As String(,) = {{"fdt", "FDTDataTypesSchema.xml"}, {"mb", "HITModbusAddressSchema.xml"}, {"", "DTMParameterSchema.xml"}}
        Dim xdrDoc As New XdrXmlDocument(namespaceList, mCommMainImpl.SchemaPath)

        ret = xdrDoc.LoadXmlDoc(fieldbusFrame)
        ' A frame that fails to load throws before anything is added, so the list never holds a
        ' half-built entry.
        If Not ret Then
            Throw New ArgumentException(NameOf(fieldbusFrame))
        End If

        ' This address is what ConnectRequest compares among online connections to detect two
        ' devices at the same slave address.
        Dim slaveAddress As String = xdrDoc.GetAttributeValue("//BusInformation/SlaveAddress/@slaveAddress")
        linkedItem.SlaveAddress = slaveAddress

        mLinkedDtmList.Add(childsystemTag, linkedItem)
    End Sub

    ''' <summary>
    ''' Online state is not checked here; ValidateRemoveChild is the step that refuses removal of an
    ''' online child.
    ''' </summary>
    Public Sub OnRemoveChild(ByVal childsystemTag As String) Implements Jigfdt.Fdt100.IFdtChannelSubTopology.OnRemoveChild
        If Not mLinkedDtmList.ContainsKey(childsystemTag) Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0,"Nothing a child concern with the systemTag")
            Exit Sub
        End If
        mLinkedDtmList.Remove(childsystemTag)
    End Sub

    ''' <summary>
    ''' The scan runs on ThreadManager and its result arrives through OnScanResponse. A request
    ''' while a scan runs stops that scan, which still reports what it found. False is returned
    ''' only when the port is not open.
    ''' </summary>
    Public Function ScanRequest(ByVal invokeId As String) As Boolean Implements Jigfdt.Fdt100.IFdtChannelSubTopology.ScanRequest
        If mScaning Then
            mScanStop = True
            Return True
        End If

        If Not mIsOpened Then
            Dim itf As Jigfdt.Fdt100.IDtmEvents = mCommMainImpl.FdtContainer
            itf.OnErrorMessage(mCommMainImpl.SystemTag, "Now offline, unable scanning")

            Return False
        End If

        ' ScanDevice matches the StrategyDelegate shape (invokeId, argument). The invokeId it
        ' receives is the one it passes to OnScanResponse.
        Dim newTask As New SingleTask("Category:Scan")
        newTask.Argument = Me
        newTask.StrategyDelegate = AddressOf ScanDevice

        mCommMainImpl.ThreadManager.Start(invokeId, newTask)

        Return True
    End Function

    Public Function ValidateAddChild(ByVal childsystemTag As String) As Boolean Implements Jigfdt.Fdt100.IFdtChannelSubTopology.ValidateAddChild
        ' Once 32 DTMs are linked, the next add is refused and the user is told through
        ' OnErrorMessage.
        If mLinkedDtmList.Count >= 32 Then
            Dim itf As Jigfdt.Fdt100.IDtmEvents = mCommMainImpl.FdtContainer
            itf.OnErrorMessage(mCommMainImpl.SystemTag, My.Resources.Resources.AddingDtmIsLimitted)
            SharedResource.TraceEvent(TraceEventType.Warning, 0,"Count over of linked dtm ")

            Return False
        Else
            Return True
        End If
    End Function

    Public Function ValidateRemoveChild(ByVal childsystemTag As String) As Boolean Implements Jigfdt.Fdt100.IFdtChannelSubTopology.ValidateRemoveChild
        ' Removal is refused for unknown tags and for children whose communication reference is in
        ' the online list. A Nothing reference counts as offline, so such a child may be removed.
        If Not mLinkedDtmList.ContainsKey(childsystemTag) Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0,"No dtm with the systemTag, not remove")

            Return False
        End If
        Dim selfItem As DeviceConnection = mLinkedDtmList(childsystemTag)
        Dim communicationReference As String = selfItem.CommunicationReference
        If communicationReference IsNot Nothing AndAlso mOnlineDtmList.ContainsKey(communicationReference) Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0,"Now online, no removable")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Aborts the connection named by the frame's communicationReference, but only when the first
    ''' child of FDT is an Abort element. Unknown references are ignored without a trace.
    ''' </summary>
    Public Sub Abort(ByVal fieldbusFrame As String) Implements Jigfdt.Fdt100.IFdtCommunication.Abort
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtCommunication::Abort")

        Dim namespaceList As String(,) = {{"fdt", "FDTDataTypesSchema.xml"}, {"mb", "FDTModbusAddressSchema.xml"}, {"", "FDTModbusCommunicationSchema.xml"}}
        Dim xmlDoc As New XdrXmlDocument(namespaceList, mCommMainImpl.SchemaPath)

        Dim ret As Boolean = xmlDoc.LoadXmlDoc(fieldbusFrame)
        If Not ret Then
            Throw New ArgumentException(NameOf(fieldbusFrame))
        End If

        Dim tagName As String = xmlDoc.GetXmlChildTagName("//FDT")
        ' The XPath takes the first communicationReference attribute found anywhere in the frame.
        Dim communicationReference As String = xmlDoc.GetAttributeValue("//@communicationReference")

        If mOnlineDtmList.ContainsKey(communicationReference) Then
            If tagName <> "Abort" Then
                Exit Sub
            End If
            mOnlineDtmList(communicationReference).Abort()
        End If
    End Sub

    ''' <summary>
    ''' Checks the request synchronously. It returns False for a wrong protocol, a closed port, an
    ''' unknown system tag, or a slave address already used by an online connection. Otherwise it
    ''' stores the callback on the DeviceConnection and queues its Connect on ThreadManager,
    ''' returning True before that task runs.
    ''' </summary>
    Public Function ConnectRequest(ByVal callBack As Jigfdt.Fdt100.IFdtCommunicationEvents, ByVal invokeId As String, ByVal protocolId As String, ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.ConnectRequest
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtCommunication::ConnectRequest")

        If callBack Is Nothing Then
            Throw New ArgumentNullException(NameOf(callBack))
        End If

        ' Protocol ids are compared after lower-casing the argument, so a match needs ModbusSLUuid
        ' to be lower case.
        If protocolId.ToLowerInvariant <> CommMainImpl.ModbusSLUuid Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0,"Protocol unmatch")
            Return False
        End If
        If Not mIsOpened Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0,"Now offline, we can not have connection")
            Return False
        End If

        Dim namespaceList As String(,) = {{"fdt", "FDTDataTypesSchema.xml"}, {"fdtparam", "DTMParameterSchema.xml"}, {"mb", "FDTModbusAddressSchema.xml"}, {"", "FDTModbusCommunicationSchema.xml"}}
        Dim xmlDoc As New XdrXmlDocument(namespaceList, mCommMainImpl.SchemaPath)

        Dim ret As Boolean = xmlDoc.LoadXmlDoc(fieldbusFrame)
        If Not ret Then
            Throw New ArgumentException(NameOf(fieldbusFrame))
        End If

        ' The system tag selects the linked DeviceConnection, so a tag that was not linked through
        ' OnAddChild fails the request.
        Dim systemTag As String = xmlDoc.GetAttributeValue("//ConnectRequest/@fdt:systemTag")
        Dim slaveAddressValue As String = xmlDoc.GetAttributeValue("//ConnectRequest/mb:ModbusSerial/@slaveAddress")
        If slaveAddressValue Is Nothing OrElse slaveAddressValue.Length = 0 Then
            Throw New ArgumentException("fieldbusFrame.slaveAddress")
        End If
        Dim devAddress As String = slaveAddressValue

        Dim selfItem As DeviceConnection
        If mLinkedDtmList.ContainsKey(systemTag) Then
            selfItem = mLinkedDtmList(systemTag)
        Else
            SharedResource.TraceEvent(TraceEventType.Warning, 0,"The systemTag may contains with any mistake")
            Return False
        End If
        ' Two online connections cannot share a slave address on this line. For example, if a DTM
        ' at address 5 is online, a second connect for address 5 is refused with the
        ' ConflictSlaveAddress message.
        SyncLock mOnlineDtmList
            For Each element As DeviceConnection In mOnlineDtmList.Values
                If element.SlaveAddress = devAddress Then
                    Dim itf As Jigfdt.Fdt100.IDtmEvents = mCommMainImpl.FdtContainer
                    itf.OnErrorMessage(mCommMainImpl.SystemTag, My.Resources.Resources.ConflictSlaveAddress)
                    SharedResource.TraceEvent(TraceEventType.Warning,0,"The address is conflicted")
                    Return False
                End If
            Next
        End SyncLock


        ' The callback and address are written before the task starts, so the connect task sees
        ' this request's values. The address from the frame replaces the one read in OnAddChild.
        selfItem.FdtCommunicationEvents = callBack
        selfItem.SlaveAddress = devAddress

        Dim newTask As New SingleTask("Category:Connect")
        newTask.Argument = Nothing
        newTask.CallbackDelegate = Nothing
        newTask.StrategyDelegate = AddressOf selfItem.Connect

        mCommMainImpl.ThreadManager.Start(invokeId, newTask)
        ret = True
        Return ret
    End Function

    ''' <summary>
    ''' Queues Disconnect for an online connection. An unknown or already disconnected reference
    ''' returns False without queuing anything.
    ''' </summary>
    Function DisconnectRequest(ByVal invokeId As String, ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.DisconnectRequest

        SharedResource.TraceEvent(TraceEventType.Information, 0,"IFdtCommunication::DisconnectRequest")

        Dim namespaceList As String(,) = {{"fdt", "FDTDataTypesSchema.xml"}, {"fdtparam", "DTMParameterSchema.xml"}, {"mb", "FDTModbusAddressSchema.xml"}, {"", "FDTModbusCommunicationSchema.xml"}}
        Dim xmlDoc As New XdrXmlDocument(namespaceList, mCommMainImpl.SchemaPath)

        Dim ret As Boolean = xmlDoc.LoadXmlDoc(fieldbusFrame)
        If Not ret Then
            Throw New ArgumentException(NameOf(fieldbusFrame))
        End If

        Dim communicationReference As String = xmlDoc.GetAttributeValue("//DisconnectRequest/@communicationReference")

        If Not mOnlineDtmList.ContainsKey(communicationReference) Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0,"Now offline, disconnect is not necesary")
            SharedResource.TraceEvent(TraceEventType.Verbose, 0,"The communicationReference is " + vbCr + communicationReference)
            Return False
        End If
        Dim selfItem As DeviceConnection = mOnlineDtmList(communicationReference)

        Dim newTask As New SingleTask("Category:Disconnect")
        newTask.Argument = Nothing
        newTask.StrategyDelegate = AddressOf selfItem.Disconnect
        mCommMainImpl.ThreadManager.Start(invokeId, newTask)

        ret = True
        Return ret
    End Function

    ''' <summary>
    ''' Builds a reply with a single bus category from the template.
    ''' </summary>
    Function GetSupportedProtocols() As String Implements Jigfdt.Fdt100.IFdtCommunication.GetSupportedProtocols
        SharedResource.TraceEvent(TraceEventType.Information, 0,"IFdtCommunication::GetSupportedProtocols")
        Dim response As String = cSupportedProtocolResponse.Replace("@protocolId@", CommMainImpl.ModbusSLUuid)
        response = response.Replace("@protocolName@", CommMainImpl.ModbusSLName)
        Return response
    End Function

    ''' <summary>
    ''' Sequence calls are not supported here; SequenceBegin, SequenceEnd and SequenceStart each
    ''' return False.
    ''' </summary>
    Function SequenceBegin(ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.SequenceBegin
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtCommunication::SequenceBegin")

        Return False
    End Function

    Function SequenceEnd(ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.SequenceEnd
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtCommunication::SequenceEnd")
        Return False
    End Function

    Function SequenceStart(ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.SequenceStart
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtCommunication::SequenceStart")
        Return False
    End Function

    ''' <summary>
    ''' Parses the frame with regular expressions rather than an XML load, builds the Modbus PDU for
    ''' the request type, and queues the owning DeviceConnection's Transaction with it. It returns
    ''' False for unsupported requests, for an offline reference and when more than 160 tasks are
    ''' queued; malformed frames throw ArgumentException.
    ''' </summary>
    Public Function TransactionRequest(ByVal invokeId As String, ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.TransactionRequest
        ' TimeOfDay ticks turned into a TimeSpan give the wall-clock time of day for the trace
        ' line.
        Dim t As New TimeSpan(DateTime.Now.TimeOfDay.Ticks)
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtCommunication::TransactionRequest at " + t.ToString)

        If String.IsNullOrEmpty(invokeId) Then
            SharedResource.TraceEvent(TraceEventType.[Error],0,invokeId)
            Throw New ArgumentException(NameOf(invokeId))
        End If

        ' Group 1 is the first element name after the FDT start tag, and group 2 is the
        ' communicationReference value made of hex digits and dashes. For example, <FDT
        ' ...><ReadCoilsReq communicationReference="a1-b2" .../> yields ReadCoilsReq and a1-b2.
        Dim pattern As String = "<FDT[^>]*>[^<]*<(\w+)(?:\s*|.*)*communicationReference\s*=\s*""([0-9a-fA-F-]+)"""
        Dim reg As New Regex(pattern)
        Dim frameMatch As Match = reg.Match(fieldbusFrame)
        If Not frameMatch.Success Then
            SharedResource.TraceEvent(TraceEventType.[Error],0,fieldbusFrame)
            Throw New ArgumentException(NameOf(fieldbusFrame))
        End If
        Dim tagName As String = frameMatch.Groups(1).Value
        Dim communicationReference As String = frameMatch.Groups(2).Value

        ' ObjectCount is set in every case and read back in MakeCommResponse; for ReadCoils it is
        ' the requested coil count used to trim the reply bits.
        Dim pdu As New PduData()
        Select Case tagName
            Case "ReadCoilsReq"
                ' The {2} repetition over two alternatives accepts startAddress and quantity in
                ' either order. Zero is rejected for both, because frame addresses are one-based.
                pattern = "<ReadCoilsReq\s(?:[^>]*startAddress\s*=\s*""(\d+)""|[^>]*quantity\s*=\s*""(\d+)""){2}"
                Dim regCoil As New Regex(pattern)
                Dim matchCoil As Match = regCoil.Match(fieldbusFrame)
                If Not matchCoil.Success OrElse matchCoil.Groups(1).Value = "0" OrElse matchCoil.Groups(2).Value = "0" Then
                    Throw New ArgumentException("fieldbusFrame.ReadCoilsReq")
                End If
                ' Frame addresses are one-based and the PDU is zero-based. startAddress="1"
                ' quantity="10" gives function 0x01, start 0, quantity 10 and ObjectCount 10.
                ' UInt16.Parse throws for values above 65535.
                Dim startVal As UInt16 = UInt16.Parse(matchCoil.Groups(1).Value) - 1
                pdu += CByte(&H1)
                pdu += startVal
                pdu += UInt16.Parse(matchCoil.Groups(2).Value)
                pdu.ObjectCount = UInt16.Parse(matchCoil.Groups(2).Value)


            Case "ReadHoldingRegistersReq"
                ' Same one-based to zero-based handling as ReadCoils, with function 0x03;
                ' ObjectCount holds the register quantity.
                pattern = "ReadHoldingRegistersReq\s(?:[^>]*startAddress\s*=\s*""(\d+)""|[^>]*quantity\s*=\s*""(\d+)""){2}"
                Dim regRegister As New Regex(pattern)
                Dim matchRegister As Match = regRegister.Match(fieldbusFrame)
                If Not matchRegister.Success OrElse matchRegister.Groups(1).Value = "0" OrElse matchRegister.Groups(2).Value = "0" Then
                    Throw New ArgumentException("fieldbusFrame.ReadHoldingRegistersReq")
                End If

                Dim addrVal As UInt16 = UInt16.Parse(matchRegister.Groups(1).Value) - 1
                pdu += CByte(&H3)
                pdu += addrVal
                pdu += UInt16.Parse(matchRegister.Groups(2).Value)
                pdu.ObjectCount = UInt16.Parse(matchRegister.Groups(2).Value)


            Case "WriteSingleCoilReq"
                pattern = "WriteSingleCoilReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*singleCoilValue\s*=\s*""(\d+)""){2}"
                Dim regCoil As New Regex(pattern)
                Dim matchCoil As Match = regCoil.Match(fieldbusFrame)
                ' singleCoilValue may be "0". Only its first character is passed to pdu, so "1"
                ' and "10" give the same PDU.
                If Not matchCoil.Success OrElse matchCoil.Groups(1).Value = "0" OrElse (String.IsNullOrEmpty(matchCoil.Groups(2).Value)) Then
                    Throw New ArgumentException("fieldbusFrame.WriteSingleCoilReq")
                End If
                Dim addrVal As UInt16 = UInt16.Parse(matchCoil.Groups(1).Value) - 1
                pdu += CByte(&H5)
                pdu += addrVal
                pdu += matchCoil.Groups(2).Value.Chars(0)
                pdu.ObjectCount = 0


            Case "WriteSingleRegisterReq"
                pattern = "WriteSingleRegisterReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*singleRegister\s*=\s*""(\w+)""){2}"
                Dim regRegister As New Regex(pattern)
                Dim matchRegister As Match = regRegister.Match(fieldbusFrame)
                ' The register value is taken as text whose length must be a multiple of 4, four
                ' characters per 16-bit register. "00FF" passes and "FF" is rejected.
                If Not matchRegister.Success OrElse matchRegister.Groups(1).Value = "0" OrElse String.IsNullOrEmpty(matchRegister.Groups(2).Value) OrElse matchRegister.Groups(2).Value.Length Mod 4 <> 0 Then
                    Throw New ArgumentException("fieldbusFrame.WriteSingleRegisterReq")
                End If
                Dim addrVal As UInt16 = UInt16.Parse(matchRegister.Groups(1).Value) - 1
                pdu += CByte(&H6)
                pdu += addrVal
                pdu += matchRegister.Groups(2).Value
                pdu.ObjectCount = 0


            Case "DiagnosticsReq"
                ' The lookahead requires diagnosticsSubFct, while diagnosticsData is optional. A
                ' missing data group yields an empty string of length 0, which passes the
                ' even-length check.
                pattern = "DiagnosticsReq\s(?=[^>]*diagnosticsSubFct\s*=\s*""(\w+)"")(?:[^>]*diagnosticsData\s*=\s*""(\w+)"")?"
                Dim regDiagnostic As New Regex(pattern)
                Dim matchDiagnostic As Match = regDiagnostic.Match(fieldbusFrame)
                If Not matchDiagnostic.Success OrElse matchDiagnostic.Groups(2).Value.Length Mod 2 <> 0 Then
                    Throw New ArgumentException("fieldbusFrame.DiagnosticsReq")
                End If
                pdu += CByte(&H8)
                ' The sub-function is read as hex, so "000A" becomes 10. The data text is passed
                ' to pdu as is, and ObjectCount is its byte count, so "1234" gives 2.
                pdu += Convert.ToUInt16(matchDiagnostic.Groups(1).Value, 16)
                pdu += matchDiagnostic.Groups(2).Value
                pdu.ObjectCount = CInt(matchDiagnostic.Groups(2).Value.Length / 2)


            Case "WriteMultipleCoilsReq"
                ' multipleCoilValues is a digit string with one character per coil, in output
                ' order.
                pattern = "WriteMultipleCoilsReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*multipleCoilValues\s*=\s*""(\d+)""){2}"
                Dim regCoil As New Regex(pattern)
                Dim matchCoil As Match = regCoil.Match(fieldbusFrame)
                If Not matchCoil.Success OrElse matchCoil.Groups(1).Value = "0" OrElse String.IsNullOrEmpty(matchCoil.Groups(2).Value) Then
                    Throw New ArgumentException("fieldbusFrame.WriteMultipleCoilsReq")
                End If
                Dim addrVal As UInt16 = UInt16.Parse(matchCoil.Groups(1).Value) - 1
                pdu += CByte(&HF)
                pdu += addrVal
                ' The quantity is the string length, and the byte count rounds up to whole bytes.
                ' "1011001011" gives quantity 10 and byte count (10+7)\8 = 2, and the characters
                ' themselves follow those two fields.
                pdu += CType(matchCoil.Groups(2).Value.Length, UInt16)
                pdu += CType((matchCoil.Groups(2).Value.Length + 7) \ 8, Byte)

                Dim coilByteChars As Char() = matchCoil.Groups(2).Value.ToCharArray
                pdu += coilByteChars
                pdu.ObjectCount = 0


            Case "WriteMultipleRegistersReq"
                pattern = "WriteMultipleRegistersReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*registerValues\s*=\s*""(\w+)""){2}"
                Dim regRegister As New Regex(pattern)
                Dim matchRegister As Match = regRegister.Match(fieldbusFrame)
                If Not matchRegister.Success OrElse matchRegister.Groups(1).Value = "0" OrElse String.IsNullOrEmpty(matchRegister.Groups(2).Value) OrElse matchRegister.Groups(2).Value.Length Mod 4 <> 0 Then
                    Throw New ArgumentException("fieldbusFrame.WriteMultipleRegistersReq")
                End If

                Dim addrVal As UInt16 = UInt16.Parse(matchRegister.Groups(1).Value) - 1
                pdu += CByte(&H10)
                pdu += addrVal
                ' registerValues holds four characters per register. "000A00FF" gives quantity 8\4
                ' = 2 and byte count 8\2 = 4.
                pdu += CType(matchRegister.Groups(2).Value.Length \ 4, UInt16)
                pdu += CType(matchRegister.Groups(2).Value.Length \ 2, Byte)
                pdu += matchRegister.Groups(2).Value
                pdu.ObjectCount = 0

            Case "ReadDeviceIdentificationReq"
                ' readDeviceIdCode is read as decimal but objectId as hex, so objectId="10" means
                ' 0x10. Byte.Parse throws for values that do not fit a byte.
                pattern = "ReadDeviceIdentificationReq\s(?:[^>]*readDeviceIdCode\s*=\s*""(\w+)""|[^>]*objectId\s*=\s*""(\w+)""){2}"
                Dim regReadDevId As New Regex(pattern)
                Dim matchReadDevId As Match = regReadDevId.Match(fieldbusFrame)
                If Not matchReadDevId.Success Then
                    Throw New ArgumentException("fieldbusFrame.ReadDeviceIdentificationReq")
                End If

                ' 0x2B followed by MEI type 0x0E is the Modbus encapsulated Read Device
                ' Identification request.
                pdu += CByte(&H2B)
                pdu += CByte(&HE)
                pdu += Byte.Parse(matchReadDevId.Groups(1).Value, Globalization.NumberStyles.Integer)
                pdu += Byte.Parse(matchReadDevId.Groups(2).Value, Globalization.NumberStyles.AllowHexSpecifier)
                pdu.ObjectCount = 0

            Case Else
                SharedResource.TraceEvent(TraceEventType.Warning, 0,"No supported.")
                Return False
        End Select

        ' The online check comes after parsing, so a malformed frame throws even when its
        ' reference is not connected.
        If Not mOnlineDtmList.ContainsKey(communicationReference) Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0,"No connected")
            SharedResource.TraceEvent(TraceEventType.Verbose, 0,"The communicationReference is " + vbCr + communicationReference)
            Return False
        End If
        Dim selfItem As DeviceConnection = mOnlineDtmList(communicationReference)

        Dim newTask As New SingleTask(communicationReference)
        newTask.Argument = pdu
        newTask.StrategyDelegate = AddressOf selfItem.Transaction
        ' When ThreadManager.QueueCount exceeds 160, the request is refused with False instead of
        ' being queued.
        If mCommMainImpl.ThreadManager.QueueCount > 160 Then
            Return False
        End If
        mCommMainImpl.ThreadManager.Start(invokeId, newTask)

        Return True

    End Function

#End Region

#Region "FunctionBlock Data"

    ''' <summary>
    ''' Returns an empty FDT document in the fail-safe schema for every system tag.
    ''' </summary>
    Public Function GetFBInstanceData(ByVal systemTag As String) As String Implements Jigfdt.Fdt100.IFdtFunctionBlockData.GetFBInstanceData
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtFunctionBlockData::GetFBInstanceData")
        Dim response As String = "<?xml version=""1.0"" encoding=""utf-16"" ?><FDT xmlns=""x-schema:FDTFailSafeDataSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""/>"
        Return response
    End Function

    Public Function SelectFBInstance(ByVal systemTag As String) As Boolean Implements Jigfdt.Fdt100.IFdtFunctionBlockData.SelectFBInstance
        SharedResource.TraceEvent(TraceEventType.Information,0,"IFdtFunctionBlockData::SelectFBInstance")
        Return False
    End Function

#End Region

    ''' <summary>
    ''' The properties below expose this channel's fields inside the assembly. LinkedDtmList and
    ''' OnlineDtmList return the dictionaries themselves, so a caller that changes them changes this
    ''' channel's lists.
    ''' </summary>
    Friend Property ChannelName As String
        Get
            Return mChannelTag
        End Get
        Set(value As String)
            mChannelTag = value
        End Set
    End Property

    Friend ReadOnly Property ChannelParameterNameList As String()
        Get
            Return mChannelParameterNameList
        End Get
    End Property

    Friend ReadOnly Property ChannelParameterValueList As IDictionary(Of String, DeviceSchema.Fdt_Variant)
        Get
            Return mChannelParameterValueList
        End Get
    End Property

    Friend ReadOnly Property LinkedDtmList As IDictionary(Of String, DeviceConnection) Implements IChannel.LinkedDtmList
        Get
            Return mLinkedDtmList
        End Get
    End Property

    Friend ReadOnly Property OnlineDtmList As IDictionary(Of String, DeviceConnection)
        Get
            Return mOnlineDtmList
        End Get
    End Property

    ''' <summary>
    ''' Constant protocol id, the same value that ConnectRequest compares against.
    ''' </summary>
    Friend ReadOnly Property ProtocolId As String Implements IChannel.ProtocolId
        Get
            Return CommMainImpl.ModbusSLUuid
        End Get
    End Property

    Friend ReadOnly Property ProtocolName As String
        Get
            Return CommMainImpl.ModbusSLName
        End Get
    End Property
#Region "comPort status"

    ''' <summary>
    ''' Event handler to say if the error Parity occurs
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>This event is excute on a thread created automatically by the System.IO.Ports.SerialPort and not the GUI thread.</remarks>
    Public Sub SerialPort_ErrorReceived(sender As Object, e As SerialErrorReceivedEventArgs)
        SharedResource.TraceEvent(TraceEventType.Verbose, 0,e.EventType.ToString)
        ' Only sets the flag. Receive and ReceiveForScan check it after their read loop and turn
        ' the read into an error.
        mCommPortError = True
    End Sub

    ''' <summary>
    ''' Event handler to say if the DSR signal is None
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>
    ''' On a moment of connecting, the DSR signal is always None. 
    ''' This event is excute on a thread created automatically by the System.IO.Ports.SerialPort and not the GUI thread.
    ''' </remarks>
    Public Sub SerialPort_PinChanged(sender As Object, e As SerialPinChangedEventArgs)
        ' DsrHolding can throw once the port is closed; that case counts as DSR low.
        Dim newSignal As Boolean = False
        Try
            newSignal = mSerialPort.DsrHolding
        Catch ex As Exception
            newSignal = False
        End Try
        ' Acts only on a high-to-low edge. The parent status becomes "warning", and the port is
        ' closed and disposed while the resource lock is held, waiting without a timeout, so no
        ' Send or Receive is in the middle of a transfer.
        If mDsrSignal AndAlso newSignal = False Then
            mCommMainImpl.DeviceStatus = "warning"
            ' The lock is copied to a local, so Close setting the field to Nothing meanwhile does
            ' not change which event gets released.
            Dim resourceLock As System.Threading.AutoResetEvent = mCommResourceLock
            Dim locked As Boolean = False
            Try
                If resourceLock IsNot Nothing Then
                    locked = resourceLock.WaitOne()
                End If
                mSerialPort.Close()
                mSerialPort.Dispose()
            Catch ex As Exception
                SharedResource.TraceEvent(TraceEventType.Error,0,ex.Message + vbCr + ex.StackTrace)
            End Try
            ' With the port set to Nothing, the next Send or Receive throws UnplugedException.
            mSerialPort = Nothing
            If locked Then
                Try
                    ' Close may already have closed the event; the ObjectDisposedException from
                    ' Set is only traced.
                    resourceLock.Set()
                Catch ex As ObjectDisposedException
                    SharedResource.TraceEvent(TraceEventType.Error,0,ex.Message + vbCr + ex.StackTrace)
                End Try
            End If
        End If

        mDsrSignal = newSignal
    End Sub

#End Region

#Region "IChanel"
    Friend Sub Init() Implements IChannel.Init
    End Sub

    ''' <summary>
    ''' Creates and opens the port from the channel parameters. On any failure the user gets the
    ''' message, the port is disposed and False is returned. The resource lock is created in either
    ''' case.
    ''' </summary>
    Friend Function Open() As Boolean Implements IChannel.Open
        Dim ret As Boolean = True
        Try

            ' Create a new SerialPort object with default settings.
            mSerialPort = New SerialPort()

            ' Allow the user to set the appropriate properties.
            mSerialPort.PortName = CStr(mChannelParameterValueList.Item("PortName").ToValue)
            mSerialPort.BaudRate = CInt(mChannelParameterValueList.Item("Baudrate").ToValue)
            mSerialPort.DataBits = CInt(mChannelParameterValueList.Item("DataLength").ToValue)
            ' Parity and StopBit are enumerator parameters, and their entry index is assigned
            ' directly as the Parity and StopBits enum value. The enumerator entries must
            ' therefore be in the same order as those enums.
            Dim val1 As UInteger = DirectCast(mChannelParameterValueList.Item("Parity").GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable).Variable.EnumeratorEntry.index
            mSerialPort.Parity = CInt(val1)
            Dim val2 As UInteger = DirectCast(mChannelParameterValueList.Item("StopBit").GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable).Variable.EnumeratorEntry.index
            mSerialPort.StopBits = CInt(val2)
            mSerialPort.Handshake = Handshake.None
            ' These 500 ms values are replaced per transfer: Send sets WriteTimeout from the frame
            ' length, and Receive sets ReadTimeout from ResponseTimeout.
            mSerialPort.ReadTimeout = 500
            mSerialPort.WriteTimeout = 500

            AddHandler mSerialPort.ErrorReceived, AddressOf SerialPort_ErrorReceived
            AddHandler mSerialPort.PinChanged, AddressOf SerialPort_PinChanged

            mSerialPort.Open()

            'after open to read the DSR status at the begining
            mSerialPort.DtrEnable = True
            mSerialPort.RtsEnable = True

            mIsOpened = True
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error,0,ex.Message + vbCr + ex.StackTrace)
            Dim itf As Jigfdt.Fdt100.IDtmEvents = mCommMainImpl.FdtContainer
            itf.OnErrorMessage(mCommMainImpl.SystemTag, ex.Message)

            SharedResource.TraceEvent(TraceEventType.Error,0,ex.Message + vbCr + ex.StackTrace)

            If mSerialPort IsNot Nothing Then
                Try
                    mSerialPort.Dispose()
                Catch ex1 As Exception
                    SharedResource.TraceEvent(TraceEventType.Error, 0, ex1.Message + vbCr + ex1.StackTrace)
                End Try
                mSerialPort = Nothing
            End If

            ret = False
        End Try

        ' Created signalled, so the first WaitOne succeeds at once. Each Open replaces the
        ' previous event object.
        mCommResourceLock = New System.Threading.AutoResetEvent(True)

        Return ret
    End Function

    ''' <summary>
    ''' Stops any scan, closes the lock, empties the online list and closes the port, returning True
    ''' in every case.
    ''' </summary>
    Friend Function Close() As Boolean Implements IChannel.Close

        mScanStop = True
        Dim ts As TimeSpan
        Dim startWait As DateTime = DateTime.Now
        ts = TimeSpan.Zero
        ' Waits at most 3 seconds for ScanDevice to lower mScaning, pumping window messages so a
        ' UI-thread caller stays responsive. After that, Close proceeds even if the scan is still
        ' running.
        While ts.TotalMilliseconds < 3000 AndAlso mScaning
            ts = DateTime.Now.Subtract(startWait)
            Windows.Forms.Application.DoEvents()
        End While

        ' mCommResourceLock stays Nothing from here until the next Open.
        If mCommResourceLock IsNot Nothing Then
            mCommResourceLock.Close()
            mCommResourceLock = Nothing
        End If

        SyncLock mOnlineDtmList
            mOnlineDtmList.Clear()
        End SyncLock

        mIsOpened = False

        If Not mSerialPort Is Nothing Then
            Try
                ' The handlers are detached before Close, so later port events no longer reach
                ' this channel.
                RemoveHandler mSerialPort.ErrorReceived,AddressOf SerialPort_ErrorReceived
                RemoveHandler mSerialPort.PinChanged, AddressOf SerialPort_PinChanged

                mSerialPort.Close()
                mSerialPort.Dispose()
            Catch ex As Exception
                SharedResource.TraceEvent(TraceEventType.Error,0,ex.Message + vbCr + ex.StackTrace)
            End Try
            mSerialPort = Nothing
        End If

        Return True
    End Function

    ''' <summary>
    ''' Marks a connection online. The statistics restart, and under the resource lock the
    ''' connection is added to the online list by communication reference. If the lock is not free
    ''' within 3 seconds, for example during a scan or between a Send and its Receive, a
    ''' TimeOutError reply is returned with False.
    ''' </summary>
    Friend Function Connect(conn As DeviceConnection, ByRef response As String) As Boolean Implements IChannel.Connect
        Dim ret As Boolean = False
        Dim ret1 As Boolean
    
        'somebody may attempt to send before we test or inquiry.

        mTransactionCount = 0UI
        mParityErrorCount = 0UI
        mTimeoutErrorCount = 0UI
        mLineErrorLevel = 0

        ret1 = mCommResourceLock.WaitOne(3000, False)
        If Not ret1 Then
            response = MakeCommErrResponse(conn, CommunicationErrorArgs.TimeOutError)
            Return False
        End If
        Try

            ret = True
            response = cConnectResponse.Replace("@communicationReference@", conn.CommunicationReference)
            SyncLock mOnlineDtmList
                ' A repeated connect for the same reference keeps the first entry.
                If Not mOnlineDtmList.ContainsKey(conn.CommunicationReference) Then
                    mOnlineDtmList.Add(conn.CommunicationReference, conn)
                End If
            End SyncLock
        
        Finally
            mCommResourceLock.Set()
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Mirror of Connect. Under the lock it removes the reference from the online list and returns
    ''' the DisconnectResponse; a reference that was not online is still answered with success.
    ''' </summary>
    Friend Function Disconnect(conn As DeviceConnection, ByRef response As String, resetFlag As Boolean) As Boolean Implements IChannel.Disconnect
        Dim ret1 As Boolean
        Dim ret As Boolean = False

        ret1 = mCommResourceLock.WaitOne(3000, False)
        If Not ret1 Then
            response = MakeCommErrResponse(conn, CommunicationErrorArgs.TimeOutError)
            Return False
        End If
        Try

            ret = True
            response = cDisconnectResponse.Replace("@communicationReference@", conn.CommunicationReference)
            SyncLock mOnlineDtmList
                If mOnlineDtmList.ContainsKey(conn.CommunicationReference) Then
                    mOnlineDtmList.Remove(conn.CommunicationReference)
                End If
            End SyncLock
        Finally
            mCommResourceLock.Set()
        End Try

        Return ret
    End Function

    ''' <summary>
    ''' Writes one RTU frame. On success the resource lock stays held, so the caller must follow
    ''' with Receive, whose Finally releases it. On a write error the lock is released here and
    ''' False is returned with an InvalidResponse reply. With no port, it releases the lock and
    ''' throws UnplugedException.
    ''' </summary>
    Friend Function Send(conn As DeviceConnection, data As Byte(), ByRef errorResp As String) As Boolean Implements IChannel.Send
        Dim ret As Boolean = False
        Dim ret1 As Boolean

        ret1 = mCommResourceLock.WaitOne(3000, False)
        If Not ret1 Then
            SharedResource.TraceEvent(TraceEventType.[Error],0,"Unable sending, the communication resource is locking.")
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.TimeOutError)
            Return False
        End If
        If mSerialPort Is Nothing Then
            SharedResource.TraceEvent(TraceEventType.Warning,0,"Invalid sending, this serial port is closing.")
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.ConnectionLost)
            mCommResourceLock.Set()
            Throw New UnplugedException("Device removed")
        End If
        Try
            Dim silent As Single = CSng(mChannelParameterValueList.Item("SilentInterval").ToValue)
            ' Silent gap in ms = SilentInterval × 10000 / baud, with a minimum of 2.
            ' SilentInterval 3.5 at 9600 baud gives round(3.65) = 4 ms; at 115200 baud it gives 0,
            ' raised to 2.
            Dim silentValue As Integer = CInt(Math.Round(silent * 10000.0! / mSerialPort.BaudRate))
            If silentValue < 2 Then
                silentValue = 2
            End If
            Dim ts As TimeSpan = DateTime.Now - mLastSendOrRecvTime
            ' Only the part of the gap not yet elapsed since the last transfer is slept. For
            ' example, 1 ms after a reply the wait for a 4 ms gap is 3 ms.
            If ts.TotalMilliseconds < silentValue Then
                Threading.Thread.Sleep(Math.Max(0, silentValue - CInt(ts.TotalMilliseconds)))
            End If

            ' Counted before the write, so a failed write also counts toward the 100 transactions
            ' that Receive evaluates.
            mTransactionCount += 1UI

            ' Stale input is dropped so that the following Receive sees only this request's reply.
            mSerialPort.DiscardInBuffer()
            mSerialPort.DiscardOutBuffer()
            ' The write timeout scales with frame length through CalcWriteTime, plus the shared
            ' extra margin.
            mSerialPort.WriteTimeout = CalcWriteTime(data.Length) + SharedResource.extendSendTimeout
            mSerialPort.Write(data, 0, data.Length)

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Warning,0,ex.Message + vbCr + ex.StackTrace)
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse)
            mCommResourceLock.Set()
            ret = True
        End Try

        ' Stamped after both success and failure, so the next Send waits a full gap after this
        ' one.
        mLastSendOrRecvTime = DateTime.Now
        ' ret marks failure here, so the return value is inverted.
        Return (Not ret)
    End Function

    ''' <summary>
    ''' Reads one reply frame. The first byte may take up to ResponseTimeout ms; after that the read
    ''' timeout drops to the silent gap, so the frame ends at the first pause longer than that gap.
    ''' The resource lock is released in Finally whether the read succeeds or not.
    ''' </summary>
    Friend Function Receive(conn As DeviceConnection, ByRef data As Byte(), ByRef errorResp As String) As Boolean Implements IChannel.Receive

        If mSerialPort Is Nothing Then
            SharedResource.TraceEvent(TraceEventType.Warning,0,"Invalid receiving, this serial port is closing.")
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.ConnectionLost)
            mCommResourceLock.Set()
            Throw New UnplugedException("Device removed")
        End If

        Dim haltByError As Boolean = False
        Try
            mCommPortError = False
            mSerialPort.ReadTimeout = CInt(mChannelParameterValueList.Item("ResponseTimeout").ToValue)

            Dim respData As Byte()
            ' Index range is 0 to 1024. A longer reply throws inside the loop, outside the
            ' TimeoutException catch, and ends as ReceiveFrameInvalid.
            Dim receiveBuff(1024) As Byte

            Dim counter As Integer
            counter = 0
            Dim receiveTimeOut As Boolean = False
            ' The loop ends through a TimeoutException, or through an exception the outer Catch
            ' handles. A timeout after any byte marks the end of the frame; a timeout with no byte
            ' at all is a NoResponse error.
            While Not receiveTimeOut And Not haltByError
                Try
                    receiveBuff(counter) = CByte(mSerialPort.ReadByte())
                    counter = counter + 1
                    Dim silentInterval As Single = CSng(mChannelParameterValueList.Item("SilentInterval").ToValue)
                    ' Inter-byte gap in ms = SilentInterval × 10000 / baud, with a minimum of 1.
                    ' For SilentInterval 3.5 at 9600 baud that is 4 ms.
                    Dim silentValue As Integer = CInt(Math.Round(silentInterval * 10000.0! / mSerialPort.BaudRate))
                    If silentValue < 1 Then
                        silentValue = 1
                    End If
                    mSerialPort.ReadTimeout = silentValue
                    ' BytesToRead is an Integer used as a condition, so any nonzero count reads
                    ' the whole available block in one call.
                    If mSerialPort.BytesToRead Then
                        Dim readCount As Integer = mSerialPort.Read(receiveBuff, counter, mSerialPort.BytesToRead)
                        counter += readCount
                    End If
                Catch timeOutEx As TimeoutException
                    receiveTimeOut = True
                    ' Bytes that arrived together with the timeout are still collected before the
                    ' frame is closed.
                    If mSerialPort.BytesToRead Then
                        Dim readCount As Integer = mSerialPort.Read(receiveBuff, counter, mSerialPort.BytesToRead)
                        counter += readCount
                    End If
                    If counter = 0 Then
                        SharedResource.TraceEvent(TraceEventType.Warning,0,timeOutEx.Message + vbCr + timeOutEx.StackTrace)
                        errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.NoResponse)
                        mTimeoutErrorCount += 1UI
                        haltByError = True
                    End If
                End Try
            End While
            ' A line error reported during the read voids the frame even if bytes arrived, and
            ' counts as a parity error.
            If mCommPortError Then
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse)
                mParityErrorCount += 1UI
                haltByError = True
            End If
            If Not haltByError Then
                ' Copies only the bytes actually received; on error, data is left unchanged.
                ReDim respData(counter - 1)

                Array.Copy(receiveBuff, respData, counter)

                data = respData
            End If

            ' Line quality is judged per 100 transactions. Three timeouts plus two parity errors
            ' out of 100 is 5%, which is level 1; up to 2% is level 0 and above 20% is level 2.
            ' The user is told only when the level changes, and then all counters restart.
            If mTransactionCount >= 100UI Then
                Dim lineStatus As Integer = 0
                Dim errorPercent As Single = CSng(CDbl(mParityErrorCount + mTimeoutErrorCount) / CDbl(mTransactionCount) * 100.0)
                If errorPercent <= 2.0 Then
                    lineStatus = 0
                ElseIf errorPercent <= 20.0 Then
                    lineStatus = 1
                Else
                    lineStatus = 2
                End If
                If mLineErrorLevel <> lineStatus Then
                    mLineErrorLevel = lineStatus
                    Dim message As String = String.Format(My.Resources.Resources.CommunicationEnvironmentError, mTimeoutErrorCount, mParityErrorCount, mTransactionCount)
                    Dim itf As Jigfdt.Fdt100.IDtmEvents = mCommMainImpl.FdtContainer
                    itf.OnErrorMessage(mCommMainImpl.SystemTag, message)
                End If
                mTransactionCount = 0UI
                mParityErrorCount = 0UI
                mTimeoutErrorCount = 0UI
            End If

        Catch ex As Exception
            ' Any other exception, such as the port failing during the read, becomes
            ' ReceiveFrameInvalid.
            SharedResource.TraceEvent(TraceEventType.Error,0,ex.Message + vbCr + ex.StackTrace)
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.ReceiveFrameInvalid)
            haltByError = True
        Finally
            mCommResourceLock.Set()
        End Try
        mLastSendOrRecvTime = DateTime.Now
        Return (Not haltByError)
    End Function

    Friend Function SendPrivate(ByVal conn As DeviceConnection, type As Integer, data As Object, ByRef errorResp As String) As Boolean Implements IChannel.SendPrivate

    End Function
    Friend Function ReceivePrivate(conn As DeviceConnection, size As UInteger, ByRef data As Byte(), ByRef errorResp As String) As Boolean Implements IChannel.ReceivePrivate

    End Function

    Friend Function ReceivePrivateForBackground(conn As DeviceConnection, size As UInteger, ByRef data As Byte(), ByRef errorResp As String) As Boolean Implements IChannel.ReceivePrivateForBackground

    End Function

    ''' <summary>
    ''' Scan variant of Receive. It waits 100 ms for the first byte, then treats a pause of 350000 /
    ''' baud ms as the end of the frame, which is 36 ms at 9600 baud. The local receiveResponse
    ''' marks failure, so True is returned only when at least one byte arrived and no line error was
    ''' reported.
    ''' </summary>
    Private Function ReceiveForScan(ByRef data As Byte()) As Boolean
        Dim receiveTimeOut As Boolean
        Dim receiveResponse As Boolean
        Dim counter As Integer
        Dim respData As Byte()
        ' 256 bytes. A longer reply throws and is caught as a failed read, keeping the bytes
        ' already stored.
        Dim receiveBuff(255) As Byte

        counter = 0
        receiveTimeOut = False
        receiveResponse = False
        ' Cleared so that only errors raised during this read count.
        mCommPortError = False
        Try
            mSerialPort.ReadTimeout = 100
            While Not receiveTimeOut And Not receiveResponse
                Try
                    receiveBuff(counter) = CByte(mSerialPort.ReadByte())
                    counter = counter + 1
                    Dim silentValue As Integer = CInt(Math.Round(350000.0 / mSerialPort.BaudRate))
                    If silentValue < 1 Then
                        silentValue = 1
                    End If
                    mSerialPort.ReadTimeout = silentValue
                    If mSerialPort.BytesToRead Then
                        Dim readCount As Integer = mSerialPort.Read(receiveBuff, counter, mSerialPort.BytesToRead)
                        counter += readCount
                    End If
                Catch endOfMessageEx As TimeoutException
                    receiveTimeOut = True
                    If counter = 0 Then
                        receiveResponse = True
                    End If
                End Try
            End While

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error,0,ex.Message + vbCr + ex.StackTrace)
            receiveResponse = True
        End Try
        If mCommPortError Then
            receiveResponse = True
        End If

        ' With counter at 0, this becomes ReDim respData(-1), an empty array.
        ReDim respData(counter - 1)
        Array.Copy(receiveBuff, respData, counter)
        data = respData

        Return (Not receiveResponse)
    End Function

    ''' <summary>
    ''' Checks a scan reply and copies identification objects 0 to 2 into deviceData. The frame
    ''' needs at least 4 bytes, and its last two bytes must equal CalcCRC over the rest.
    ''' </summary>
    Private Function TakeIdentifierDataForScan(recvData As Byte(), deviceData As ScanResult) As Boolean
        If recvData Is Nothing OrElse recvData.Length < 4 Then
            Return False
        End If
        Dim crc16 As Byte() = DeviceConnection.CalcCRC(recvData, 0, recvData.Length - 2)
        If recvData(recvData.Length - 2) <> crc16(0) Or recvData(recvData.Length - 1) <> crc16(1) Then
            Return False
        End If
        '01 2B0E 01 00 00 03 07 00534D433330050041 53532D333446 0700504C432D475006 303031333532
        Dim respData As Byte()
        ' Strips the address byte and the two CRC bytes. A 20-byte frame leaves 17 PDU bytes,
        ' since ReDim takes the upper bound Length - 4.
        ReDim respData(recvData.Length - 4)
        Array.Copy(recvData, 1, respData, 0, respData.Length)
        ' Accepted only as a device identification reply with read code 1, more-follows 0, next
        ' object 0 and exactly 3 objects; byte 3 is not checked.
        If respData.Length < 7 OrElse respData(0) <> &H2B OrElse respData(1) <> &HE OrElse respData(2) <> &H01 OrElse respData(4) <> &H0 OrElse respData(5) <> &H0 OrElse respData(6) <> &H3 Then
            Return False
        Else
            Dim pos As Integer = 7
            ' The first pass checks that the declared object lengths end exactly at the end of the
            ' PDU. Only then does the second pass read the objects, so it cannot run past the
            ' array.
            For i As Integer = 0 To respData(6) - 1
                If pos + 1 >= respData.Length Then
                    Return False
                End If
                Dim objLength As Byte = respData(pos + 1)
                pos += (2 + objLength)
            Next
            If respData.Length <> pos Then
                Return False
            End If
            Dim objectCount As Byte = respData(6)
            pos = 7
            For i As Integer = 0 To objectCount - 1
                Dim objId As Byte = respData(pos)
                Dim varLen As Byte = respData(pos + 1)
                ' Object values are stored as BitConverter text, so bytes 0x41 0x42 give "41-42".
                Dim varValue As String = BitConverter.ToString(respData, pos + 2, varLen)
                Select Case objId
                    Case 0
                        deviceData.vendorName = varValue
                    Case 1
                        deviceData.productCode = varValue
                    Case 2
                        deviceData.majorMinorRevision = varValue
                End Select

                pos += (2 + varLen)
            Next
        End If
        Return True
    End Function

#Region "Scan"
    ''' <summary>
    ''' Runs on the ThreadManager worker. While holding the resource lock for the whole sweep, it
    ''' probes every baud rate in the Baudrate parameter's value list, three parities and addresses
    ''' 1 to 32 with a device identification request. It collects each address that answered,
    ''' restores the port settings, releases the lock, and reports through OnProgress and
    ''' OnScanResponse.
    ''' </summary>
    Private Sub ScanDevice(ByVal invokeId As String, ByVal args As Object)
        mScaning = True
        mScanStop = False

        ' For each probe, byte 0 is replaced with the probed address and the last two bytes with
        ' the CRC. Bytes 1 to 4 match the 0x2B/0x0E request that TransactionRequest builds.
        Dim requestData As Byte() = {&H0, &H2B, &HE, &H1, &H0, &H0, &H0}
        Dim itf As Jigfdt.Fdt100.IDtmEvents = mCommMainImpl.FdtContainer
        Dim scanResultItems As New Generic.List(Of ScanResult)

        Dim baudrateAttribute As ParameterAttribute = Nothing
        baudrateAttribute = mCommMainImpl.Parameter.GetParameterAttribute("Baudrate")

        Try
            ' The settings are saved before the lock is taken and put back in Finally, so traffic
            ' after the scan uses the configured baud rate and framing again.
            Dim previousBaudrate As Integer = mSerialPort.BaudRate
            Dim previousParity As Integer = mSerialPort.Parity
            Dim previousStopBits As Integer = mSerialPort.StopBits
            Dim previousReadTimeout As Integer = mSerialPort.ReadTimeout
            Dim previousWriteTimeout As Integer = mSerialPort.WriteTimeout
            Dim result As Boolean = mCommResourceLock.WaitOne(3000, False)
            If Not result Then
                ' If the lock cannot be had within 3 seconds, the outer Catch traces it, and an
                ' empty result is still reported through OnScanResponse.
                Throw New InvalidOperationException("Communication Resource is busy.")
            End If
            Try
                ' Progress total example: 4 baud rates give 4 × 3 × 32 = 384 probes, and after
                ' probe 96 OnProgress receives 96 × 100 / 384 = 25.
                Dim totalSteps As Integer = baudrateAttribute.ValueList.Count * 3 * 32
                Dim currentStep As Integer = 0
                itf.OnProgress(mCommMainImpl.SystemTag, "Modbus-RTU(Serial) Scan", CShort(0), True)
                mSerialPort.WriteTimeout = 100
                For Each enumValue As String In baudrateAttribute.ValueList.Keys
                    mSerialPort.BaudRate = Integer.Parse(enumValue)
                    ' Parity values 0 to Even are None, Odd and Even. None uses two stop bits and
                    ' the other two use one.
                    For par As Integer = 0 To CInt(Parity.Even)
                        mSerialPort.Parity = par
                        mSerialPort.StopBits = StopBits.One
                        If par = Parity.None Then
                            mSerialPort.StopBits = StopBits.Two
                        End If
                        For i As Integer = 1 To 32
                            currentStep += 1
                            requestData(0) = CByte(i)
                            Dim crc16 As Byte() = DeviceConnection.CalcCRC(requestData, 0, requestData.Length - 2)
                            requestData(requestData.Length - 2) = crc16(0)
                            requestData(requestData.Length - 1) = crc16(1)
                            Dim receivedFlag As Boolean = False
                            Dim retryTurn As Integer = 0
                            Dim foundResult As New ScanResult()
                            ' retryTurn < 1 allows exactly one attempt per address.
                            Do While Not receivedFlag And retryTurn < 1
                                retryTurn += 1
                                ' Cancelling throws out of all loops. The Catch below only traces
                                ' it and Finally restores the port, so the partial results are
                                ' still reported.
                                If mScanStop Then
                                    Throw New OperationCanceledException("Scan is aborted.")
                                End If
                                mSerialPort.DiscardInBuffer()
                                ' Idle time before each probe is 40000 / baud ms, never below 1;
                                ' at 9600 baud that is round(4.17) = 4 ms.
                                Dim silentValue As Integer = CInt(Math.Round(40000.0 / mSerialPort.BaudRate))
                                If silentValue < 1 Then
                                    silentValue = 1
                                End If
                                Threading.Thread.Sleep(silentValue)
                                mSerialPort.Write(requestData, 0, requestData.Length)
                                Dim respData As Byte() = Nothing
                                receivedFlag = ReceiveForScan(respData)
                                ' Any received bytes count as a find with the current settings,
                                ' even when the reply fails its checks. goodResponse is set only
                                ' when the frame was read cleanly and passed
                                ' TakeIdentifierDataForScan.
                                If (respData IsNot Nothing) AndAlso (respData.Length <> 0) Then
                                    foundResult.anyResponse = True
                                    foundResult.goodResponse = False
                                    foundResult.baudrate = Integer.Parse(enumValue)
                                    foundResult.parity = par
                                    foundResult.address = i
                                    If receivedFlag Then
                                        receivedFlag = TakeIdentifierDataForScan(respData, foundResult)
                                        foundResult.goodResponse = receivedFlag
                                    End If
                                    ' A new ScanResult is created per address, so each probe
                                    ' contributes at most one entry.
                                    If Not scanResultItems.Contains(foundResult) Then
                                        scanResultItems.Add(foundResult)
                                    End If
                                End If
                            Loop
                            
                            itf.OnProgress(mCommMainImpl.SystemTag, "Modbus-RTU(Serial) Scan", CShort(currentStep * 100 / totalSteps), True)
                        Next i
                    Next par
                Next enumValue
            Catch ex As Exception
                SharedResource.TraceEvent(TraceEventType.Error,0,ex.Message + vbCr + ex.StackTrace)
            Finally
                mSerialPort.BaudRate = previousBaudrate
                mSerialPort.Parity = previousParity
                mSerialPort.StopBits = previousStopBits
                mSerialPort.ReadTimeout = previousReadTimeout
                mSerialPort.WriteTimeout = previousWriteTimeout
                mCommResourceLock.Set()
            End Try
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error,0,ex.Message + vbCr + ex.StackTrace)
        End Try
        Dim detectDeviceItems As String = String.Empty
        ' Every address that responded is announced through OnErrorMessage, but only good
        ' responses become hitdevice entries in the scan reply.
        For Each result As ScanResult In scanResultItems
            Dim myParity As IO.Ports.Parity = result.parity

            Dim message As String = String.Format("found device with baudrate={0} parity={1} address={2}", result.baudrate, myParity, result.address)
            itf.OnErrorMessage(mCommMainImpl.SystemTag, message)
            If result.goodResponse Then
                detectDeviceItems += String.Format(cScanResponseItem, result.manufactureId, result.productId, result.subDeviceType, result.address)
            End If
        Next
        Dim response As String = cScanResponseFrame.Replace("@detectDeviceItems@", detectDeviceItems)

        itf.OnProgress(mCommMainImpl.SystemTag, "Modbus-RTU(Serial) Scan", CShort(100), False)
        itf.OnScanResponse(invokeId, response)

        mScaning = False
    End Sub
#End Region

    ''' <summary>
    ''' Converts a reply PDU, whose first byte is the function code, into the XML reply for the
    ''' host. Normal function codes are checked for the expected length or echo, and on mismatch
    ''' fall back to an InvalidResponse CommunicationError carrying the raw bytes. Codes with 0x80
    ''' added are Modbus exception replies.
    ''' </summary>
    Friend Function MakeCommResponse(conn As DeviceConnection, respPdu As Byte(), reqPdu As PduData) As String Implements IChannel.MakeCommResponse
        Dim response As String = Nothing
        Dim txFunctionCode As Byte = respPdu(0)

        Select Case txFunctionCode
            Case &H1   'ReadCoils
                response = cTransactResponse.Replace("@command@", "ReadCoilsRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                ' The reply layout is function, byte count, data. The byte count must match the
                ' length and cover the requested coils; for example, 10 coils need 2 bytes, and
                ' respPdu(1) * 8 = 16 ≥ 10.
                If respPdu.Length >= 2 AndAlso respPdu.Length = respPdu(1) + 2 AndAlso respPdu(1) * 8 >= reqPdu.objectCount Then
                    Dim byteCount As Byte = respPdu(1)
                    Dim coilValueBinaryString As String = String.Empty
                    For i = 1 To byteCount
                        ' Each byte becomes eight characters with its lowest bit first, matching
                        ' coil order. 0x05 gives "00000101", reversed to "10100000". The string is
                        ' then cut to the requested count, so 3 coils give "101".
                        Dim coilValueBinaryBitChars As String = Convert.ToString(respPdu(i + 1), 2)
                        coilValueBinaryBitChars = coilValueBinaryBitChars.PadLeft(8, "0"c)
                        Dim tempCharArray As Char() = coilValueBinaryBitChars.ToCharArray
                        Array.Reverse(tempCharArray, 0, 8)
                        coilValueBinaryString += New String(tempCharArray)
                    Next
                    coilValueBinaryString = coilValueBinaryString.Substring(0, reqPdu.objectCount)
                    response = response.Replace("@attribute1@", "multipleCoilValues=""" & coilValueBinaryString & """")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H3   'ReadHoldingRegisters
                response = cTransactResponse.Replace("@command@", "ReadHoldingRegistersRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 AndAlso respPdu.Length = respPdu(1) + 2 Then
                    Dim byteCount As Byte = respPdu(1)
                    Dim varhex As String = String.Empty
                    For i = 1 To byteCount
                        ' Register bytes become lower-case two-digit hex in reply order, so 0x00
                        ' 0x0A gives "000a".
                        varhex += Convert.ToString(respPdu(i + 1), 16).PadLeft(2, "0"c)
                    Next
                    response = response.Replace("@attribute1@", "registerValues=""" & varhex & """")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H5   'WriteSingleCoil
                response = cTransactResponse.Replace("@command@", "WriteSingleCoilRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                ' Write replies echo the request, so a 5-byte reply is accepted only when
                ' reqPdu.Compare matches it after the function code.
                If respPdu.Length = 5 AndAlso reqPdu.Compare(respPdu, 1, 4) Then
                    response = response.Replace("@attribute1@", "")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H6   'WriteSingleRegister
                response = cTransactResponse.Replace("@command@", "WriteSingleRegisterRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length = 5 AndAlso reqPdu.Compare(respPdu, 1, 4) Then
                    response = response.Replace("@attribute1@", "")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H8    'Diagnostics
                response = cTransactResponse.Replace("@command@", "DiagnosticsRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                ' Bytes 1 and 2 are the sub-function, written as four hex digits. Any further
                ' bytes go to diagnosticsData, which may be empty.
                If respPdu.Length >= 3 Then
                    Dim diagSub As String = String.Empty
                    diagSub += Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c)
                    diagSub += Convert.ToString(respPdu(2), 16).PadLeft(2, "0"c)
                    Dim diagData As String = String.Empty
                    For i = 1 To respPdu.Length - 3
                        diagData += Convert.ToString(respPdu(i + 2), 16).PadLeft(2, "0"c)
                    Next
                    response = response.Replace("@attribute1@", "diagnosticsSubFct=""" + diagSub + """ diagnosticsData=""" + diagData + """")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &HF  'WriteMultipleCoils
                response = cTransactResponse.Replace("@command@", "WriteMultipleCoilsRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length = 5 AndAlso reqPdu.Compare(respPdu, 1, 4) Then
                    response = response.Replace("@attribute1@", "")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H10  'WriteMultipleRegisters
                response = cTransactResponse.Replace("@command@", "WriteMultipleRegistersRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length = 5 AndAlso reqPdu.Compare(respPdu, 1, 4) Then
                    response = response.Replace("@attribute1@", "")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H2B  'ReadDeviceIdentification = &H2B
                response = cReadDeviceIdResponse.Replace("@command@", "ReadDeviceIdentificationRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                ' Same object-length walk as TakeIdentifierDataForScan. Setting pos to -1 on an
                ' overrun makes the length test below fail.
                If respPdu.Length >= 7 Then
                    Dim pos As Integer = 7
                    For i As Integer = 0 To respPdu(6) - 1
                        If pos + 1 >= respPdu.Length Then
                            pos = -1
                            Exit For
                        End If
                        Dim objLength As Byte = respPdu(pos + 1)
                        pos += (2 + objLength)
                    Next
                    If respPdu.Length = pos Then
                        Dim readDeviceIdCode As Byte = respPdu(2)
                        Dim conformityLevel As Byte = respPdu(3)
                        ' Only 0xFF maps to moreFollows "1". The conformity level and next object
                        ' id are written in hex, while the id code and object count are written in
                        ' decimal.
                        Dim moreFollows As String = "0"
                        If respPdu(4) = &HFF Then
                            moreFollows = "1"
                        End If
                        Dim nextObjectId As Byte = respPdu(5)
                        Dim numberOfObjects As Byte = respPdu(6)
                        pos = 7
                        Dim objList As String = String.Empty
                        For i As Integer = 0 To numberOfObjects - 1
                            Dim objectId As Byte = respPdu(pos)
                            Dim objectLen As Byte = respPdu(pos + 1)
                            Dim objectData As String = String.Empty
                            For j As Integer = 0 To objectLen - 1
                                ' Object values become lower-case hex without separators, unlike
                                ' the dash-separated text of the scan path.
                                objectData += Convert.ToString(respPdu(pos + 2 + j), 16).PadLeft(2, "0")
                            Next
                            objList += "<IdentificationObject objectId=""" + objectId.ToString + """ objectValue=""" + objectData + """" + "/>"

                            pos += (2 + objectLen)
                        Next
                        response = response.Replace("@readDeviceIdCode@", readDeviceIdCode.ToString)
                        response = response.Replace("@conformityLevel@", Convert.ToString(conformityLevel, 16))
                        response = response.Replace("@moreFollows@", moreFollows.ToString)
                        response = response.Replace("@nextObjectId@", Convert.ToString(nextObjectId, 16))
                        response = response.Replace("@numberOfObjects@", numberOfObjects.ToString)
                        response = response.Replace("@objectList@", objList)
                    Else
                        response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                    End If
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            ' Exception replies carry the request's function code plus 0x80, and byte 1 is the
            ' exception code written as two hex digits. For example, 0x83 0x02 gives
            ' modbusService="ReadHoldingRegisters" modbusExceptionCode="02".
            Case &H81  'ReadCoils
                response = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim errcode As String = "modbusService=""ReadCoils"" modbusExceptionCode=""" + Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) + """"
                    response = response.Replace("@attribute1@", errcode)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H83  'ReadHoldingRegisters
                response = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim errcode As String = "modbusService=""ReadHoldingRegisters"" modbusExceptionCode=""" + Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) + """"
                    response = response.Replace("@attribute1@", errcode)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H85  'WriteSingleCoil
                response = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim errcode As String = "modbusService=""WriteSingleCoil"" modbusExceptionCode=""" + Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) + """"
                    response = response.Replace("@attribute1@", errcode)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H86  'WriteSingleRegister
                response = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim errcode As String = "modbusService=""WriteSingleRegister"" modbusExceptionCode=""" + Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) + """"
                    response = response.Replace("@attribute1@", errcode)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H88  'Diagnostics
                response = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim errcode As String = "modbusService=""Diagnostics"" modbusExceptionCode=""" + Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) + """"
                    response = response.Replace("@attribute1@", errcode)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H8F  'WriteMultipleCoils
                response = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim errcode As String = "modbusService=""WriteMultipleCoils"" modbusExceptionCode=""" + Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) + """"
                    response = response.Replace("@attribute1@", errcode)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &H90  'WriteMultipleRegisters
                response = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim errcode As String = "modbusService=""WriteMultipleRegisters"" modbusExceptionCode=""" + Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) + """"
                    response = response.Replace("@attribute1@", errcode)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            Case &HAB 'ReadDeviceIdentification = &HAB
                response = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim errcode As String = "modbusService=""ReadDeviceIdentification"" modbusExceptionCode=""" + Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) + """"
                    response = response.Replace("@attribute1@", errcode)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidResponse, respPdu)
                End If

            ' Function codes not listed above are traced as unsupported.
            Case Else
                SharedResource.TraceEvent(TraceEventType.Warning, 0,"No supported.")
                Return False
        End Select

        Return response

    End Function

    Friend Function MakeCommResponsePrivate(conn As DeviceConnection, respData As Byte()) As String Implements IChannel.MakeCommResponsePrivate
        Dim response As String = Nothing

        Return response

    End Function

    ''' <summary>
    ''' type is looked up by name in CommunicationErrorArgs, and that name becomes the
    ''' communicationError attribute. Optional data is written byte by byte in hex without padding,
    ''' so {&amp;H83, &amp;H02} gives errorCode="832".
    ''' </summary>
    Friend Function MakeCommErrResponse(conn As DeviceConnection, type As Integer, Optional data As Byte() = Nothing) As String Implements IChannel.MakeCommErrResponse
        Dim errorResponse As String = Nothing

        Dim typeStr As String = [Enum].GetName(GetType(CommunicationErrorArgs), type)
        Dim userdataStr As String = String.Empty
        If data IsNot Nothing Then
            userdataStr = "errorCode="""
            For i As Integer = 0 To data.Length - 1
                userdataStr += Convert.ToString(data(i), 16)
            Next
            userdataStr += """"
        End If

        errorResponse = cCommErrResponse.Replace("@systemTag@", conn.DeviceSystemTag)
        errorResponse = errorResponse.Replace("@errorSymbol@", typeStr)
        errorResponse = errorResponse.Replace("@errorCodeAttribute@", userdataStr)

        Return errorResponse
    End Function

    ''' <summary>
    ''' Refreshes a linked child from its DTM parameters. A new DtmParameter is built from the FDT
    ''' document, its slave address replaces the stored one, and MessageHeaderByte is cleared.
    ''' Unlinked tags are ignored.
    ''' </summary>
    Public Sub ReadChildAddress(ByVal systemTag As String) Implements IChannel.ReadChildAddress
        If Not mLinkedDtmList.ContainsKey(systemTag) Then
            Exit Sub
        End If

        Dim dtmItf As Jigfdt.Fdt100.IDtm = DirectCast(mCommMainImpl.FdtContainer, Jigfdt.Fdt100.IFdtTopology).GetDtmForSystemTag(systemTag)
        Dim fieldbusFrame As String = DirectCast(dtmItf, Jigfdt.Fdt100.IDtmParameter).GetParameters("FDT")
        Dim ret As Boolean = DirectCast(mCommMainImpl.FdtContainer, Jigfdt.Fdt100.IFdtTopology).ReleaseDtmForSystemTag(systemTag)

        Dim dtmParam As New DtmParameter
        dtmParam.CommMain = Nothing
        dtmParam.Init(fieldbusFrame)

        mLinkedDtmList(systemTag).ConnectedDtmParameter = dtmParam
        mLinkedDtmList(systemTag).SlaveAddress = dtmParam.SlaveAddress
        mLinkedDtmList(systemTag).MessageHeaderByte = Nothing
    End Sub


    ''' <summary>
    ''' Pushes a BusInformation fragment to the child DTM at FDT/DtmDevice/BusInformation. The
    ''' stored DeviceConnection is left as it is; ReadChildAddress is the method that reloads it.
    ''' </summary>
    Friend Sub WriteChildAddress(ByVal systemTag As String, ByVal fieldbusFrame As String) Implements IChannel.WriteChildAddress
        If Not mLinkedDtmList.ContainsKey(systemTag) Then
            Exit Sub
        End If

        Dim dtmItf As Jigfdt.Fdt100.IDtm = DirectCast(mCommMainImpl.FdtContainer, Jigfdt.Fdt100.IFdtTopology).GetDtmForSystemTag(systemTag)

        Dim ret As Boolean = DirectCast(dtmItf, Jigfdt.Fdt100.IDtmParameter).SetParameters("FDT/DtmDevice/BusInformation", fieldbusFrame)
        ret = DirectCast(mCommMainImpl.FdtContainer, Jigfdt.Fdt100.IFdtTopology).ReleaseDtmForSystemTag(systemTag)
    End Sub

#End Region

    ''' <summary>
    ''' Frame transmit time in ms = 25000 × bytes / baud. For example, 8 bytes at 9600 baud gives
    ''' 20.8, converted to 21.
    ''' </summary>
    Private Function CalcWriteTime(count As Integer) As Integer
        Dim silenceValue As Integer = CInt(CDbl(1000000 / 40.0# * count / mSerialPort.BaudRate))
        Return silenceValue
    End Function
    ''' <summary>
    ''' Same transmit time as CalcWriteTime plus the ResponseTimeout parameter.
    ''' </summary>
    Private Function CalcReadTime(count As Integer) As Integer
        Dim respTimeOut As Integer = CInt(mChannelParameterValueList.Item("ResponseTimeout").ToValue)
        Dim readTime As Integer = CInt(CDbl(1000000 / 40.0# * count / mSerialPort.BaudRate) + respTimeOut)
        Return readTime
    End Function

#Region "IHITInvTraceChannel"

    ''' <summary>
    ''' The trace settings keep these initial values, and every trace method below returns False
    ''' without using the port.
    ''' </summary>
    Private mIHITInvTraceChannel_UnitSize As Integer = 0
    Private mIHITInvTraceChannel_BuffSize As Integer = 0
    Private mIHITInvTraceChannel_PackSize As Integer = 0
    Private mIHITInvTraceChannel_TraceMode As Byte = 0
    Private mIHITInvTraceChannel_DispMode As Byte = 0
    Private mIHITInvTraceChannel_RetryCountMax As Integer = 5

    Friend ReadOnly Property UnitSize As Integer Implements IHITInvTraceChannel.UnitSize
        Get
            Return mIHITInvTraceChannel_UnitSize
        End Get
    End Property

    Friend ReadOnly Property BuffSize As Integer Implements IHITInvTraceChannel.BuffSize
        Get
            Return mIHITInvTraceChannel_BuffSize
        End Get
    End Property

    Friend ReadOnly Property PackSize As Integer Implements IHITInvTraceChannel.PackSize
        Get
            Return mIHITInvTraceChannel_PackSize
        End Get
    End Property

    Friend ReadOnly Property TraceMode As Byte Implements IHITInvTraceChannel.TraceMode
        Get
            Return mIHITInvTraceChannel_TraceMode
        End Get
    End Property

    Friend ReadOnly Property DispMode As Byte Implements IHITInvTraceChannel.DispMode
        Get
            Return mIHITInvTraceChannel_DispMode
        End Get
    End Property

    Friend ReadOnly Property RetryCountMax As Integer Implements IHITInvTraceChannel.RetryCountMax
        Get
            Return mIHITInvTraceChannel_RetryCountMax
        End Get
    End Property

    Friend Function GetTraceData(conn As DeviceConnection, InvokeId As String, ByRef traceData As Byte(), ByRef len As Integer, ByRef moreData As Boolean, ByRef endOfTrace As Boolean) As Boolean Implements IHITInvTraceChannel.GetTraceData
        Return False
    End Function

    Friend Function GetTracePackData(conn As DeviceConnection, InvokeId As String, ByRef traceData As Byte(), ByRef len As Integer, ByRef moreData As Boolean) As Boolean Implements IHITInvTraceChannel.GetTracePackData
        Return False
    End Function

    Friend Function StatTraceA(conn As DeviceConnection, InvokeId As String, unitSize As UInt16, buffSize As UInt16, packSize As UInt16, traceMode As Byte, dispMode As Byte) As Boolean Implements IHITInvTraceChannel.StatTraceA

        Return False
    End Function

    Friend Function StatTraceB(conn As DeviceConnection, InvokeId As String, unitSize As UInt16, buffSize As UInt16, packSize As UInt16, traceMode As Byte, dispMode As Byte) As Boolean Implements IHITInvTraceChannel.StatTraceB
        Return False
    End Function

    Friend Function StopTrace(conn As DeviceConnection, InvokeId As String) As Boolean Implements IHITInvTraceChannel.StopTrace
        Return False
    End Function

    Friend Function ReadTraceState(conn As DeviceConnection, InvokeId As String, ByRef state As UShort, ByRef readableTraceSize As Integer, ByRef readablePackCount As Integer, ByRef controlField As Byte) As Boolean Implements IHITInvTraceChannel.ReadTraceState
        Return False
    End Function
#End Region
End Class
