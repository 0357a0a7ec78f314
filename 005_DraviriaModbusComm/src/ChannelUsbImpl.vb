' Carries Modbus requests for child DTMs over USB on behalf of a frame-application container. It
' turns the container's FDT XML frames into request PDUs and turns device replies back into XML.
' Children are linked by system tag through the topology callbacks and go online under their
' communication reference when Connect opens, or reuses, a native USB handle kept per
' vendor/product/serial key; the request methods only parse and queue tasks on the parent's thread
' manager, and the USB work itself is done by Connect, Disconnect, Send, Receive and their private
' variants, each taking a DeviceConnection. Every USB access after Open is serialized by one
' AutoResetEvent that Open creates and Close disposes, so Open must come before any connect,
' transfer or scan. A topology scan lists PnP devices through WMI and probes unit addresses 1 to
' 254 behind each match, and a background trace thread streams bulk-in data into a buffer manager
' that the trace getters drain.
Option Explicit On

Imports System.Management
Imports Jigfdt.Fdt100

    ''' <remarks>
    ''' --- Implementation of COM Callable Wrapper for the ChannelUSBImpl
    ''' </remarks>
<ComClass()> _
Public Class ChannelUsbImpl
    Implements IFdtChannel
    Implements IFdtChannelSubTopology
    Implements IFdtCommunication
    Implements IFdtFunctionBlockData
    Implements IChannel
    Implements IHITInvTraceChannel

#Region "  Constants  "

    ' Response template of connect()
    Private Const cConnectResponse As String = _
        "<?xml version=""1.0"" encoding=""utf-16""?>" _
        & "<FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" " _
        & "xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" _
        & "<ConnectResponse communicationReference=""@communicationReference@""/>" _
        & "</FDT>"

    ' Response template of disconnect()
    Private Const cDisconnectResponse As String = _
        "<?xml version=""1.0"" encoding=""utf-16""?>" _
        & "<FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" " _
        & "xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" _
        & "<DisconnectResponse communicationReference=""@communicationReference@""/>" _
        & "</FDT>"

    ' Response template of transact()
    Private Const cTransactResponse As String = _
        "<?xml version=""1.0"" encoding=""utf-16""?>" _
        & "<FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" " _
        & "xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" _
        & "<@command@ communicationReference=""@communicationReference@"" @attribute1@/>" _
        & "</FDT>"

    ' Response template for the read device ID request
    Private Const cReadDeviceIdResponse As String = _
        "<?xml version=""1.0"" encoding=""utf-16""?>" _
        & "<FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" " _
        & "xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" _
        & "<ReadDeviceIdentificationRsp communicationReference=""@communicationReference@"" " _
        & "readDeviceIdCode=""@readDeviceIdCode@"" conformityLevel=""@conformityLevel@"" " _
        & "moreFollows=""@moreFollows@"" nextObjectId=""@nextObjectId@"" " _
        & "numberOfObjects=""@numberOfObjects@""/>" _
        & "@objectList@" _
        & "</FDT>"

    ' Response template of Communication Error
    Private Const cCommErrResponse As String = _
        "<?xml version=""1.0"" encoding=""utf-16""?>" _
        & "<FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" " _
        & "xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" _
        & "<fdt:CommunicationError tag=""@systemTag@"" communicationError=""@errorSymbol@"" @errorCodeAttribute@/>" _
        & "</FDT>"

    ' Response template of GetSupportedProtocols()
    Private Const cSupportedProtocolResponse As String = _
        "<?xml version=""1.0"" encoding=""utf-16""?>" _
        & "<FDT xmlns=""x-schema:DTMProtocolsSchema.xml"" " _
        & "xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" _
        & "<fdt:BusCategories>" _
        & "<fdt:BusCategory busCategory=""@protocolId@"" busCategoryName=""@protocolName@"">" _
        & "<fdt:CommunicationTypeEntry communicationType=""supported""/>" _
        & "</fdt:BusCategory>" _
        & "</fdt:BusCategories>" _
        & "</FDT>"

    ' Response template of a string of scan information
    Private Const cScanResponseFrame As String = _
        "<?xml version=""1.0"" encoding=""utf-16""?>" _
        & "<TopologyScan xmlns=""x-schema:HITTopologyScanSchema.xml"" " _
        & "xmlns:hitdevice=""x-schema:HITDeviceSchema.xml"" " _
        & "xmlns:addr=""HITModbusAddressSchema"" " _
        & "xmlns:inf=""x-schema:DTMParameterSchema.xml"" " _
        & "xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"" >" _
        & "@detectDeviceItems@" _
        & "</TopologyScan>"

    ' Response template of a scan information
    Private Const cScanResponseItem As String = _
        "<hitdevice:HitDevice fdt:manufacturerId=""{0}"" fdt:deviceTypeId=""{1}"" fdt:subDeviceType=""{2}"" busAddress=""{3}"">" _
            & "<inf:BusInformation>" _
                & "<inf:SlaveAddress slaveAddress=""{4}""/>" _
                & "<inf:UserDefinedBus>" _
                    & "<addr:ModbusUSB slaveId=""{5}"" slaveAddress=""{6}"" usbHeader=""{7}""/>" _
                & "</inf:UserDefinedBus>" _
            & "</inf:BusInformation>" _
            & "<fdt:DeviceTypeVariants>{8}</fdt:DeviceTypeVariants>" _
        & "</hitdevice:HitDevice>"

    ' Response template of a scan variant information
    Private Const cScanResponseVarItem As String = _
        "<fdt:DeviceTypeVariant orderCode=""{0}"" deviceTypeVariant=""{1}""/>"

#End Region

    ''' <summary>
    ''' The USB Driver.(Draviria)
    ''' </summary>
    ''' <remarks></remarks>
    Private Const DraviriaUsbDriverName As String = _
        "Draviria AC_Servo/Inverter USB Driver"

    ''' <summary>
    ''' The Vendor request Guard time
    ''' </summary>
    ''' <remarks></remarks>
    Private Const cGuardTimeVendorRequest As Integer = 5


    ''' <summary>
    ''' -- Trace state constant
    ''' </summary>
    ''' <remarks></remarks>
    Const cInvTraceStateInit As UInt16 = 0
    ''' <summary>
    ''' Trace task states as stored by SetTaskState. The thread starts in Init, where it resolves
    ''' the device key and switches to Recv. Each loop pass in Recv runs one locked read cycle. End
    ''' is set in the thread's Finally, and ReadTraceState also reports it when no trace task
    ''' exists.
    ''' </summary>
    Const cInvTraceStateRecv As UInt16 = 8192
    Const cInvTraceStateEnd As UInt16 = 61440


#Region "  Vender Request type  "
    ' --- Vendor-Request-Type constants
    ' Generate udb define
    '#define UDB_VENDOR_REQUEST_CLASSS           0
    '#define UDB_VENDOR_REQUEST_VENDOR           1
    '#define UDB_VENDOR_REQUEST_DATA             2
    '#define UDB_VENDOR_REQUEST_BULK_START       3
    '#define UDB_VENDOR_REQUEST_BULK_STOP        4
    Public Enum UsbRequestType
        ''' <summary>
        ''' SendPrivate dispatches on these values but has no branch for ClassRequest. That value,
        ''' like any unknown type, reaches its ArgumentException, which its own Catch turns into a
        ''' HardwareSpecificError response and False, provided the device is open.
        ''' </summary>
        ClassRequest = 0
        VendorRequest = 1
        DataRequest = 2
        BackgroundStartRequest = 3
        BackgroundStopRequest = 4
    End Enum
#End Region

#Region "  Vender Request trace state  "
    ' --- Control field flags of the trace state
    Dim CTRLFIELD_END_OF_TRACE As Byte = 1
    Dim CTRLFIELD_END_ABORTED As Byte = 2
    ''' <summary>
    ''' Bits of mInvTraceLastCtrlField. The trace thread ORs in END_OF_TRACE and WAIT_TRIGGER, and
    ''' whenever bytes arrive it clears WAIT_TRIGGER with a mask of 255 minus the flag, e.g. a field
    ''' of 5 becomes 5 And 251 = 1.
    ''' </summary>
    Dim CTRLFIELD_END_WAIT_TRIGGER As Byte = 4
#End Region

#Region "  Channel parameter  "

    ' Channel Name for FDT object
    Private mChannelTag As String = CommMainImpl.ChannelUSBName
    ''' <summary>
    ''' Filled in the constructor from the parent's parameter variables for the Modbus USB protocol
    ''' name, and only read back through ChannelParameterNameList.
    ''' </summary>
    Private mChannelParameterNameList As String()
    ''' <summary>
    ''' Set to the parent's VariantList in the constructor and exposed read-only through
    ''' ChannelParameterValueList.
    ''' </summary>
    Private mChannelParameterValueList As IDictionary(Of String, Draviria.DeviceSchema.Fdt_Variant)

    ' Entity of this class
    Private mCommMainImpl As CommMainImpl
#End Region

#Region "  Communication parameter  "

    ' Flag for Communication is opened
    ' -- On Open() and Close()
    Private mIsOpened As Boolean = False

    ''' <summary>
    ''' The internal instance of DTM information.
    ''' Key: systemTag
    ''' Value: An instance of the device communication information class.
    ''' -- On Connect() or Disconnect()
    ''' -- On Later and connection re-send from SequenceBegin() until SequenceEnd()
    ''' </summary>
    ''' <remarks></remarks>
    Private mLinkedDtmList As IDictionary(Of String, DeviceConnection) = _
        New Dictionary(Of String, DeviceConnection)

    ''' <summary>
    ''' The online DTM information list.
    ''' Key: communicationReference
    ''' Value: An instance of the device communication information class.
    ''' </summary>
    ''' <remarks></remarks>
    Private mOnlineDtmList As IDictionary(Of String, DeviceConnection) = _
        New Dictionary(Of String, DeviceConnection)

    ''' <summary>
    ''' Open native USB handles keyed by the first three slash-separated parts of a slave address
    ''' (vendor/product/serial). All online connections on the same device use the one handle:
    ''' Connect adds it, Disconnect closes and removes it, and Close closes them all. The transfer
    ''' methods treat a missing key as a device that is not open.
    ''' </summary>
    Private mUsbHandleList As _
        IDictionary(Of String, IntPtr) = New Dictionary(Of String, IntPtr)

    ''' <summary>
    ''' The mutex for the Communication resources.
    ''' </summary>
    ''' <remarks></remarks>
    Private mCommResourceLock As System.Threading.AutoResetEvent

    ''' <summary>
    ''' The table for translate usb device id to catalog code.
    ''' </summary>
    ''' <remarks></remarks>
    Private mTranslationTable As UsbIdTranslationTable

    ''' <summary>
    ''' Received Message Queue (UsbBulkMode)
    ''' </summary>
    ''' <remarks></remarks>
    Private mReceivedMessageQueue As _
        IDictionary(Of String, Byte()) = New Dictionary(Of String, Byte())

#End Region

#Region "  Scan parameter  "

    ''' <summary>
    ''' The invoke id of current scanning.
    ''' </summary>
    ''' <remarks></remarks>
    Private mScaning As String = String.Empty

    ''' <summary>
    ''' Stop flag for the running scan, set by Close and by ScanRequest when the scan's own invoke
    ''' id arrives again. CheckDeviceModel tests it before each address probe and throws
    ''' OperationCanceledException, which ScanDevice only logs, so the devices found so far are
    ''' still reported.
    ''' </summary>
    Private mScanStop As Boolean = False

    ''' <summary>
    ''' Total count of scanning.
    ''' </summary>
    ''' <remarks></remarks>
    Private mTotalScanningCount As Integer

    ''' <summary>
    ''' The counter of scan progress
    ''' </summary>
    ''' <remarks></remarks>
    Private mNowScanningCount As Integer

#End Region

#Region "  Background communication trace parameter  "

    ''' <summary>
    ''' TraceBuffManager instance
    ''' </summary>
    ''' <remarks></remarks>
    Private mInvTraceBuffManager As Draviria.ModbusComm.InvTraceBuffManager = Nothing

    ''' <summary>
    ''' Trace task class instance
    ''' </summary>
    ''' <remarks></remarks>
    Private mInvTraceTask As Draviria.ModbusComm.SingleTaskEx = Nothing

    ''' <summary>
    ''' -- Control field of last start trace. (Trace-A, -B)
    ''' </summary>
    ''' <remarks></remarks>
    Private mInvTraceLastCtrlField As Byte = 0

    ''' <summary>
    ''' Settings for trace-A, -B  
    ''' </summary>
    ''' <remarks></remarks>
    Dim mIHITInvTraceChannel_UnitSize As Integer = 0
    ''' <summary>
    ''' Trace settings, written by StatTraceA and StatTraceB only after the previous trace has
    ''' stopped. They are read back through the IHITInvTraceChannel properties, and PackSize is also
    ''' what the trace thread uses to cut pack boundaries.
    ''' </summary>
    Dim mIHITInvTraceChannel_BuffSize As Integer = 0
    Dim mIHITInvTraceChannel_PackSize As Integer = 0
    Dim mIHITInvTraceChannel_TraceMode As Byte = 0
    Dim mIHITInvTraceChannel_DispMode As Byte = 0

    ''' <summary>
    ''' Passed to each new trace thread in its arguments; StatTraceA and StatTraceB reset it to 5 on
    ''' every start.
    ''' </summary>
    Dim mIHITInvTraceChannel_RetryCountMax As Integer = 5

#End Region

#Region "  Constructor  "

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="parent"></param>
    ''' <remarks></remarks>
    Friend Sub New(ByVal parent As CommMainImpl)
        ' The parent supplies everything shared that this class uses: system tag,
        ' frame-application container, schema path, parameters, and the thread manager that runs
        ' connect, disconnect, transaction, scan and trace tasks.
        mCommMainImpl = parent

        mChannelParameterNameList = _
            mCommMainImpl.Parameter.VariablesList.GetValues( _
                CommMainImpl.ModbusUSBName)

        mChannelParameterValueList = mCommMainImpl.Parameter.VariantList

        ' Load the USB-deviceid translation table.
        Dim info As String = _
            DocTemplate.ReadXmlTextFile( _
                "UsbIdTranslationTable.xml")
        ' The translation table drives scanning: ScanDevice matches PnP device ids against its
        ' entries, and CheckDeviceModel uses an entry's ID registers and scan devices. Any
        ' exception while reading or deserializing the file leaves the constructor, so no channel
        ' is created.
        mTranslationTable = New UsbIdTranslationTable()
        mTranslationTable.Deserialize(info)
    End Sub

#End Region

#Region "  IFdtChannel  "

    Public Function GetChannelParameters(ByVal parameterPath As String, ByVal protocolId As String) As String Implements IFdtChannel.GetChannelParameters
        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtChannel::GetChannelParameters")

        ' Channel parameters are not offered: any path and protocol yield Nothing.
        Return Nothing
    End Function

    Public Function GetChannelPath() As String Implements IFdtChannel.GetChannelPath
        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtChannel::GetChannelPath")

        ' The path is the parent's system tag, a slash and the channel tag, e.g. "Plant1" with a
        ' channel tag "USB" gives "Plant1/USB". ChannelName can change the second part.
        Return mCommMainImpl.SystemTag + "/" + _
            mChannelTag
    End Function

    Public Function SetChannelParameters(ByVal parameterPath As String, ByVal protocolId As String, ByVal XmlDocument As String) As Boolean Implements IFdtChannel.SetChannelParameters
        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtChannel::SetChannelParameters")

        ' Channel parameters cannot be set; the XML is ignored and False is returned.
        Return False
    End Function

#End Region

#Region "  IFdtChannelSubTopology  "

    ''' <summary>
    ''' Notifies (Adds) a child to the Channel URL path.
    ''' The caller is the current topology container
    ''' </summary>
    ''' <param name="childsystemTag"></param>
    ''' <remarks>
    ''' Access of this method is concurrency-conflicted!
    ''' </remarks>
    Public Sub OnAddChild(ByVal childsystemTag As String) Implements IFdtChannelSubTopology.OnAddChild
        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtChannelSubTopology::OnAddChild")

        ' A duplicate add is ignored with a warning, so the existing DeviceConnection keeps its
        ' callback, address and online state.
        If mLinkedDtmList.ContainsKey(childsystemTag) Then
            SharedResource.TraceEvent( _
                TraceEventType.Warning, 0, _
                "Already add")

            Return
        End If

        Dim childdvcom As New DeviceConnection( _
            Me, Me)
        childdvcom.DeviceSystemTag = childsystemTag

        ' --- Check a following USB deviceModelCode:
        Dim parentEx As IFdtTopology = CType(mCommMainImpl.FdtContainer, IFdtTopology)
        ' The child DTM is borrowed from the container only to read its "FDT" parameter document,
        ' and it is released straight after; the release result is not used.
        Dim childDtm As IDtmParameter = CType(parentEx.GetDtmForSystemTag(childsystemTag), IDtmParameter)
        Dim fieldbusFrame As String = _
            childDtm.GetParameters("FDT")

        Dim relRes As Boolean = _
            parentEx.ReleaseDtmForSystemTag(childsystemTag)

        ' Validate the request.
        Dim targetNamespaces(,) As String = _
            New String(2, 1) {{"fdt", "FDTDataTypesSchema.xml"}, _
                {"mb", "HITModbusAddressSchema.xml"}, _
                {"", "DTMParameterSchema.xml"}}
        ' The default namespace is mapped to DTMParameterSchema so the XPath can name
        ' BusInformation and UserDefinedBus without a prefix, while ModbusUSB needs the mb prefix
        ' of the address schema.
        Dim doc As XdrXmlDocument = _
            New XdrXmlDocument(targetNamespaces, _
                               mCommMainImpl.SchemaPath)

        Dim ret As Boolean
        ret = _
            doc.LoadXmlDoc(fieldbusFrame)
        ' Unloadable parameters throw before anything is stored, so a child whose address cannot
        ' be read is never linked.
        If Not ret Then
            Throw New ArgumentException("fieldbusFrame")
        End If

        Dim slaveadrs As String = _
            doc.GetAttributeValue("//BusInformation/UserDefinedBus/mb:ModbusUSB/@slaveAddress")

        Dim usbid As String = _
            doc.GetAttributeValue("//BusInformation/UserDefinedBus/mb:ModbusUSB/@slaveId")

        ' The stored address is slaveId, a slash, then slaveAddress. Connect and the transfer
        ' methods split it on slashes and require exactly four parts, so slaveId is expected to
        ' carry vendor/product/serial as ScanDevice writes it. For example,
        ' "6699/15437/000000000001" with address "3" gives "6699/15437/000000000001/3".
        childdvcom.SlaveAddress = _
            usbid & "/" & slaveadrs

        mLinkedDtmList.Add(childsystemTag, childdvcom)
    End Sub

#End Region

#Region "  IFdtChannelSubTopology.OnRemoveChild() "

    ''' <summary>
    ''' Notifies (Removes) a child from the Channel URL path.
    ''' The caller is the current topology container
    ''' </summary>
    ''' <param name="childsystemTag"></param>
    ''' <remarks>
    ''' Access of this method is concurrency-conflicted!
    ''' </remarks>
    Public Sub OnRemoveChild(ByVal childsystemTag As String) Implements IFdtChannelSubTopology.OnRemoveChild
        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtChannelSubTopology::OnRemoveChild")

        ' Removal only drops the linked entry; an online entry is left untouched.
        ' ValidateRemoveChild refuses children that are online, so callers that validate first
        ' never get here with one.
        If mLinkedDtmList.ContainsKey(childsystemTag) Then
            mLinkedDtmList.Remove(childsystemTag)
        Else
            SharedResource.TraceEvent( _
                TraceEventType.Warning, 0, _
                "Nothing a child concern with the systemTag")
        End If
    End Sub
#End Region

#Region "  IFdtChannelSubTopology  "

    Public Function ScanRequest(ByVal invokeId As String) As Boolean Implements IFdtChannelSubTopology.ScanRequest
        SharedResource.TraceEvent( _
           TraceEventType.Information, 0, _
           "IFdtChannelSubTopology::ScanRequest")

        ' Both abort or scanning, abort it, and return ok.
        If mScaning = invokeId Then
            ' A second request carrying the invoke id of the scan in progress acts as the abort.
            ' The flag is set, CheckDeviceModel throws at its next address, and True is returned
            ' without starting anything.
            mScanStop = True
            Return True
        End If

        ' -- Reject not open
        If mIsOpened = False Then
            ' Scanning needs an opened channel; otherwise the container is told and the request
            ' fails.
            CType(mCommMainImpl.FdtContainer, IDtmEvents).OnErrorMessage( _
                mCommMainImpl.SystemTag, _
                My.Resources.Resources.ScanNotAvailable)
            Return False
        End If

        ' The scan runs on the parent's thread manager under the caller's invoke id. ScanDevice
        ' receives that id, records it in mScaning and answers through OnScanResponse.
        Dim task As New SingleTask("Category:Scan")
        task.Argument = Me
        task.StrategyDelegate = AddressOf ScanDevice
        mCommMainImpl.ThreadManager.Start( _
            invokeId, task)

        Return True
    End Function

#End Region

#Region "  IFdtChannelSubTopology.ValidateAddChild() "

    Public Function ValidateAddChild(ByVal childsystemTag As String) As Boolean Implements IFdtChannelSubTopology.ValidateAddChild
        SharedResource.TraceEvent( _
           TraceEventType.Information, 0, _
           "IFdtChannelSubTopology::ValidateAddChild")

        ' -- Reject when over subDTM count limit.
        If mLinkedDtmList.Count >= 32 Then
            ' At most 32 children can be linked: with 32 already present, adding one more is
            ' refused and the container shows the limit message.
            CType( _
                mCommMainImpl.FdtContainer, _
                IDtmEvents).OnErrorMessage( _
                    mCommMainImpl.SystemTag, _
                    My.Resources.Resources.AddingDtmIsLimitted)

            SharedResource.TraceEvent( _
                TraceEventType.Warning, 0, _
                "Count of linked dtm over")

            Return False
        End If

        Return True
    End Function
#End Region

#Region "  IFdtChannelSubTopology.ValidateRemoveChild() "

    Public Function ValidateRemoveChild(ByVal childsystemTag As String) As Boolean Implements IFdtChannelSubTopology.ValidateRemoveChild
        SharedResource.TraceEvent( _
           TraceEventType.Information, 0, _
           "IFdtChannelSubTopology::ValidateRemoveChild")

        ' -- Reject when No connection concerning this subdtm
        If mLinkedDtmList.ContainsKey(childsystemTag) = False Then
            SharedResource.TraceEvent( _
                TraceEventType.Warning, 0, _
                "No dtm with the systemTag, not remove")

            Return False
        End If

        Dim devcom As DeviceConnection = _
            mLinkedDtmList(childsystemTag)

        ' A linked child that never connected may have no communication reference. The IsNot
        ' Nothing test keeps the Dictionary lookup from receiving a null key, which it would
        ' reject with an exception.
        Dim invoke As String = devcom.CommunicationReference

        ' -- Reject remove when online
        If invoke IsNot Nothing _
            AndAlso mOnlineDtmList.ContainsKey(invoke) Then
            SharedResource.TraceEvent( _
                TraceEventType.Warning, 0, _
                "Now online, no removable")
            ' Removing an online child is refused; DisconnectRequest has to take it offline first.
            Return False
        End If

        Return True
    End Function

    Public Sub Abort(ByVal fieldbusFrame As String) Implements IFdtCommunication.Abort
        SharedResource.TraceEvent( _
        TraceEventType.Information, 0, _
        "IFdtCommunication::Abort")

        Dim namespaces(,) As String = _
            {{"fdt", "FDTDataTypesSchema.xml"}, _
             {"mb", "HITModbusAddressSchema.xml"}, _
                {"", "HITModbusCommunicationSchema.xml"}}
        ' The default namespace is the communication schema, so the FDT root and its command
        ' element need no prefix.
        Dim xdrdoc As New XdrXmlDocument( _
            namespaces, mCommMainImpl.SchemaPath)
        Dim ret As Boolean = _
            xdrdoc.LoadXmlDoc(fieldbusFrame)
        ' -- Exception by void fieldbusFrame or illegal format.
        If ret = False Then
            Throw New ArgumentException( _
                "fieldbusFrame")
        End If

        ' The first child element under FDT names the command. A frame for an online reference is
        ' forwarded only when that element is Abort, and unknown references return silently.
        Dim cmd As String = _
            xdrdoc.GetXmlChildTagName("//FDT")

        ' The value read is the communicationReference attribute, found anywhere in the frame, and
        ' it is the key of mOnlineDtmList.
        Dim systemTag As String = _
            xdrdoc.GetAttributeValue("//@communicationReference")

        If mOnlineDtmList.ContainsKey(systemTag) Then
            If cmd <> "Abort" Then
                Return
            End If

            ' Forward the abort request to the correct CommunicationElement
            ' if it exists.
            Dim channelCommunication As DeviceConnection = _
                mOnlineDtmList.Item(systemTag)

            ' Cancellation is left to the DeviceConnection; this channel keeps no per-request
            ' state to undo.
            channelCommunication.Abort()
        End If
    End Sub

    Private Function GetParentSystemTag(ByVal systemTag As String) As String()
        Dim tmplist As IList(Of String) = _
            New List(Of String)

        ' The container answers with an XML list of parent system tags. The result holds every
        ' systemTag attribute found under DtmParentList and is empty for a DTM without parents.
        Dim parentsxml As String = _
            CType(mCommMainImpl.FdtContainer, IFdtTopology).GetParentNodes(systemTag)

        Dim doc As XdrXmlDocument

        Dim schemas(,) As String = _
            New String(1, 1) {{"fdt", "FDTDataTypesSchema.xml"}, _
                {"", "DTMSystemTagListSchema.xml"}}

        doc = New XdrXmlDocument(schemas, mCommMainImpl.SchemaPath)

        Dim ret As Boolean = doc.LoadXmlDoc(parentsxml)

        If ret = False Then
            ' Invalid parent XML raises ArgumentException, which ConnectRequest does not catch.
            Throw New ArgumentException("fieldbusFrame")
        End If

        Dim parentlist() As String = _
            doc.GetAttributesValue("//DtmParentList/DtmSystemTagList/DtmSystemTag/@systemTag")

        Return parentlist
    End Function

#End Region

#Region "  IFdtCommunication  "

    ''' <summary>
    ''' Connect the device.
    ''' </summary>
    ''' <param name="callBack"></param>
    ''' <param name="invokeId"></param>
    ''' <param name="protocolId"></param>
    ''' <param name="fieldbusFrame"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ConnectRequest(ByVal callBack As IFdtCommunicationEvents, _
                                   ByVal invokeId As String, _
                                   ByVal protocolId As String, _
                                   ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.ConnectRequest
        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtCommunication::ConnectRequest")

        If callBack Is Nothing Then
            ' The callback is required because it becomes the connection's FdtCommunicationEvents
            ' further down.
            Throw New ArgumentNullException( _
                "callBack")
        End If

        ' -- Reject as Illegal command  -- Step1,2 Ex, Step4 
        If protocolId.ToLowerInvariant <> CommMainImpl.ModbusUSBUuid Then
            ' Only the argument is lower-cased before the comparison with ModbusUSBUuid, so an
            ' upper-case id from the caller still matches as long as the constant is lower case.
            SharedResource.TraceEvent( _
                TraceEventType.Warning, 0, _
                "Protocol unmatch")
            Return False
        End If

        ' -- Reject as Request not available because now Offline
        If mIsOpened = False Then
            ' Connections need an opened channel; this refusal shows up only in the trace log and
            ' as False.
            SharedResource.TraceEvent( _
                TraceEventType.Warning, 0, _
                "Now offline, we can not have connection")
            Return False
        End If

        ' Parse request.
        Dim namespaces(,) As String = _
            New String(3, 1) {{"fdt", "FDTDataTypesSchema.xml"}, _
                {"fdtparam", "DTMParameterSchema.xml"}, _
                {"mb", "HITModbusAddressSchema.xml"}, _
                {"", "HITModbusCommunicationSchema.xml"}}
        ' The four namespace pairs let the XPath below address fdt:systemTag and mb:ModbusUSB,
        ' while the ConnectRequest element itself sits in the default communication schema.
        Dim conreqdoc As New XdrXmlDocument( _
            namespaces, mCommMainImpl.SchemaPath)

        Dim ret As Boolean = _
            conreqdoc.LoadXmlDoc(fieldbusFrame)
        ' -- Exception by void fieldbusFrame or illegal format.
        If ret = False Then
            Throw New ArgumentException( _
                "fieldbusFrame")
        End If

        Dim systemTag As String = _
            conreqdoc.GetAttributeValue("//ConnectRequest/@fdt:systemTag")

        ' Result criteria
        Dim slaveadrs As String = _
            conreqdoc.GetAttributeValue("//ConnectRequest/mb:ModbusUSB/@slaveAddress")

        Dim usbid As String = _
            conreqdoc.GetAttributeValue("//ConnectRequest/mb:ModbusUSB/@slaveId")

        Dim usbHeaderStr As String = _
            conreqdoc.GetAttributeValue("//ConnectRequest/mb:ModbusUSB/@usbHeader")

        ' slaveAddress is mandatory. usbHeader is optional but must have an even number of
        ' characters, because it is converted two characters per byte further down, e.g. "A501"
        ' passes and "A50" throws.
        If String.IsNullOrEmpty(slaveadrs) _
            OrElse (Not String.IsNullOrEmpty(usbHeaderStr) _
                        AndAlso usbHeaderStr.Length Mod 2 <> 0) Then
            Throw New ArgumentException( _
                "fieldbusFrame.mb:ModbusUSB")
        End If

        Dim usbid_adrs As String
        ' Same four-part form that OnAddChild builds, e.g. slaveId "6699/15437/000000000001" and
        ' slaveAddress "3" give "6699/15437/000000000001/3".
        usbid_adrs = usbid & "/" & slaveadrs

        ' Process this connection request.
        Dim devcom As DeviceConnection

        If mLinkedDtmList.ContainsKey(systemTag) Then
            ' A linked child reuses the DeviceConnection created by OnAddChild, so the fields set
            ' below overwrite that shared instance.
            devcom = mLinkedDtmList(systemTag)
        Else
            Dim parents() As String = _
                GetParentSystemTag(systemTag)
            ' For the topologyScan
            If String.Compare(systemTag, "00000000-0000-0000-0000-000000000000") <> 0 _
            AndAlso parents.Length = 0 Then
                ' A connection for an unlinked DTM is allowed only for the all-zero system tag,
                ' which CheckDeviceModel also gives its probing connection, or for a DTM with
                ' parents in the topology. Anything else throws.
                Throw New ArgumentException("fieldbusFrame.systemTag")
            End If

            devcom = New DeviceConnection(Me, _
                                          Me)
            devcom.DeviceSystemTag = systemTag

        End If

        ' The online connections are copied under the resource lock, so this check does not
        ' iterate a list that Connect or Disconnect is changing. An identical four-part address is
        ' refused outright.
        For Each I As DeviceConnection In GetOnlineDtmSnapshot()
            If I.SlaveAddress = usbid_adrs Then
                CType(mCommMainImpl.FdtContainer, IDtmEvents). _
                    OnErrorMessage(mCommMainImpl.SystemTag, _
                                   My.Resources.Resources.ConflictSlaveAddress)

                SharedResource.TraceEvent(TraceEventType.Warning, 0, _
                                          "The address is conflicted")
                Return False
            End If

            ' Second rule, on the device part alone: if another linked child is already online on
            ' the same vendor/product/serial, a linked child is refused even at a different unit
            ' address. Connections for unlinked DTMs pass this rule.
            Dim adr() As String = I.SlaveAddress.Split("/"c)
            Dim usbidtmp As String = _
                adr(0) & "/" & adr(1) & "/" & adr(2)

            If usbidtmp = usbid AndAlso _
               mLinkedDtmList.ContainsKey(systemTag) AndAlso _
               mLinkedDtmList.ContainsKey(I.DeviceSystemTag) Then
                CType(mCommMainImpl.FdtContainer, IDtmEvents). _
                    OnErrorMessage(mCommMainImpl.SystemTag, _
                                   My.Resources.Resources.ConflictSlaveAddress)

                SharedResource.TraceEvent(TraceEventType.Warning, 0, _
                                          "The USB ID is conflicted")
                Return False

            End If
        Next

        devcom.FdtCommunicationEvents = callBack

        devcom.SlaveAddress = usbid_adrs

        ' Cleared first so that a request without usbHeader does not keep the header of an earlier
        ' connect on the same instance.
        devcom.MessageHeaderByte = Nothing

        If Not String.IsNullOrEmpty(usbHeaderStr) Then
            Dim usbHeaderLen As Integer = usbHeaderStr.Length \ 2

            Dim usbHeaderArray(usbHeaderLen - 1) As Byte
            usbHeaderArray.Initialize()

            For m As Integer = 0 To usbHeaderLen - 1
                ' Two hex characters per byte, e.g. "A501" becomes &HA5, &H01. A non-hex character
                ' makes Convert.ToByte throw FormatException out of this method.
                usbHeaderArray(m) = Convert.ToByte(usbHeaderStr.Substring(m * 2, 2), 16)
            Next

            devcom.MessageHeaderByte = usbHeaderArray
        End If

        Dim task As New SingleTask("Category:Connect")
        task.Argument = Nothing
        task.CallbackDelegate = Nothing
        task.StrategyDelegate = AddressOf devcom.Connect
        ' True only means the connect task was queued under the caller's invoke id; devcom.Connect
        ' runs later on the thread manager.
        mCommMainImpl.ThreadManager.Start( _
            invokeId, task)
        Return True

    End Function

#End Region

#Region "  IFdtCommunication.DisconnectRequest()  "

    Public Function DisconnectRequest(ByVal invokeId As String, ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.DisconnectRequest
        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtCommunication::DisconnectRequest")

        Dim namespaces(,) As String = _
            New String(3, 1) {{"fdt", "FDTDataTypesSchema.xml"}, _
                {"fdtparam", "DTMParameterSchema.xml"}, _
                {"mb", "HITModbusAddressSchema.xml"}, _
                {"", "HITModbusCommunicationSchema.xml"}}
        Dim xdrdoc As _
            XdrXmlDocument = New XdrXmlDocument(namespaces, _
                                                mCommMainImpl.SchemaPath)

        Dim ret As Boolean = _
            xdrdoc.LoadXmlDoc(fieldbusFrame)
        ' -- Exception by void fieldbusFrame or illegal format.
        If ret = False Then
            Throw New ArgumentException("fieldbusFrame")
        End If

        ' The communicationReference is the key under which Connect placed the connection in
        ' mOnlineDtmList.
        Dim systemTag As String = _
            xdrdoc.GetAttributeValue( _
                "//DisconnectRequest/@communicationReference")

        ' -- Reject as Disconnect is not necesary by a non-connect Device
        If mOnlineDtmList.ContainsKey(systemTag) = False Then
            ' Disconnecting a reference that is not online is refused rather than treated as
            ' already done.
            SharedResource.TraceEvent( _
                TraceEventType.Warning, 0, _
                "Now offline, disconnect is not necesary")
            SharedResource.TraceEvent( _
                TraceEventType.Verbose, 0, _
                "The communicationReference is " & ChrW(13) & systemTag)

            Return False
        End If

        Dim devcom As DeviceConnection = _
            mOnlineDtmList(systemTag)

        Dim scheduler As New SingleTask("Category:Disconnect")
        scheduler.Argument = Nothing
        scheduler.StrategyDelegate = AddressOf devcom.Disconnect
        ' The actual close runs later in devcom.Disconnect on the thread manager; True only means
        ' it was queued.
        mCommMainImpl.ThreadManager.Start( _
            invokeId, scheduler)
        Return True
    End Function

#End Region

#Region "  IFdtCommunication.GetSupportedProtocols()  "

    Public Function GetSupportedProtocols() As String Implements IFdtCommunication.GetSupportedProtocols
        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtCommunication::GetSupportedProtocols")

        Dim response As String

        ' The only bus category announced is this channel's Modbus USB protocol id and name.
        response = cSupportedProtocolResponse.Replace("@protocolId@", CommMainImpl.ModbusUSBUuid)
        response = response.Replace("@protocolName@", CommMainImpl.ModbusUSBName)

        Return response
    End Function

#End Region

#Region "  IFdtCommunication.SequenceBegin()  "

    ''' <summary>
    ''' Starts a data transfer sequence.
    ''' </summary>
    ''' <param name="fieldbusFrame"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SequenceBegin(ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.SequenceBegin
        SharedResource.TraceEvent( _
           TraceEventType.Information, 0, _
           "IFdtCommunication::SequenceBegin")
        ' Sequences are not supported: this call, SequenceEnd and SequenceStart all log and return
        ' False for any frame.
        Return False
    End Function

#End Region

#Region "  IFdtCommunication.SequenceEnd()  "

    Public Function SequenceEnd(ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.SequenceEnd
        SharedResource.TraceEvent( _
           TraceEventType.Information, 0, _
           "IFdtCommunication::SequenceEnd")
        Return False
    End Function

#End Region

#Region "  IFdtCommunication.SequenceStart()  "

    Public Function SequenceStart(ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.SequenceStart
        SharedResource.TraceEvent( _
           TraceEventType.Information, 0, _
           "IFdtCommunication::SequenceStart")
        Return False
    End Function

#End Region

#Region "  IFdtCommunication.TransactionRequest  "

    Public Function TransactionRequest(ByVal invokeId As String, ByVal fieldbusFrame As String) As Boolean Implements IFdtCommunication.TransactionRequest

        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtCommunication::TransactionRequest at " & _
            DateTime.Now.TimeOfDay.ToString())

        Dim regexp As String

        ' Get Fdt command from request frame
        regexp = "<FDT[^>]*>[^<]*<(\w+)[\s\S]*?communicationReference\s*=\s*""([0-9a-fA-F-]+)"""
        ' Captures the first element name after the FDT root and the first communicationReference
        ' attribute after it (hex digits and hyphens only). For example, "<FDT ...><ReadCoilsReq
        ' communicationReference="ab-12" .../>" yields "ReadCoilsReq" and "ab-12". A frame without
        ' that shape is logged and rejected with ArgumentException.
        Dim reg1 As New System.Text.RegularExpressions.Regex(regexp)
        Dim match1 As System.Text.RegularExpressions.Match
        match1 = reg1.Match(fieldbusFrame)
        If match1.Success = False Then
            SharedResource.TraceEvent( _
                TraceEventType.Error, 0, fieldbusFrame)
            Throw New ArgumentException( _
                "fieldbusFrame")
        End If

        Dim fdtCommand As String = _
            match1.Groups.Item(1).Value

        Dim communicationReference As String = _
            match1.Groups.Item(2).Value

        ' An unknown or offline reference returns False instead of throwing.
        If mOnlineDtmList.ContainsKey(communicationReference) = False Then
            SharedResource.TraceEvent( _
                TraceEventType.Warning, 0, _
                "No connected")
            SharedResource.TraceEvent( _
                TraceEventType.Verbose, 0, _
                "The communicationReference is " & ChrW(13) & _
                communicationReference)

            Return False
        End If

        Dim devcom As DeviceConnection = _
            mOnlineDtmList(communicationReference)

        ' The task is named after the communication reference; the thread manager receives the
        ' caller's invoke id only when the task is started at the end.
        Dim singletask As New SingleTask(communicationReference)

        ' PduData accumulates the request bytes through its += operator. objectCount carries what
        ' MakeCommResponse later needs to size or trim the reply.
        Dim req As New PduData()

        Select Case fdtCommand

            ' ReadCoilReq
            ' #define ZPDU_MODICONMODBUS_FC_READ_COIL_STATUS              (UINT8  )0x01
            '#define ZPDU_MODICONMODBUS_READ_COIL_STATUS_REQ_BYTE_NUMBER (UINT32 )5
            '#define ZPDU_MODICONMODBUS_IX_READ_COIL_STATUS_REQ_START    (UINT32 )1
            '#define ZPDU_MODICONMODBUS_IX_READ_COIL_STATUS_REQ_QUANTITY (UINT32 )3
            Case "ReadCoilsReq"
                ' Repeating the alternation twice lets startAddress and quantity appear in either
                ' order. Addresses in the frame are 1-based: 0 is rejected and the value is
                ' decremented. For example, startAddress 1 and quantity 10 give function 1,
                ' address 0, quantity 10 and objectCount 10.
                regexp = "<ReadCoilsReq\s(?:[^>]*startAddress\s*=\s*""(\d+)""|[^>]*quantity\s*=\s*""(\d+)""){2}"
                Dim reg2 As New System.Text.RegularExpressions.Regex(regexp)
                Dim match2 As System.Text.RegularExpressions.Match
                match2 = reg2.Match(fieldbusFrame)

                If match2.Success = False _
                OrElse match2.Groups.Item(1).Value = "0" _
                OrElse match2.Groups.Item(2).Value = "0" Then
                    Throw New ArgumentException( _
                        "fieldbusFrame.ReadCoilsReq")
                End If

                ' UInt16.Parse throws OverflowException above 65535, and the zero check before it
                ' keeps the subtraction from going below zero.
                Dim adr As UInt16 = _
                CType(UInt16.Parse(match2.Groups.Item(1).Value) - 1, UInt16)

                req += CType(1, Byte)
                req += CType(adr, UInt16)
                req += UInt16.Parse(match2.Groups.Item(2).Value)
                ' MakeCommResponse uses this count to check that the reply has enough coil bits
                ' and to cut the bit string to exactly this length.
                req.objectCount = UInt16.Parse(match2.Groups.Item(2).Value)

                singletask.Argument = req
                ' Overload function need to specify the address of the
                ' variable instead of method name.
                singletask.StrategyDelegate = AddressOf devcom.Transaction

            Case "ReadHoldingRegistersReq"
                '#define ZPDU_MODICONMODBUS_FC_READ_HOLDING_REG          (UINT8 )0x03
                '#define ZPDU_MODICONMODBUS_READ_HOLDING_REG_REQ_BYTE_NUMBER (UINT32 )5
                '#define ZPDU_MODICONMODBUS_IX_READ_HOLDING_REG_REQ_START    (UInt32 )1
                '#define ZPDU_MODICONMODBUS_IX_READ_HOLDING_REG_REQ_QUANTITY (UInt32 )3
                regexp = "ReadHoldingRegistersReq\s(?:[^>]*startAddress\s*=\s*""(\d+)""|[^>]*quantity\s*=\s*""(\d+)""){2}"
                Dim reg2 As New System.Text.RegularExpressions.Regex(regexp)

                Dim match2 As System.Text.RegularExpressions.Match
                match2 = reg2.Match(fieldbusFrame)

                If match2.Success = False _
                OrElse match2.Groups.Item(1).Value = "0" _
                OrElse match2.Groups.Item(2).Value = "0" Then
                    Throw New ArgumentException( _
                        "fieldbusFrame.ReadHoldingRegistersReq")
                End If

                Dim adr As UInt16 = _
                CType(UInt16.Parse(match2.Groups.Item(1).Value) - 1, UInt16)

                ' Same 1-based rule as for coils, with function 3, e.g. startAddress 100 and
                ' quantity 2 give function 3, address 99, quantity 2. objectCount is set, but the
                ' holding-register reply is sized by its own byte count.
                req += CByte(3)
                req += adr
                req += UInt16.Parse(match2.Groups.Item(2).Value)
                req.objectCount = UInt16.Parse(match2.Groups.Item(2).Value)

                singletask.Argument = req

                singletask.StrategyDelegate = AddressOf devcom.Transaction

            Case "WriteSingleCoilReq"
                '#define ZPDU_MODICONMODBUS_FC_WRITE_SINGLE_COIL             (UINT8 )0x05
                '#define ZPDU_MODICONMODBUS_WRITE_SINGLE_COIL_REQ_BYTE_NUMBER (UINT32 )5
                '#define ZPDU_MODICONMODBUS_IX_WRITE_SINGLE_COIL_REQ_OUT_ADR (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_WRITE_SINGLE_COIL_REQ_BYTE_VAL (UINT32 )3
                '#define ZPDU_MODICONMODBUS_WRITE_SINGLE_COIL_REQ_BYTE_ON    (UINT8  )0xFF
                '#define ZPDU_MODICONMODBUS_WRITE_SINGLE_COIL_REQ_BYTE_OFF   (UINT8  )0x00

                regexp = "WriteSingleCoilReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*singleCoilValue\s*=\s*""(\d+)""){2}"
                ' Only digits are accepted as the coil value, and only its first character is
                ' appended, as a Char, after function 5 and the 0-based address.
                Dim reg2 As New System.Text.RegularExpressions.Regex(regexp)

                Dim match2 As System.Text.RegularExpressions.Match
                match2 = reg2.Match(fieldbusFrame)

                If match2.Success = False _
                OrElse match2.Groups.Item(1).Value = "0" _
                OrElse match2.Groups.Item(2).Value = "" Then
                    Throw New ArgumentException( _
                        "fieldbusFrame.WriteSingleCoilReq")
                End If

                Dim adr As UInt16 = _
                CType(UInt16.Parse(match2.Groups.Item(1).Value) - 1, UInt16)

                req += CType(5, Byte)
                req += adr
                ' Coil value shall be encoded by binary string like "0000_1010"
                req += match2.Groups.Item(2).Value.Chars(0)

                ' No count is needed here: the reply is checked by comparing its echoed bytes with
                ' the request.
                req.objectCount = 0

                singletask.Argument = req

                singletask.StrategyDelegate = AddressOf devcom.Transaction

            Case "WriteSingleRegisterReq"
                '#define ZPDU_MODICONMODBUS_FC_WRITE_SINGLE_REG             (UINT8 )0x06
                '#define ZPDU_MODICONMODBUS_WRITE_SINGLE_REG_REQ_BYTE_NUMBER (UINT32 )5
                '#define ZPDU_MODICONMODBUS_IX_WRITE_SINGLE_REG_REQ_OUT_ADR (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_WRITE_SINGLE_REG_REQ_BYTE_VAL (UINT32 )3

                regexp = "WriteSingleRegisterReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*singleRegister\s*=\s*""(\w+)""){2}"

                ' The value is taken as four characters per register, and the check below refuses
                ' anything else, e.g. "0201" passes and "020" throws. How the string itself is
                ' encoded is left to PduData's += operator.
                Dim reg2 As New System.Text.RegularExpressions.Regex(regexp)
                Dim match2 As System.Text.RegularExpressions.Match
                match2 = reg2.Match(fieldbusFrame)

                ' --- Form check
                '   1)the request element in the request frame has output value and output address.
                '   2)the output value has multiple of 4. (Indicate Register Count, one register has 4 ascii vector)
                If match2.Success = False _
                OrElse match2.Groups.Item(1).Value = "0" _
                OrElse String.IsNullOrEmpty(match2.Groups.Item(2).Value) _
                OrElse match2.Groups.Item(2).Value.Length Mod 4 <> 0 Then
                    Throw New ArgumentException( _
                        "fieldbusFrame.WriteSingleRegisterReq")
                End If

                ' --- Comvert target address from string to ushort.(1-origin -> 0-origin )
                Dim adr As UInt16 = _
                CType(UInt16.Parse(match2.Groups.Item(1).Value) - 1, UInt16)

                ' --- Build Request PDU
                req += CType(6, Byte)                     ' Function code
                req += adr                                ' Start Address
                ' Register value shall be encoded by Hexa string like "0201"
                req += match2.Groups.Item(2).Value          ' Data area

                req.objectCount = 0

                ' --- form the argument to a task.
                singletask.Argument = req
                ' --- Select a method to transact from the argument.
                singletask.StrategyDelegate = AddressOf devcom.Transaction

            Case "DiagnosticsReq"
                '#define ZPDU_MODICONMODBUS_FC_DIAGNOSTICS_ECHO              (UINT8 )0x08
                '#define ZPDU_MODICONMODBUS_DIAGNOSTICS_ECHO_REQ_BYTE_NUMBER (UINT32 )3

                '#define ZPDU_MODICONMODBUS_IX_DIAGNOSTICS_ECHO_REQ_SUB      (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_DIAGNOSTICS_ECHO_REQ_DATA     (UINT32 )3

                '                 <xsd:element name = "DiagnosticsReq" >
                '                    <xsd:complexType>
                '                        <xsd:attribute name = "diagnosticsSubFct" type = "xsd:hexBinary" use = "required"/>
                '                        <xsd:attribute name = "diagnosticsData" type = "xsd:hexBinary" use = "optional"/>
                '                    </xsd:complexType>
                '                </xsd:element>

                ' #<DiagnosticsReq diagnosticsSubFct="5555"/>
                regexp = "DiagnosticsReq\s(?=[^>]*diagnosticsSubFct\s*=\s*""(\w+)"")(?:[^>]*diagnosticsData\s*=\s*""(\w+)"")?"


                ' The lookahead requires diagnosticsSubFct anywhere in the tag without consuming
                ' it. diagnosticsData is optional; when it is absent, group 2 is empty, which has
                ' even length and passes.
                Dim reg2 As New System.Text.RegularExpressions.Regex(regexp)
                Dim match2 As System.Text.RegularExpressions.Match
                match2 = reg2.Match(fieldbusFrame)

                If match2.Success = False _
                OrElse match2.Groups.Item(2).Value.Length Mod 2 <> 0 Then
                    Throw New ArgumentException( _
                        "fieldbusFrame.DiagnosticsReq")
                End If

                req += CType(8, Byte)
                ' The sub-function is read as hex into a UInt16, e.g. "5555" becomes &H5555.
                ' objectCount is the number of data bytes, e.g. "0A0B" gives 2, and
                ' MakeCommResponse copies that many bytes back from the echo.
                req += Convert.ToUInt16(match2.Groups.Item(1).Value, 16)
                req += match2.Groups.Item(2).Value

                req.objectCount = _
                    CInt(match2.Groups.Item(2).Value.Length / 2)

                ' Form a task for the transaction
                singletask.Argument = req
                singletask.StrategyDelegate = AddressOf devcom.Transaction

            Case "WriteMultipleCoilsReq"
                '#define ZPDU_MODICONMODBUS_FC_WRITE_MULTIPLE_COIL         (UInt8  )0x0F
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_COIL_REQ_OUT_ADR (UInt32 )1
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_COIL_REQ_COIL_QTY (UInt32 )3
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_COIL_REQ_BYTE_QTY (UInt32 )5
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_COIL_REQ_COIL_VALUE (UInt32 )6

                '<xsd:element name = "WriteMultipleCoilsReq" >
                '    <xsd:complexType >
                '        < xsd:attribute name = "outputAddress" type = "xsd:unsignedShort" use = "required" />
                '        < xsd:attribute name = "multipleCoilValues" type = "xsd:string" use = "optional" />
                '    </xsd:complexType>
                '</xsd:element>

                'Input sample: <WriteMultipleCoilsReq outputAddress="16" multipleCoilValues="1110000000121111"/>
                regexp = "WriteMultipleCoilsReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|" _
                    & "[^>]*multipleCoilValues\s*=\s*""(\d+)""){2}"
                ' Digits only; each character is one coil. The quantity written is therefore the
                ' string length, and the characters themselves follow the byte count as a Char
                ' array, e.g. "1011" gives quantity 4.
                Dim reg2 As New System.Text.RegularExpressions.Regex(regexp)

                Dim match2 As System.Text.RegularExpressions.Match
                match2 = reg2.Match(fieldbusFrame)
                If match2.Success = False _
                OrElse match2.Groups.Item(1).Value = "0" _
                OrElse match2.Groups.Item(2).Value = "" Then
                    Throw New ArgumentException( _
                        "fieldbusFrame.WriteMultipleCoilsReq")
                End If

                ' Build PDU request
                Dim adr As UInt16 = _
                    CType(UInt16.Parse(match2.Groups.Item(1).Value) - 1, UInt16)
                req += CType(15, Byte)                                      ' function code for WriteMultipleCoils
                req += adr                                                  ' Start address
                req += CType(match2.Groups.Item(2).Value.Length, UInt16)    ' Coil quantity. To be same with MultipleCoilValue length
                ' The byte count is rounded up to whole bytes of 8 coils. For
                ' example, 16 coil characters give (16 + 7) \ 8 = 2, 17 give 3, and a single
                ' coil gives 1.
                req += CType((match2.Groups.Item(2).Value.Length + 7) \ 8, Byte)  ' ByteCount
                req += match2.Groups.Item(2).Value.ToCharArray()
                req.objectCount = 0

                ' Form a task for the transaction
                singletask.Argument = req
                singletask.StrategyDelegate = AddressOf devcom.Transaction


            Case "WriteMultipleRegistersReq"
                '#define ZPDU_MODICONMODBUS_FC_WRITE_MULTIPLE_REG         (UINT8 )0x10
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_REG_REQ_OUT_ADR (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_REG_REQ_REG_QTY (UINT32 )3
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_REG_REQ_BYTE_QTY (UINT32 )5
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_REG_REQ_REG_VALUE (UINT32 )6
                regexp = "WriteMultipleRegistersReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*registerValues\s*=\s*""(\w+)""){2}"
                ' Four hex characters per register, e.g. registerValues "00010002" gives a
                ' register count of 8 \ 4 = 2 and a data length of 8 \ 2 = 4 bytes.
                Dim reg2 As New System.Text.RegularExpressions.Regex(regexp)

                Dim match2 As System.Text.RegularExpressions.Match
                match2 = reg2.Match(fieldbusFrame)

                ' --- Form check
                '   1)the request element in the request frame has output value and output address.
                '   2)the output value has multiple of 4. (Indicate Register Count, one register has 4 ascii vector)
                If match2.Success = False _
                OrElse match2.Groups.Item(1).Value = "0" _
                OrElse match2.Groups.Item(2).Value = "" _
                OrElse match2.Groups.Item(2).Value.Length Mod 4 <> 0 Then
                    Throw New ArgumentException( _
                        "fieldbusFrame.WriteMultipleRegistersReq")
                End If

                ' --- Build Request PDU
                Dim adr As UInt16 = _
                    CType(UInt16.Parse(match2.Groups.Item(1).Value) - 1, UInt16)    ' Start Address
                req += CType(16, Byte)                                      ' Function code
                req += adr                                                  ' Start address
                req += CType(match2.Groups.Item(2).Value.Length \ 4, UInt16)        ' Summary of written register count
                req += CType(match2.Groups.Item(2).Value.Length \ 2, Byte)          ' Data length
                req += match2.Groups.Item(2).Value                          ' Data area
                req.objectCount = 0

                ' --- form the argument to a task.
                singletask.Argument = req
                ' --- Select a method to transact from the argument.
                singletask.StrategyDelegate = AddressOf devcom.Transaction

            Case "ReadDeviceIdentificationReq"
                '#define ZPDU_MODICONMODBUS_FC_URDI                       (UINT8 )0x2B
                '#define ZPDU_MODICONMODBUS_MEI_TR_CODE_URDI              (UINT8 )0x0E
                '#define ZPDU_MODICONMODBUS_READ_DEV_ID_CODE              (UINT8 )0x01
                '#define ZPDU_MODICONMODBUS_IX_URDI_REQ_MEI_TR_TYPE       (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_URDI_REQ_READ_DEV_ID_CODE  (UINT32 )2
                '#define ZPDU_MODICONMODBUS_IX_URDI_REQ_OBJ_ID            (UINT32 )3

                regexp = "ReadDeviceIdentificationReq\s(?:[^>]*readDeviceIdCode\s*=\s*""(\w+)""|[^>]*objectId\s*=\s*""(\w+)""){2}"
                ' Both attributes must be present, in either order. readDeviceIdCode is parsed as
                ' decimal and objectId as hex, each into one byte after function &H2B and MEI type
                ' &HE. For example, code "1" and objectId "0" give 2B 0E 01 00; a value above 255
                ' throws OverflowException.
                Dim reg As New System.Text.RegularExpressions.Regex( _
                    regexp)
                Dim match As System.Text.RegularExpressions.Match
                match = reg.Match(fieldbusFrame)

                With match
                    If .Success = False Then
                        Throw New ArgumentException( _
                            "fieldbusFrame.ReadDeviceIdentificationReq")
                    End If

                    ' readDeviceIdCode: Object select parameter, objectId: specified id for the extended data
                    req += CType(&H2B, Byte)
                    req += CType(&HE, Byte)
                    req += Byte.Parse(.Groups.Item(1).Value, System.Globalization.NumberStyles.Integer)
                    req += Byte.Parse(.Groups.Item(2).Value, System.Globalization.NumberStyles.AllowHexSpecifier)
                    req.objectCount = 0

                    ' --- form the argument to a task.
                    singletask.Argument = req
                    ' --- Select a method to transact from the argument.
                    singletask.StrategyDelegate = AddressOf devcom.Transaction
                End With

            Case "PrivateModbusReq"
                ' The private request bypasses PduData. Its hex text becomes raw bytes, e.g.
                ' "A1B2" gives &HA1, &HB2, and devcom.TransactionPrivate receives them as they
                ' are.
                Dim reg As New System.Text.RegularExpressions.Regex( _
                    "<PrivateModbusReq\s[^>]*privateRequest\s*=\s*""(\w+)""")
                Dim match As System.Text.RegularExpressions.Match = _
                    reg.Match(fieldbusFrame)

                If match.Success = False _
                OrElse match.Groups.Item(1).Value.Length Mod 2 <> 0 Then
                    Throw New ArgumentException( _
                        "fieldbusFrame.PrivateModbusReq")
                End If

                If match.Groups.Item(1).Value.Length Mod 2 <> 0 Then
                    Throw New ArgumentException( _
                        "fieldbusFrame.privateRequest")
                End If

                Dim outDataLightLen As Integer = _
                    CInt(match.Groups.Item(1).Value.Length / 2)
                Dim outputData(outDataLightLen - 1) As Byte
                For m As Integer = 0 To outDataLightLen - 1
                    outputData(m) = Convert.ToByte( _
                        match.Groups.Item(1).Value.Substring(m * 2, 2), _
                        16)
                Next m

                singletask.Argument = outputData
                singletask.StrategyDelegate = AddressOf devcom.TransactionPrivate

            Case Else
                ' Unsupported commands are refused with False, not an exception.
                SharedResource.TraceEvent( _
                    TraceEventType.Warning, 0, _
                    "No supported.")
                Return False
        End Select         'fdtCommand

        ' Back-pressure on the shared thread manager: with more than 160 tasks queued, the request
        ' is refused after parsing and nothing is started.
        If mCommMainImpl.ThreadManager.QueueCount > 160 Then
            Return False
        End If

        ' Register strategy class and start its thread.
        mCommMainImpl.ThreadManager.Start( _
            invokeId, singletask)

        Return True
    End Function

#End Region

#Region "  IFdtFunctionBlockData  "

    Public Function GetFBInstanceData(ByVal systemTag As String) As String Implements IFdtFunctionBlockData.GetFBInstanceData
        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtFunctionBlockData::GetFBInstanceData")

        ' The same empty FDT element under the fail-safe data schema is returned for every system
        ' tag.
        Dim fbidata As String = _
            "<?xml version=""1.0"" encoding=""utf-16"" ?>" _
            & "<FDT xmlns=""x-schema:FDTFailSafeDataSchema.xml"" " _
            & "xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""/>"

        Return fbidata
    End Function

    Public Function SelectFBInstance(ByVal systemTag As String) As Boolean Implements IFdtFunctionBlockData.SelectFBInstance
        SharedResource.TraceEvent( _
            TraceEventType.Information, 0, _
            "IFdtFunctionBlockData::SelectFBInstance")

        ' Selecting a function-block instance is not supported.
        Return False
    End Function

#End Region

#Region "  Property  "

    Friend Property ChannelName() As String
        Get
            Return mChannelTag
        End Get
        Set(ByVal value As String)
            ' Changing the name alters the second segment of GetChannelPath.
            mChannelTag = value
        End Set
    End Property

    Friend ReadOnly Property ChannelParameterNameList() As String()
        Get
            Return mChannelParameterNameList
        End Get
    End Property

    Friend ReadOnly Property ChannelParameterValueList() As _
    IDictionary(Of String, Draviria.DeviceSchema.Fdt_Variant)
        Get
            Return mChannelParameterValueList
        End Get
    End Property

    Friend ReadOnly Property LinkedDtmList() As _
    IDictionary(Of String, DeviceConnection) Implements IChannel.LinkedDtmList
        Get
            ' The live dictionary is returned, so callers that change it bypass the limit and
            ' duplicate checks of OnAddChild and ValidateAddChild.
            Return mLinkedDtmList
        End Get
    End Property

    Friend ReadOnly Property OnlineDtmList() As _
    IDictionary(Of String, DeviceConnection)
        Get
            ' The live online dictionary is returned without taking mCommResourceLock, unlike
            ' GetOnlineDtmSnapshot.
            Return mOnlineDtmList
        End Get
    End Property

    Friend ReadOnly Property ProtocolId() As String Implements IChannel.ProtocolId
        Get
            Return CommMainImpl.ModbusUSBUuid
        End Get
    End Property

    Friend ReadOnly Property ProtocolName() As String
        Get
            Return CommMainImpl.ModbusUSBName
        End Get
    End Property

#End Region

#Region "  IChannel  "

    ''' <summary>
    ''' Nothing to prepare here: setup happens in the constructor and in Open.
    ''' </summary>
    Friend Sub Init() Implements IChannel.Init

    End Sub

    ''' <summary>
    ''' Opens the channel and creates the lock for the USB communication resources.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function Open() As Boolean Implements IChannel.Open
        ' -- Initialize the lock object for the USB communication.
        mCommResourceLock = New System.Threading.AutoResetEvent(True)
        ' ConnectRequest and ScanRequest refuse work until this is set, and Close clears it again.
        mIsOpened = True
        Return True
    End Function

    Friend Function Close() As Boolean Implements IChannel.Close
        Dim time1 As Date
        Dim time2 As Date
        Dim ts As TimeSpan

        ' Close first asks any running scan to stop. It then waits up to 3000 ms for ScanDevice to
        ' clear mScaning, calling DoEvents on each pass so that pending window messages on the
        ' calling thread are processed meanwhile.
        mScanStop = True

        time1 = DateTime.Now
        time2 = DateTime.Now
        ts = TimeSpan.Zero
        While ts.TotalMilliseconds < _
            3000 AndAlso Not _
            String.IsNullOrEmpty(mScaning)
            time2 = DateTime.Now
            ts = time2.Subtract(time1)

            System.Windows.Forms.Application.DoEvents()
        End While

        ' The scan id is cleared after the wait whether or not the scan has ended.
        mScaning = String.Empty

        mIsOpened = False

        ' After Close the lock is gone, so Open must run again before any Connect, Send or
        ' Receive. A second Close (the channels are closed on release after going offline) finds none.
        If mCommResourceLock IsNot Nothing Then
            mCommResourceLock.Close()
            mCommResourceLock = Nothing
        End If
        ' Online entries are dropped without notifying their callbacks. Then every open handle is
        ' closed without reset and the handle list is emptied, leaving linked children registered
        ' for the next Open.
        mOnlineDtmList.Clear()

        For Each usbHandle As IntPtr In mUsbHandleList.Values
            UnsafeNativeMethods.UsbClose(usbHandle, False)
        Next
        mUsbHandleList.Clear()
        Return True
    End Function

    Friend Function Connect(ByVal conn As DeviceConnection, _
        ByRef response As String) As Boolean Implements IChannel.Connect

        Dim bResult As Boolean
        Dim ret As Boolean = False

        ' All channel operations share this AutoResetEvent with a 3000 ms wait, and a timeout
        ' answers BusyError. Once the lock is acquired, the Finally releases it on every path,
        ' including returns and exceptions.
        bResult = mCommResourceLock.WaitOne(3000, False)

        If Not bResult Then
            response = MakeCommErrResponse(conn, CommunicationErrorArgs.BusyError)
            Return False
        End If

        ' Exclusive process for a certain class
        Try
            ' Format check for device information.
            Dim busAddress As String = conn.SlaveAddress
            Dim infs As String() = _
            busAddress.Split("/"c)
            ' The address needs exactly four slash-separated parts, vendor/product/serial/unit. A
            ' wrong count throws into the Catch below and ends as InvalidTarget.
            If infs.Length <> 4 Then
                Throw New ArgumentException("SlaveAddress in response")
            End If

            Dim usbid_addr As String = _
            infs(0) & "/" _
            & infs(1) & "/" _
            & infs(2)

            ' If a system tag does not exist in mLinkedDtmList, that is a following connection request.
            ' So check if the USB device is already opened.
            ' Otherwise a child DTM request, a connection hasn't been opened yet.
            If String.Compare(conn.DeviceSystemTag, "00000000-0000-0000-0000-000000000000") <> 0 AndAlso _
                 Not mLinkedDtmList.ContainsKey(conn.DeviceSystemTag) Then
                ' Branch for a DTM that is neither linked nor the scanning connection, which
                ' ConnectRequest admits only when it has parents. It never opens the device
                ' itself: it goes online only when the device key already has a handle, and then
                ' shares that handle.
                SharedResource.TraceEvent( _
                    TraceEventType.Information, 0, _
                    "child following child")
                Dim hclo As Boolean
                hclo = mUsbHandleList.ContainsKey(usbid_addr)

                If hclo = True Then ' It's running then return ret as True
                    response = cConnectResponse.Replace( _
                        "@communicationReference@", _
                        conn.CommunicationReference)
                    mOnlineDtmList.Add( _
                        conn.CommunicationReference, conn)
                    ret = True
                Else
                    SharedResource.TraceEvent( _
                        TraceEventType.Error, 0, _
                        "Parent Device is no connection")
                    response = MakeCommErrResponse(conn, _
                                                   CommunicationErrorArgs.CommunicationDisconnected)
                End If

            Else
                SharedResource.TraceEvent( _
                    TraceEventType.Information, 0, _
                    "child")
                ' -- Open a USB device.
                ' -- NOTE: Invoking UsbOpen more than once, occurs a handle other than zero.
                Dim h As IntPtr
                ' Linked children and the scanning connection open the device from the vendor id,
                ' product id and serial text; a handle of -1 means failure. On success the handle
                ' is stored under the device key and the driver buffer is cleared before the
                ' connection goes online.
                h = UnsafeNativeMethods.UsbOpen( _
                        UShort.Parse(infs(0)), _
                        UShort.Parse(infs(1)), _
                        infs(2))

                If h <> New IntPtr(-1) Then
                    ' Add throws if the device key already has a handle; the Catch below turns
                    ' that into InvalidTarget.
                    mUsbHandleList.Add(usbid_addr, h)
                    UnsafeNativeMethods.UsbClearBuffer(h)

                    response = cConnectResponse.Replace( _
                        "@communicationReference@", _
                        conn.CommunicationReference)
                    mOnlineDtmList.Add( _
                        conn.CommunicationReference, conn)
                    ret = True
                Else
                    SharedResource.TraceEvent( _
                        TraceEventType.Error, 0, _
                        "To open is failed")
                    response = MakeCommErrResponse(conn, _
                                                   CommunicationErrorArgs.InvalidTarget)
                End If
            End If

        Catch ex As Exception
            ' Any exception, including a bad address format or an unparsable vendor or product id,
            ' is logged and answered with InvalidTarget.
            SharedResource.TraceEvent( _
                TraceEventType.Error, 0, _
                ex.Message & ChrW(13) & ex.StackTrace)
            response = MakeCommErrResponse(conn, _
                                           CommunicationErrorArgs.InvalidTarget)
            Return False
        Finally
            mCommResourceLock.Set()
        End Try

        Return ret
    End Function

    Friend Function Disconnect( _
        ByVal conn As DeviceConnection, _
        ByRef response As String, ByVal resetFlag As Boolean) As Boolean Implements IChannel.Disconnect

        Dim bResult As Boolean
        bResult = mCommResourceLock.WaitOne(3000, False)

        If Not bResult Then
            response = MakeCommErrResponse(conn, CommunicationErrorArgs.BusyError)
            Return False
        End If

        Dim ret As Boolean
        ' There is no Catch here: a malformed address or a failing native call propagates to the
        ' caller, while the Finally still releases the lock.
        Try
            ' Format check for device information.
            Dim busAddress As String = conn.SlaveAddress
            Dim infs As String() = _
            busAddress.Split("/"c)

            If infs.Length <> 4 Then
                Throw New ArgumentException( _
                    "SlaveAddress in response")
            End If

            Dim usbId_address As String = _
            infs(0) & "/" _
            & infs(1) & "/" _
            & infs(2)

            ' A child DTM disconnect <- Parent DTM disconnect.
            If (String.Compare(conn.DeviceSystemTag, "00000000-0000-0000-0000-000000000000") = 0) Or _
            mLinkedDtmList.ContainsKey(conn.DeviceSystemTag) Then
                ' A connection without DTM information instance is force disconnected.
                ' Ex.: Connection information for ScanningProgress.

                ' -- Free resource to this USB instance at the last DTM.
                ret = False
                ' Closing a device takes all of its connections offline: the requester and every
                ' online entry whose address begins with the device key and a slash. A failed
                ' UsbClose is only logged and the disconnect still counts as done. A device
                ' without a handle gives False and InvalidTarget.
                If mUsbHandleList.ContainsKey(usbId_address) Then
                    ' -- Close a USB device.
                    ret = _
                        UnsafeNativeMethods.UsbClose(mUsbHandleList.Item(usbId_address), resetFlag)

                    If ret = False Then
                        SharedResource.TraceEvent( _
                            TraceEventType.Warning, 0, _
                            "UsbClose is failed. it may incorrect the driver soft.")
                    End If

                    mUsbHandleList.Remove(usbId_address)
                    ' Mark as success.
                    ret = True

                    ' -- Remove device connection information from DTM information list.
                    If mOnlineDtmList.ContainsKey(conn.CommunicationReference) Then
                        mOnlineDtmList.Remove(conn.CommunicationReference)
                    End If

                    ' Remove the online child device information
                    Dim onlinedtmcopy(mOnlineDtmList.Count - 1) As DeviceConnection
                    ' Iterating over a copy lets entries be removed from the dictionary. The
                    ' trailing slash in the prefix matters: key "1/2/000000000001" removes
                    ' "1/2/000000000001/3" but not "1/2/0000000000012/3".
                    mOnlineDtmList.Values.CopyTo(onlinedtmcopy, 0)
                    For Each I As DeviceConnection In onlinedtmcopy
                        If I.SlaveAddress.StartsWith(usbId_address & "/") Then
                            mOnlineDtmList.Remove(I.CommunicationReference)
                        End If
                    Next
                End If

            Else
                ' If disconnect request for sub device and parent device is no connected,
                ' the HOST sends close request as disconnect to sub device

                ' Mark as success.
                ret = True
                ' Remove device connection information from DTM information list.
                If mOnlineDtmList.ContainsKey(conn.CommunicationReference) Then
                    ' An unlinked DTM only leaves the online list; the shared handle stays open
                    ' for the linked connection that opened it.
                    mOnlineDtmList.Remove(conn.CommunicationReference)
                End If
            End If

            If ret Then
                ' -- All procedures for disconnection is succeeded.
                response = cDisconnectResponse.Replace( _
                    "@communicationReference@", _
                    conn.CommunicationReference)
            Else
                response = MakeCommErrResponse(conn, _
                                               CommunicationErrorArgs.InvalidTarget)

            End If

        Finally
            mCommResourceLock.Set()
        End Try

        Return ret
    End Function

    Friend Function Send( _
        ByVal conn As DeviceConnection, _
        ByVal data() As Byte, ByRef errorResp As String) As Boolean Implements IChannel.Send

        Dim bResult As Boolean
        Dim success As Boolean = False

        errorResp = String.Empty

        bResult = mCommResourceLock.WaitOne(3000, False)

        If Not bResult Then
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.BusyError)
            Return False
        End If

        ' Exclusive process for a certain class
        Try
            ' Remove the existing message quueu, because a sending may be
            ' issued as the error state.
            If mReceivedMessageQueue.ContainsKey(conn.SlaveAddress) Then
                ' A parked reply for exactly this address is dropped before sending, so the
                ' Receive that follows cannot return an answer left over from an earlier exchange.
                mReceivedMessageQueue.Remove(conn.SlaveAddress)
            End If

            Dim outputBuffer() As Byte = data

            Dim busAddress As String = conn.SlaveAddress
            Dim infs As String() = _
            busAddress.Split("/"c)

            If infs.Length <> 4 Then
                Throw New ArgumentException( _
                "DeviceConnection.SlaveAddress")
            End If

            Dim usbid_addr As String = _
            infs(0) & "/" _
            & infs(1) & "/" _
            & infs(2)

            ' -- If USB device is open. 
            If mUsbHandleList.ContainsKey(usbid_addr) Then
                ' The send uses a 500 ms timeout and succeeds only when the driver reports every
                ' byte written. When the device has no handle, the method returns False with an
                ' empty errorResp.
                Dim transferedBytes As UInt32
                Dim timeout As UInt32 = 500   ' msec

                ' Send requested buffer.
                transferedBytes = _
                UnsafeNativeMethods.UsbSend( _
                    mUsbHandleList.Item(usbid_addr), outputBuffer, outputBuffer.Length, timeout)

                If transferedBytes = outputBuffer.Length Then
                    success = True
                Else
                    errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.CommunicationFailed)
                End If
            End If

        Catch ex As Draviria.ModbusComm.UnplugedException
            ' An unplug is answered with CommunicationDisconnected and rethrown, and the Finally
            ' still releases the lock. Other exceptions end as HardwareSpecificError and False.
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.CommunicationDisconnected)
            Throw
        Catch ex As Exception
            SharedResource.TraceEvent( _
                TraceEventType.Error, 0, _
                ex.Message & ChrW(13) & ex.StackTrace)
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.HardwareSpecificError)
            Return False
        Finally
            mCommResourceLock.Set()
        End Try

        Return success
    End Function

    Friend Function Receive(ByVal conn As DeviceConnection, _
        ByRef data() As Byte, ByRef errorResp As String) As Boolean Implements IChannel.Receive

        Dim bResult As Boolean
        Dim success As Boolean = False

        errorResp = String.Empty

        bResult = mCommResourceLock.WaitOne(3000, False)

        If Not bResult Then
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.BusyError)
            Return False
        End If

        ' Exclusive process for a certain class
        Try

            Dim busAddress As String = conn.SlaveAddress
            Dim infs As String() = _
            busAddress.Split("/"c)

            If infs.Length <> 4 Then Throw New ArgumentException("DeviceConnection.SlaveAddress")

            Dim usbid_addr As String = _
            infs(0) & "/" _
            & infs(1) & "/" _
            & infs(2)

            ' If the message has already exist, then return.
            If mReceivedMessageQueue.ContainsKey(conn.SlaveAddress) Then
                ' Replies read earlier for another unit on the same device are parked under the
                ' device key plus that unit id, which equals the waiting connection's full
                ' address. Such a reply is returned here without touching USB.
                data = mReceivedMessageQueue.Item(conn.SlaveAddress)
                mReceivedMessageQueue.Remove(conn.SlaveAddress)
                success = True
                Return True
            End If

            If mUsbHandleList.ContainsKey(usbid_addr) Then
                Dim messageHeaderSize As Integer = 0
                If conn.MessageHeaderByte IsNot Nothing Then
                    messageHeaderSize = conn.MessageHeaderByte.Length
                End If

                Dim timeout As UInt32 = 1000    ' msec
                Dim capacity As UInt32
                Dim bufC(63) As Byte         ' buf size for C language shall be large because of the string terminate character '\0'

                ' One read of up to 64 bytes with a 1000 ms timeout. The byte just after the
                ' connection's message header is the unit id, e.g. with a 2-byte header bufC(2) is
                ' compared with the fourth address part. Fewer than header plus 4 bytes fails with
                ' CommunicationFailed.
                capacity = _
                UnsafeNativeMethods.UsbReceive( _
                 mUsbHandleList.Item(usbid_addr), bufC, bufC.Length, timeout)

                If capacity >= messageHeaderSize + 4 Then
                    Dim unitid As Byte = CType(bufC(messageHeaderSize + 0), Byte)

                    If unitid = Byte.Parse(infs(3)) Then
                        ' The whole 64-byte buffer is handed back, not trimmed to the number of
                        ' bytes received.
                        data = bufC
                        success = True
                    Else
                        ' A reply for another unit is parked, keeping only the first per unit, and
                        ' this call fails with CommunicationFailed. The Return inside Try still
                        ' runs the Finally.
                        Dim messageid As String = _
                        usbid_addr & "/" & unitid.ToString

                        If mReceivedMessageQueue.ContainsKey(messageid) = False Then
                            mReceivedMessageQueue.Add(messageid, bufC)
                        End If

                        errorResp = MakeCommErrResponse(conn, _
                                                        CommunicationErrorArgs.CommunicationFailed)
                        Return False
                    End If

                Else
                    errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.CommunicationFailed)
                End If

            Else
                ' No handle for the device means it is not open, which is reported as
                ' CommunicationDisconnected.
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.CommunicationDisconnected)
            End If

        Catch ex As Draviria.ModbusComm.UnplugedException
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.CommunicationDisconnected)
            Throw

        Catch ex As Exception
            SharedResource.TraceEvent( _
                TraceEventType.Error, 0, _
                ex.Message & ChrW(13) & ex.StackTrace)
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.HardwareSpecificError)
            Return False

        Finally
            mCommResourceLock.Set()
        End Try

        Return success
    End Function

    '----------------------------------------------------------
    ' Sending private type data through USB
    ' type: 1. 1byte Vendor request
    '       2. N bytes data sending by Bulk-OUT
    '       3. Start Bulk-IN
    '       4. Stop Bulk-IN
    ' data: sending data
    '       1. 1byte Vendor request type
    '       2. N bytes data sending by Bulk-OUT
    '       3. Nothing
    '       4. Nothing
    '
    '----------------------------------------------------------
    Friend Function SendPrivate( _
        ByVal conn As DeviceConnection, _
        ByVal type As Integer, ByVal data As Object, _
        ByRef errorResp As String) As Boolean Implements IChannel.SendPrivate

        Dim bResult As Boolean
        Dim success As Boolean = False

        errorResp = String.Empty

        bResult = mCommResourceLock.WaitOne(3000, False)

        If Not bResult Then
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.BusyError)
            Return False
        End If

        ' Exclusive process for a certain class
        Try

            Dim busAddress As String = conn.SlaveAddress
            Dim infs As String() = _
                busAddress.Split("/"c)

            If infs.Length <> 4 Then Throw New ArgumentException( _
                "DeviceConnection.SlaveAddress")

            Dim usbid_addr As String = _
            infs(0) & "/" _
            & infs(1) & "/" _
            & infs(2)

            If mUsbHandleList.ContainsKey(usbid_addr) Then

                ' VendorRequest expects data to be one Byte. DataRequest expects a Byte array,
                ' sent like Send with a 500 ms timeout. BackgroundStart clears the driver buffer
                ' before starting bulk-in, and BackgroundStop clears it after stopping. Data of
                ' the wrong type raises InvalidCastException, caught below as
                ' HardwareSpecificError. Without a handle the method returns False with an empty
                ' errorResp.
                Select Case type

                    Case UsbRequestType.VendorRequest
                        success = UnsafeNativeMethods.UsbVendorRequest( _
                            mUsbHandleList.Item(usbid_addr), CType(data, Byte))

                        If success = False Then
                            errorResp = MakeCommErrResponse( _
                                conn, CommunicationErrorArgs.HardwareSpecificError, Nothing)

                        End If

                    Case UsbRequestType.DataRequest
                        Dim transferedBytes As UInt32
                        Dim timeout As UInt32 = 500   ' msec

                        ' Send requested buffer.
                        transferedBytes = _
                        UnsafeNativeMethods.UsbSend( _
                            mUsbHandleList.Item(usbid_addr), _
                            CType(data, Byte()), CType(data, Byte()).Length, timeout)

                        If transferedBytes = CType(data, Byte()).Length Then
                            success = True
                        Else
                            errorResp = MakeCommErrResponse( _
                                conn, CommunicationErrorArgs.CommunicationFailed)
                        End If

                    Case UsbRequestType.BackgroundStartRequest
                        UnsafeNativeMethods.UsbClearBuffer(mUsbHandleList.Item(usbid_addr))

                        success = UnsafeNativeMethods.Husbd_BulkStart(mUsbHandleList.Item(usbid_addr))

                    Case UsbRequestType.BackgroundStopRequest
                        success = UnsafeNativeMethods.Husbd_BulkStop(mUsbHandleList.Item(usbid_addr))

                        UnsafeNativeMethods.UsbClearBuffer(mUsbHandleList.Item(usbid_addr))

                    Case Else
                        ' -- Parameter validation exception
                        Throw New ArgumentException( _
                            "type")
                End Select
            End If

        Catch ex As Draviria.ModbusComm.UnplugedException
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.CommunicationDisconnected)
            Throw

        Catch ex As Exception
            SharedResource.TraceEvent( _
                TraceEventType.Error, 0, _
                ex.Message & ChrW(13) & ex.StackTrace)
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.HardwareSpecificError)
            Return False
        Finally
            ' -- End of exclusive process
            mCommResourceLock.Set()
        End Try

        Return success
    End Function

    Friend Function ReceivePrivate( _
        ByVal conn As DeviceConnection, ByVal size As UInt32, _
        ByRef data() As Byte, ByRef errorResp As String) As Boolean Implements IChannel.ReceivePrivate

        Dim bResult As Boolean
        Dim success As Boolean = False
        Dim usbid_addr As String = String.Empty

        errorResp = String.Empty

        bResult = mCommResourceLock.WaitOne(3000, False)

        If Not bResult Then
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.BusyError)
            Return False
        End If

        ' Exclusive process for a certain class
        Try

            Dim busAddress As String = conn.SlaveAddress
            Dim infs As String() = _
            busAddress.Split("/"c)

            If infs.Length <> 4 Then Throw _
                New ArgumentException("DeviceConnection.SlaveAddress")

            usbid_addr = _
            infs(0) & "/" _
            & infs(1) & "/" _
            & infs(2)

            If mUsbHandleList.ContainsKey(usbid_addr) Then
                Dim capacity As UInt32

                ' Reads up to size bytes with a 100 ms timeout and trims the array to what
                ' arrived. For example, size 64 with 10 bytes received returns 10 bytes, and
                ' nothing received gives an empty array.
                Dim timeout As UInt32 = 100 ' msec

                ' Receive trace datas.
                Dim bufC(CInt(size - 1)) As Byte

                capacity = _
                UnsafeNativeMethods.UsbReceive( _
                 mUsbHandleList.Item(usbid_addr), bufC, bufC.Length, timeout)

                ReDim Preserve bufC(CInt(capacity) - 1)
                data = bufC
                success = True
            Else
                errorResp = MakeCommErrResponse( _
                    conn, CommunicationErrorArgs.CommunicationDisconnected)
            End If

        Catch ex As Draviria.ModbusComm.UnplugedException
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.CommunicationDisconnected)
            Throw

        Catch ex As Exception
            SharedResource.TraceEvent( _
                TraceEventType.Error, 0, _
                ex.Message & ChrW(13) & ex.StackTrace)
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.HardwareSpecificError)
            Return False
        Finally
            ' -- End of exclusive process
            mCommResourceLock.Set()
        End Try

        Return success
    End Function

    Friend Function ReceivePrivateForBackground( _
        ByVal conn As DeviceConnection, ByVal size As UInt32, _
        ByRef data() As Byte, ByRef errorResp As String) As Boolean Implements IChannel.ReceivePrivateForBackground

        Dim bResult As Boolean
        Dim success As Boolean = False
        Dim usbid_addr As String = String.Empty

        errorResp = String.Empty

        bResult = mCommResourceLock.WaitOne(3000, False)

        If Not bResult Then
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.BusyError)
            Return False
        End If

        ' Exclusive process for a certain class
        Try

            Dim busAddress As String = conn.SlaveAddress
            Dim infs As String() = _
            busAddress.Split("/"c)

            If infs.Length <> 4 Then Throw _
                New ArgumentException("DeviceConnection.SlaveAddress")

            usbid_addr = _
            infs(0) & "/" _
            & infs(1) & "/" _
            & infs(2)

            If mUsbHandleList.ContainsKey(usbid_addr) Then
                Dim capacity As UInt32
                Dim retSize As UInt32

                Dim timeout As UInt32 = 100 ' msec
                ' Reads only when the driver already holds at least size bytes, with the pending
                ' count capped at 10944; otherwise data becomes an empty array. Both cases return
                ' True, so callers tell "nothing yet" by the length. For example, 300 pending with
                ' size 256 reads 300, while 200 pending returns empty.
                retSize = UnsafeNativeMethods.UsbReceivedSize( _
                        mUsbHandleList.Item(usbid_addr))

                If retSize > 10944 Then
                    retSize = 10944
                End If

                If retSize <> 0 AndAlso retSize >= size Then
                    Dim bufC(CInt(retSize - 1)) As Byte

                    capacity = _
                    UnsafeNativeMethods.UsbReceive( _
                     mUsbHandleList.Item(usbid_addr), bufC, bufC.Length, timeout)

                    data = bufC
                Else
                    ReDim Preserve data(-1)
                End If

                success = True
            Else
                errorResp = MakeCommErrResponse( _
                    conn, CommunicationErrorArgs.CommunicationDisconnected)
            End If

        Catch ex As Draviria.ModbusComm.UnplugedException
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.CommunicationDisconnected)
            Throw

        Catch ex As Exception
            SharedResource.TraceEvent( _
                TraceEventType.Error, 0, _
                ex.Message & ChrW(13) & ex.StackTrace)
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.HardwareSpecificError)
            Return False
        Finally
            ' -- End of exclusive process
            mCommResourceLock.Set()
        End Try

        Return success
    End Function

    '----------------------------------------
    ' --- Scan the DTMs behind the USB HOST
    '----------------------------------------
    Private Sub ScanDevice(ByVal invokeId As String, _
                           ByVal args As Object)
        ' mScaning marks the running scan for ScanRequest and Close; it is cleared only after the
        ' response has been delivered.
        mScaning = invokeId
        mScanStop = False

        Dim response As String
        Dim devResponse As String = String.Empty
        Dim ccom As IDtmEvents = CType(mCommMainImpl.FdtContainer, IDtmEvents)

        Dim usbid As String = String.Empty
        Dim usbid_adrs As String = String.Empty

        Try
            ' --- Detect USB device
            Dim mSearcher As New ManagementObjectSearcher
            ' The WMI query selects PnP entities whose class GUID is either of the two driver
            ' class GUIDs. The second backslash-separated part of each DeviceID is what gets
            ' matched against a translation-table UsbId.
            Dim pattern As String = "Select * From Win32_PnPEntity Where ClassGuid = '" & _
                                    UnsafeNativeMethods.UsbDriverClassGUID & "' Or ClassGuid = '" & _
                                    ObsoleteUnsafeMethods.UsbDriverClassGUID & "'"
            Dim objQuerry As New ObjectQuery(pattern)
            mSearcher.Query = objQuerry

            ' Calculate total progress value.
            mTotalScanningCount = _
                mSearcher.Get.Count * 254
            ' Progress counts address probes, 254 per found PnP device, e.g. two devices give a
            ' total of 508 steps. CheckDeviceModel advances the counter once per probed address
            ' and, when it finishes probing, sets it to exactly 254 past its starting value.
            mNowScanningCount = 0

            ccom.OnProgress( _
                mCommMainImpl.SystemTag, _
                "Scanning device on USB", _
                CShort(0), _
                True)

            ' --- For each found device in Windows-OS.
            For Each ObjWinPnp As ManagementObject In mSearcher.Get()
                ' --- Parse out VendorId and ProductId from the Usb device strings
                usbid = _
                    ObjWinPnp.Item( _
                    "DeviceID").ToString()
                Dim usbtok() As String = _
                    usbid.Split("\"c)

                If usbtok.Length < 3 Then
                    ' DeviceIDs with fewer than three backslash parts cannot carry vendor, product
                    ' and serial, so they are skipped.
                    Continue For
                End If

                ' --- Check if the found device is a supported product
                Dim checkUsb As UsbIdTranslationTable_UsbDevice
                For Each checkUsb In mTranslationTable.Items
                    If checkUsb.UsbId = usbtok(1) Then
                        ' CheckDeviceModel probes the units behind the device and returns a cloned
                        ' scan-device entry. It returns Nothing when the device is already online
                        ' or no table entry with manufacturer and device type matches.
                        Dim searchedDevice As _
                            UsbIdTranslationTable_ScanDevice = _
                            CheckDeviceModel(usbid, checkUsb)

                        If Not IsNothing(searchedDevice) Then
                            ' -- Build response Xml data
                            Dim devieVariantsBlock As String = String.Empty
                            For i As Integer = 0 To searchedDevice.Items.Length - 1
                                devieVariantsBlock &= String.Format( _
                                                cScanResponseVarItem, _
                                                searchedDevice.Items(i).Idref, _
                                                searchedDevice.Items(i).Value)
                            Next

                            ' The DeviceID is split on backslashes and ampersands, and the second
                            ' and third tokens are read as hex from their fifth character. For
                            ' example, "USB\VID_1A2B&PID_3C4D\SERIAL" gives vendor 6699, product
                            ' 15437 and serial "SERIAL".
                            Dim devadrs() As String = _
                                usbid.Split(New Char() {"\"c, "&"c})
                            Dim vendorId As String = _
                                Integer.Parse( _
                                devadrs(1).Substring(4), _
                                System.Globalization.NumberStyles.HexNumber).ToString
                            Dim productId As String = _
                                Integer.Parse( _
                                devadrs(2).Substring(4), _
                                System.Globalization.NumberStyles.HexNumber).ToString
                            Dim serial As String = devadrs(3)

                            ' -- In several USB(version with driver 5.01.04) usbid CAN'T contain a serial string.
                            If devadrs.Length <> 4 Then
                                ' Without a serial token the serial becomes the 12-digit
                                ' "000000000001", the same default that CheckDeviceModel uses.
                                serial = String.Format("{0:D12}", 1)
                            End If
                            usbid_adrs = vendorId & "/" & productId & "/" & serial

                            ' Slots {3}, {4} and {6} all receive the unit address that answered.
                            ' {5} gets the vendor/product/serial key that ConnectRequest later
                            ' expects as slaveId, {7} the table's USB header and {8} the variant
                            ' elements.
                            devResponse &= String.Format( _
                                cScanResponseItem, _
                                searchedDevice.ManufactureId, _
                                searchedDevice.DeviceTypeId, _
                                searchedDevice.SubDeviceType, _
                                searchedDevice.ResultModbusAddress, _
                                searchedDevice.ResultModbusAddress, _
                                usbid_adrs, _
                                searchedDevice.ResultModbusAddress, _
                                checkUsb.UsbHeader, _
                                devieVariantsBlock)

                        End If
                    End If

                    ' Increament
                    ccom.OnProgress( _
                        mCommMainImpl.SystemTag, _
                        "Scanning device on USB", _
                        CShort((mNowScanningCount * 100) / _
                               mTotalScanningCount), _
                        True)
                Next

            Next

        Catch ex As Exception
            ' Any exception, including the cancellation from CheckDeviceModel, is only logged.
            ' Completion is still signalled and the devices found so far are reported.
            SharedResource.TraceEvent( _
                TraceEventType.Error, 0, _
                ex.Message & ChrW(13) & ex.StackTrace)
        End Try

        ' -- Notify the topology scan complete
        ccom.OnProgress( _
            mCommMainImpl.SystemTag, _
            "Scanning device on USB", _
            CShort(100), _
            False)

        ' -- Call back the response
        response = cScanResponseFrame.Replace("@detectDeviceItems@", devResponse)

        ' The response is delivered under the scan's invoke id before mScaning is cleared, so
        ' Close keeps waiting until the callback has returned.
        ccom.OnScanResponse(invokeId, response)

        mScaning = String.Empty

    End Sub

    Friend Function MakeCommResponse( _
            ByVal conn As DeviceConnection, _
            ByVal respPdu() As Byte, ByVal reqPdu As PduData) As String Implements IChannel.MakeCommResponse

        Dim response As String = Nothing

        Const MODBUS_FC_READ_COIL_REQ_OFS As Integer = 0
        Const MODBUS_FC_READ_COIL_RSP_OFS As Integer = 0

        ' Dispatches on the reply's first byte, the function code, and normal replies fill the
        ' transact template. Codes with the high bit set (&H81 to &HAB) are Modbus exception
        ' replies, reported as ModbusExceptionRsp with the service name and the exception byte as
        ' two hex digits. For example, 83 02 gives modbusService="ReadHoldingRegisters"
        ' modbusExceptionCode="02". A failed length check gives a CommunicationError with
        ' InvalidTarget and the raw bytes.
        Select Case respPdu(MODBUS_FC_READ_COIL_REQ_OFS)
            Case &H1
                '#define ZPDU_MODICONMODBUS_FC_READ_COIL_STATUS              (UINT8  )0x01
                '#define ZPDU_MODICONMODBUS_READ_COIL_STATUS_REQ_BYTE_NUMBER (UINT32 )5
                '#define ZPDU_MODICONMODBUS_IX_READ_COIL_STATUS_REQ_START    (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_READ_COIL_STATUS_REQ_QUANTITY (UINT32 )3

                response = cTransactResponse.Replace( _
                    "@command@", "ReadCoilsRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                ' respPdu(1) is the byte count: the reply must hold that many bytes plus 2, and at
                ' least objectCount coil bits. Each byte yields 8 characters, least significant
                ' bit first. For example, 10 coils with reply 01 02 CD 01: CD gives "10110011", 01
                ' gives "10000000", and cutting to 10 gives "1011001110".
                If respPdu.Length >= respPdu(MODBUS_FC_READ_COIL_RSP_OFS + 1) + 2 AndAlso _
                (respPdu(MODBUS_FC_READ_COIL_RSP_OFS + 1) * 8) >= reqPdu.objectCount Then

                    Dim byteCount As Byte = respPdu(MODBUS_FC_READ_COIL_RSP_OFS + 1)
                    Dim coilValues As String = String.Empty
                    For byteIndex As Integer = 1 To byteCount
                        ' Insert binary string "0000_101" to def length vector.
                        Dim binstr As String = _
                            Convert.ToString(respPdu(MODBUS_FC_READ_COIL_RSP_OFS + 1 + byteIndex), 2)
                        binstr = binstr.PadLeft(8, "0"c)
                        Dim binchars() As Char = _
                            binstr.ToCharArray
                        Array.Reverse(binchars, 0, 8)
                        coilValues &= New String(binchars)
                    Next byteIndex

                    coilValues = coilValues.Substring(0, reqPdu.objectCount)

                    ' --- Attche the built partial response data to response data.
                    response = _
                    response.Replace("@attribute1@", _
                                     "multipleCoilValues=""" & coilValues & """")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H3
                '#define ZPDU_MODICONMODBUS_FC_READ_HOLDING_REG          (UINT8 )0x03
                '#define ZPDU_MODICONMODBUS_READ_HOLDING_REG_REQ_BYTE_NUMBER (UINT32 )5
                '#define ZPDU_MODICONMODBUS_IX_READ_HOLDING_REG_REQ_START    (Integer )1
                '#define ZPDU_MODICONMODBUS_IX_READ_HOLDING_REG_REQ_QUANTITY (UInteger )3
                response = cTransactResponse.Replace( _
                    "@command@", "ReadHoldingRegistersRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                ' Each data byte becomes two lower-case hex digits, e.g. 03 04 00 0A 01 FF gives
                ' registerValues="000a01ff". objectCount is not checked for this reply.
                If respPdu.Length >= respPdu(1) + 2 Then
                    Dim byteCount As Byte = respPdu(1)
                    Dim regValues As String = String.Empty

                    For regIndex As Integer = 1 To byteCount
                        regValues &= _
                        Convert.ToString(respPdu(regIndex + 1), 16).PadLeft(2, "0"c)
                    Next regIndex

                    ' --- Attche the built partial response data to response data.
                    response = _
                    response.Replace("@attribute1@", _
                                     "registerValues=""" & regValues & """")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H5
                '#define ZPDU_MODICONMODBUS_FC_WRITE_SINGLE_COIL             (UINT8 )0x05
                '#define ZPDU_MODICONMODBUS_WRITE_SINGLE_COIL_REQ_BYTE_NUMBER (UINT32 )5
                '#define ZPDU_MODICONMODBUS_IX_WRITE_SINGLE_COIL_REQ_OUT_ADR (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_WRITE_SINGLE_COIL_REQ_BYTE_VAL (UINT32 )3

                response = cTransactResponse.Replace( _
                    "@command@", "WriteSingleCoilRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                ' -- The response echoes the address and value of the request.
                If respPdu.Length >= 5 AndAlso _
                reqPdu.Compare(respPdu, 1, 4) Then
                    ' Success adds no attributes beyond the reference, so the placeholder is just
                    ' blanked; the same holds for the other write replies below.
                    response = _
                    response.Replace("@attribute1@", "")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H6
                '#define ZPDU_MODICONMODBUS_FC_WRITE_SINGLE_REG             (UINT8 )0x06
                '#define ZPDU_MODICONMODBUS_WRITE_SINGLE_REG_REQ_BYTE_NUMBER (UINT32 )5
                '#define ZPDU_MODICONMODBUS_IX_WRITE_SINGLE_REG_REQ_OUT_ADR (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_WRITE_SINGLE_REG_REQ_BYTE_VAL (UINT32 )3

                response = cTransactResponse.Replace( _
                    "@command@", "WriteSingleRegisterRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                ' -- The response echoes the address and value of the request.
                If respPdu.Length >= 5 AndAlso _
                reqPdu.Compare(respPdu, 1, 4) Then
                    response = _
                    response.Replace("@attribute1@", "")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H8
                '#define ZPDU_MODICONMODBUS_FC_DIAGNOSTICS_ECHO              (UINT8 )0x08
                '#define ZPDU_MODICONMODBUS_DIAGNOSTICS_ECHO_REQ_BYTE_NUMBER (UINT32 )3

                '#define ZPDU_MODICONMODBUS_IX_DIAGNOSTICS_ECHO_REQ_SUB      (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_DIAGNOSTICS_ECHO_REQ_DATA     (UINT32 )3

                '   <xsd:element name = "DiagnosticsRsp" >
                '        <xsd:complexType >
                '            < xsd:attribute name = "diagnosticsSubFct" type = "xsd:hexBinary" use = "required" />
                '            < xsd:attribute name = "diagnosticsData" type = "xsd:hexBinary" use = "required" />
                '        </xsd:complexType>
                '    </xsd:element>

                response = cTransactResponse.Replace( _
                    "@command@", "DiagnosticsRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                ' The reply needs the function code, two sub-function bytes and objectCount data
                ' bytes. For example, request data "0A0B" (objectCount 2) with reply 08 00 00 0A
                ' 0B gives diagnosticsSubFct="0000" diagnosticsData="0a0b".
                If respPdu.Length >= (3 + reqPdu.objectCount) Then
                    Dim attribData As String = String.Empty
                    attribData &= Convert.ToString(respPdu(MODBUS_FC_READ_COIL_RSP_OFS + 1), 16).PadLeft(2, "0"c)
                    attribData &= Convert.ToString(respPdu(MODBUS_FC_READ_COIL_RSP_OFS + 2), 16).PadLeft(2, "0"c)

                    Dim responseData As String = String.Empty

                    For i As Integer = 1 To reqPdu.objectCount
                        responseData &= Convert.ToString(respPdu(i + 2), 16).PadLeft(2, "0"c)
                    Next

                    ' --- Attche the built partial response data to response data.
                    response = _
                    response.Replace("@attribute1@", _
                                     "diagnosticsSubFct=""" & _
                                     attribData & """" & _
                                     " diagnosticsData=""" & _
                                     responseData & """")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &HF
                '#define ZPDU_MODICONMODBUS_FC_WRITE_MULTIPLE_COIL         (UINT8  )0x0F
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_COIL_REQ_OUT_ADR (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_COIL_REQ_COIL_QTY (UINT32 )3
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_COIL_REQ_BYTE_QTY (UINT32 )5
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_COIL_REQ_COIL_VALUE (UINT32 )6

                response = cTransactResponse.Replace( _
                    "@command@", "WriteMultipleCoilsRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                ' -- The response echoes the address and quantity of the request.
                If respPdu.Length >= 5 AndAlso _
                reqPdu.Compare(respPdu, 1, 4) Then
                    response = _
                    response.Replace("@attribute1@", "")

                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H10
                '#define ZPDU_MODICONMODBUS_FC_WRITE_MULTIPLE_REG         (UINT8 )0x10
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_REG_REQ_OUT_ADR (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_REG_REQ_REG_QTY (UINT32 )3
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_REG_REQ_BYTE_QTY (UINT32 )5
                '#define ZPDU_MODICONMODBUS_IX_WRITE_MULTIPLE_REG_REQ_REG_VALUE (UINT32 )6

                response = cTransactResponse.Replace( _
                    "@command@", "WriteMultipleRegistersRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                ' -- The response echoes the address and quantity of the request.
                If respPdu.Length >= 5 AndAlso _
                    reqPdu.Compare(respPdu, 1, 4) Then
                    response = _
                        response.Replace("@attribute1@", "")
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H2B
                '#define ZPDU_MODICONMODBUS_FC_URDI                       (UINT8 )0x2B
                '#define ZPDU_MODICONMODBUS_MEI_TR_CODE_URDI              (UINT8 )0x0E
                '#define ZPDU_MODICONMODBUS_READ_DEV_ID_CODE              (UINT8 )0x01
                '#define ZPDU_MODICONMODBUS_IX_URDI_REQ_MEI_TR_TYPE       (UINT32 )1
                '#define ZPDU_MODICONMODBUS_IX_URDI_REQ_READ_DEV_ID_CODE  (UINT32 )2
                '#define ZPDU_MODICONMODBUS_IX_URDI_REQ_OBJ_ID            (UINT32 )3

                response = cReadDeviceIdResponse.Replace("@command@", "ReadDeviceIdentificationRsp")
                response = response.Replace("@communicationReference@", conn.CommunicationReference)

                ' The first pass walks the objects from index 7, each being id, length and value
                ' bytes, to find where the list ends. The fields are emitted only if the reply
                ' reaches that point. For example, 2B 0E 01 01 00 00 01 00 03 41 42 43 has one
                ' object ending at 12, with objectValue "414243".
                If respPdu.Length >= 7 Then
                    ' Measure the length of the object list in the response frame.
                    Dim i As Integer = 7
                    Dim objcount As Integer
                    For objcount = 0 To respPdu(6) - 1
                        Dim objlen As Byte = respPdu(i + 1)

                        ' Relay to next object
                        i += 2 + objlen
                    Next

                    If respPdu.Length >= i Then
                        'respPdu[2] readDeviceIdCode 
                        'respPdu[3] conformityLevel 
                        'respPdu[4] moreFollows
                        Dim readDeviceIdCode As Byte = respPdu(2)
                        Dim conformityLevel As Byte = respPdu(3)
                        Dim moreFollows As String = "0"
                        ' moreFollows is "1" only for &HFF. conformityLevel and nextObjectId are
                        ' written in hex, and the other numbers in decimal.
                        If respPdu(4) = &HFF Then
                            moreFollows = "1"
                        End If

                        Dim nextObjectId As Byte = respPdu(5)
                        Dim numberOfObjects As Byte = respPdu(6)

                        i = 7
                        Dim objectList As String = String.Empty

                        For objcount = 0 To numberOfObjects - 1
                            Dim objId As Byte = respPdu(i)
                            Dim objlen As Byte = respPdu(i + 1)

                            Dim objValue As String = String.Empty
                            For j As Integer = 0 To objlen - 1
                                objValue &= Convert.ToString(respPdu(i + 2 + j), 16).PadLeft( _
                                    2, "0"c)
                            Next

                            objectList &= "<IdentificationObject objectId=""" & _
                                objId.ToString() & """ objectValue=""" & objValue & """" & "/>"

                            ' Relay to next object
                            i += 2 + objlen
                        Next

                        ' --- Attche the built partial response data to response data.
                        response = _
                        response.Replace("@readDeviceIdCode@", readDeviceIdCode.ToString())
                        response = _
                        response.Replace("@conformityLevel@", Convert.ToString(conformityLevel, 16))
                        response = _
                        response.Replace("@moreFollows@", moreFollows.ToString())
                        response = _
                        response.Replace("@nextObjectId@", Convert.ToString(nextObjectId, 16))
                        response = _
                        response.Replace("@numberOfObjects@", numberOfObjects.ToString())
                        response = _
                        response.Replace("@objectList@", objectList)
                    Else
                        response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                    End If
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H81
                '#define ZPDU_MODICONMODBUS_FC_READ_COIL_STATUS_EXP_RSP      (UINT8 )0x81
                '#define ZPDU_MODICONMODBUS_READ_COIL_STATUS_EXP_RSP_BYTE_NUMBER  (UINT32 )2

                response = cTransactResponse.Replace( _
                        "@command@", "ModbusExceptionRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim at1 As _
                        String = "modbusService=""ReadCoils"" modbusExceptionCode=""" & _
                            Convert.ToString(respPdu(1), 16).PadLeft( _
                            2, "0"c) & """"
                    response = _
                            response.Replace("@attribute1@", at1)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H83
                '#define MODBUS_FC_READ_HOLDING_REGISTERS_EXP_RSP      (UINT8 )0x83
                '#define MODBUS_READ_HOLDING_REGISTERS_EXP_RSP_BYTE_NUMBER  (UInt32 )2
                response = cTransactResponse.Replace( _
                    "@command@", "ModbusExceptionRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim at1 As String = _
                        "modbusService=""ReadHoldingRegisters"" modbusExceptionCode=""" & _
                            Convert.ToString(respPdu(1), 16).PadLeft( _
                            2, "0"c) & """"
                    response = _
                        response.Replace("@attribute1@", at1)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H85
                '#define MODBUS_FC_WRITE_SINGLE_COIL_EXP_RSP              (UINT8 )0x85
                '#define MODBUS_WRITE_SINGLE_COIL_EXP_RSP_BYTE_NUMBER     (UINT32 )2

                response = cTransactResponse.Replace( _
                    "@command@", "ModbusExceptionRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                If respPdu.Length >= 2 Then
                    Dim at1 As _
                        String = "modbusService=""WriteSingleCoil"" modbusExceptionCode=""" & _
                            Convert.ToString(respPdu(1), 16).PadLeft( _
                            2, "0"c) & """"
                    response = _
                        response.Replace("@attribute1@", at1)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H86
                '#define MODBUS_FC_WRITE_SINGLE_REGISTER_EXP_RSP              (UINT8 )0x86
                '#define MODBUS_WRITE_SINGLE_REGISTER_EXP_RSP_BYTE_NUMBER     (UINT32 )2

                response = cTransactResponse.Replace( _
                    "@command@", "ModbusExceptionRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                If respPdu.Length >= 2 Then
                    Dim at1 As _
                    String = "modbusService=""WriteSingleRegister"" modbusExceptionCode=""" & _
                        Convert.ToString(respPdu(1), 16).PadLeft( _
                        2, "0"c) & """"
                    response = _
                            response.Replace("@attribute1@", at1)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H88
                '#define MODBUS_ECHO_REQUEST_EXP_RSP                      (UINT8 )0x88
                '#define MODBUS_ECHO_EXP_RSP_BYTE_NUMBER                  (UINT32 )2

                response = cTransactResponse.Replace( _
                    "@command@", "ModbusExceptionRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                If respPdu.Length >= 2 Then
                    Dim at1 As _
                        String = "modbusService=""Diagnostics"" modbusExceptionCode=""" & _
                        Convert.ToString(respPdu(1), 16).PadLeft( _
                        2, "0"c) & """"
                    response = _
                        response.Replace("@attribute1@", at1)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H8F
                '#define ZPDU_MODICONMODBUS_FC_WRITE_MULTIPLE_COIL_EXP_RSP   (UINT8 )0x8F
                '#define ZPDU_MODICONMODBUS_WRITE_MULTIPLE_COIL_EXP_RSP_BYTE_NUMBER (UINT32 )2

                response = cTransactResponse.Replace( _
                    "@command@", "ModbusExceptionRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)

                If respPdu.Length >= 2 Then
                    Dim at1 As String = _
                        "modbusService=""WriteMultipleCoils"" modbusExceptionCode=""" & _
                        Convert.ToString(respPdu(1), 16).PadLeft( _
                        2, "0"c) & """"
                    response = _
                        response.Replace("@attribute1@", at1)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If

            Case &H90
                '#define MODBUS_FC_WRITE_MULTIPLE_REG_EXP_RSP             (UINT8 )0x90
                '#define MODBUS_WRITE_MULTIPLE_REG_EXP_RSP_BYTE_NUMBER    (UINT32 )2

                response = cTransactResponse.Replace( _
                    "@command@", "ModbusExceptionRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim at1 As String = _
                    "modbusService=""WriteMultipleRegisters"" modbusExceptionCode=""" & _
                        Convert.ToString(respPdu(1), 16).PadLeft( _
                            2, "0"c) & """"
                    response = _
                        response.Replace("@attribute1@", at1)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If


            Case &HAB
                '#define ZPDU_MODICONMODBUS_FC_URDI_EXP_RSP       (UINT8 )0xAB
                '#define ZPDU_MODICONMODBUS_URDI_EXP_RSP_BYTE_NUMBER  (UINT32 )2

                response = cTransactResponse.Replace( _
                        "@command@", "ModbusExceptionRsp")
                response = response.Replace( _
                    "@communicationReference@", conn.CommunicationReference)
                If respPdu.Length >= 2 Then
                    Dim at1 As String = _
                        "modbusService=""ReadDeviceIdentification"" modbusExceptionCode=""" & _
                            Convert.ToString(respPdu(1), 16).PadLeft( _
                            2, "0"c) & """"
                    response = _
                        response.Replace("@attribute1@", at1)
                Else
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.InvalidTarget, respPdu)
                End If


            Case Else
                SharedResource.TraceEvent( _
                    TraceEventType.Warning, 0, _
                    "No supported.")
                ' An unrecognised function code yields the text "False" instead of XML.
                Return CStr(False)

        End Select

        Return response
    End Function

    Friend Function MakeCommResponsePrivate( _
            ByVal conn As DeviceConnection, ByVal respData() As Byte) As String Implements IChannel.MakeCommResponsePrivate

        Dim response As String = Nothing
        Dim data_att As String

        response = cTransactResponse.Replace( _
            "@command@", "PrivateModbusRsp")
        response = response.Replace( _
            "@communicationReference@", conn.CommunicationReference)

        data_att = String.Empty
        If Not respData Is Nothing Then
            ' BitConverter gives upper-case pairs separated by hyphens, which are removed, e.g.
            ' &HA1, &H02 becomes "A102". A Nothing reply gives an empty privateResponse.
            data_att = System.BitConverter.ToString( _
                respData, 0, respData.Length).Replace("-", "")
        End If

        response = response.Replace( _
            "@attribute1@", "privateResponse=""" & data_att & """")

        Return response
    End Function

    ''' <summary>
    ''' Make error response or Xml response
    ''' </summary>
    ''' <param name="conn">DeviceConnection instance which corresponds to the responsed frame</param>
    ''' <param name="type">Error type</param>
    ''' <param name="data">Optional. Specified if presented from data for include error response.</param>
    ''' <returns>Error description</returns>
    ''' <remarks></remarks>
    Friend Function MakeCommErrResponse( _
            ByVal conn As DeviceConnection, _
            ByVal type As Integer, Optional ByVal data() As Byte = Nothing) As String Implements IChannel.MakeCommErrResponse

        Dim response As String = Nothing
        ' The numeric type becomes its CommunicationErrorArgs name for the communicationError
        ' attribute; an undefined number gives Nothing and so an empty value.
        Dim comargs As String = System.Enum.GetName(GetType(CommunicationErrorArgs), type)

        Dim errortext As String = String.Empty
        If data IsNot Nothing Then
            errortext = "errorCode="""
            For i As Integer = 0 To data.Length - 1
                ' Optional bytes are appended in hex without padding, e.g. &HAB, &H10 gives
                ' errorCode="ab10".
                errortext &= Convert.ToString(data(i), 16)
            Next
            errortext &= """"
        End If

        ' The tag attribute carries the connection's DTM system tag, not its communication
        ' reference.
        response = _
            cCommErrResponse.Replace("@systemTag@", conn.DeviceSystemTag)
        response = _
            response.Replace("@errorSymbol@", comargs)
        response = _
            response.Replace("@errorCodeAttribute@", errortext)

        Return response
    End Function

    Public Sub ReadChildAddress(ByVal systemTag As String) Implements IChannel.ReadChildAddress
        ' Only linked children are refreshed; other tags are ignored.
        If mLinkedDtmList.ContainsKey(systemTag) = False Then
            Return
        End If

        Dim childdtm As IDtm = _
            CType(mCommMainImpl.FdtContainer, IFdtTopology).GetDtmForSystemTag(systemTag)
        Dim parameter As String = _
            CType(childdtm, IDtmParameter).GetParameters("FDT")
        Dim ret As Boolean

        ret = _
        CType(mCommMainImpl.FdtContainer, IFdtTopology).ReleaseDtmForSystemTag(systemTag)

        ' Create the object with the loaded parameters.
        Dim childdpram As DtmParameter = New DtmParameter()
        childdpram.CommMain = Nothing
        ' The child's "FDT" parameters are parsed into a DtmParameter that stays on the linked
        ' connection. Its UserDefinedBus block supplies the header bytes and the four-part slave
        ' address, in the same form OnAddChild builds.
        childdpram.Init(parameter)
        mLinkedDtmList(systemTag).ConnectedDtmParameter = childdpram

        If childdpram.UserDefinedBus Is Nothing Then
            ' Parameters without a UserDefinedBus block throw, but only after
            ' ConnectedDtmParameter has already been replaced.
            Throw New System.ArgumentException("fieldbusFrame.UserDefinedBus")
        End If

        mLinkedDtmList(systemTag).SlaveAddress = _
            childdpram.UserDefinedBus.slaveId & "/" & _
            childdpram.UserDefinedBus.slaveAddress.ToString()

        mLinkedDtmList(systemTag).MessageHeaderByte = _
            childdpram.UserDefinedBus.usbHeader
    End Sub

    Friend Sub WriteChildAddress(ByVal systemTag As String, _
        ByVal fieldbusFrame As String) Implements IChannel.WriteChildAddress

        If mLinkedDtmList.ContainsKey(systemTag) = False Then
            Return
        End If

        Dim childdtm As IDtm = _
            CType(mCommMainImpl.FdtContainer, IFdtTopology).GetDtmForSystemTag(systemTag)

        Dim ret As Boolean
        ' Writes the frame to the child's "FDT/DtmDevice/BusInformation" parameter path and
        ' releases the DTM. Neither result is used, and the linked connection's SlaveAddress stays
        ' as it is until ReadChildAddress runs.
        ret = _
            CType(childdtm, IDtmParameter).SetParameters( _
                "FDT/DtmDevice/BusInformation", fieldbusFrame)

        ret = _
            CType(mCommMainImpl.FdtContainer, IFdtTopology). _
                ReleaseDtmForSystemTag(systemTag)

    End Sub

#End Region

#Region "  IHITInvTraceChannel  "

    Friend ReadOnly Property UnitSize() As Integer Implements IHITInvTraceChannel.UnitSize
        Get
            ' These getters return the settings of the last successful StatTraceA or StatTraceB.
            ' Before the first one they are all 0, except RetryCountMax, which starts at 5.
            Return mIHITInvTraceChannel_UnitSize
        End Get
    End Property

    Friend ReadOnly Property BuffSize() As Integer Implements IHITInvTraceChannel.BuffSize
        Get
            Return mIHITInvTraceChannel_BuffSize
        End Get
    End Property

    Friend ReadOnly Property PackSize() As Integer Implements IHITInvTraceChannel.PackSize
        Get
            Return mIHITInvTraceChannel_PackSize
        End Get
    End Property

    Friend ReadOnly Property TraceMode() As Byte Implements IHITInvTraceChannel.TraceMode
        Get
            Return mIHITInvTraceChannel_TraceMode
        End Get
    End Property

    Friend ReadOnly Property DispMode() As Byte Implements IHITInvTraceChannel.DispMode
        Get
            Return mIHITInvTraceChannel_DispMode
        End Get
    End Property

    Friend ReadOnly Property RetryCountMax() As Integer Implements IHITInvTraceChannel.RetryCountMax
        Get
            Return mIHITInvTraceChannel_RetryCountMax
        End Get
    End Property

    Friend Function GetTraceData(ByVal conn As DeviceConnection, ByVal InvokeId As String, _
                                        ByRef traceData() As Byte, ByRef len As Integer, _
                                        ByRef moreData As Boolean, ByRef endOfTrace As Boolean) As Boolean _
                                    Implements IHITInvTraceChannel.GetTraceData
        ' --- Initialize
        Dim buffLen As UInt16 = CType(len, UInt16)
        Dim success As Boolean = False

        Try
            ' --- Coutermeasures for exception by Usb unplug.
            If mInvTraceBuffManager Is Nothing Then
                ' With no trace started there is no buffer manager, and the call succeeds with
                ' length 0 and no more data.
                len = 0
                moreData = False
            Else
                ' The incoming len is the caller's buffer size. It is converted to UInt16 before
                ' the Try, so a value outside 0..65535 throws to the caller; on return len holds
                ' the bytes copied. moreData is raised while packs remain or at least one full
                ' sample is buffered, e.g. unit size 12 with 11 bytes left does not raise it.
                len = mInvTraceBuffManager.ReadTraceInfoOrPackBuff(traceData, buffLen, endOfTrace)
                If (mInvTraceBuffManager.GetCntTracePackBuff() > 0) Or _
                    (mInvTraceBuffManager.GetCntTraceInfoBuff() >= mInvTraceBuffManager.SingleSampleDataSize) Then
                    moreData = True
                End If
            End If
            success = True


        Catch ex As Exception
            SharedResource.TraceEvent( _
               TraceEventType.Error, 0, _
               ex.Message & ChrW(13) & ex.StackTrace)
            success = False
        End Try
        Return success
    End Function

    Friend Function GetTracePackData(ByVal conn As DeviceConnection, ByVal InvokeId As String, _
                                         ByRef traceData() As Byte, ByRef len As Integer, ByRef moreData As Boolean) As Boolean _
                                    Implements IHITInvTraceChannel.GetTracePackData
        ' --- Initialize
        Dim success As Boolean = False

        Try
            ' --- Coutermeasures for exception by Usb unplug.
            If mInvTraceBuffManager Is Nothing Then
                len = 0
                moreData = False
            Else
                Dim ll As New List(Of Byte())
                ' Takes at most one pack per call. When none is ready, traceData and len keep the
                ' caller's values, and moreData tells whether further packs remain.
                If mInvTraceBuffManager.ReadTracePackBuff(ll, 1) > 0 Then
                    traceData = ll(0)
                    len = ll(0).Length
                End If

                If mInvTraceBuffManager.GetCntTracePackBuff() > 0 Then
                    moreData = True
                End If
            End If

            success = True
        Catch ex As Exception
            SharedResource.TraceEvent( _
               TraceEventType.Error, 0, _
               ex.Message & ChrW(13) & ex.StackTrace)
            success = False
        End Try
        Return success
    End Function


    Friend Function StatTraceA(ByVal conn As DeviceConnection, ByVal InvokeId As String, _
                                                                ByVal unitSize As UInt16, ByVal buffSize As UInt16, ByVal packSize As UInt16, _
                                                                ByVal traceMode As Byte, ByVal dispMode As Byte) As Boolean _
                                                                Implements IHITInvTraceChannel.StatTraceA

        Dim success As Boolean = False
        Try
            ' --- Validate the arguments
            If (unitSize <= 0) Or (buffSize < unitSize) Or _
                ((traceMode <> 0) And (traceMode <> 1) And (traceMode <> 2)) Then
                ' Rejected settings leave any running trace untouched and return False: unit size
                ' 0, a buffer smaller than one unit (e.g. unit 12 with buffer 10), or a trace mode
                ' other than 0, 1 or 2. The display mode is checked only by the thread, which ends
                ' at once on a bad value.
                Exit Try
            End If

            ' --- Stop the current tracing
            If StopTrace(conn, InvokeId) = False Then
                ' The previous trace must stop within StopTrace's 3000 ms wait; otherwise nothing
                ' changes and False is returned.
                Exit Try
            End If

            mIHITInvTraceChannel_UnitSize = unitSize
            mIHITInvTraceChannel_BuffSize = buffSize
            mIHITInvTraceChannel_PackSize = packSize
            mIHITInvTraceChannel_TraceMode = traceMode
            mIHITInvTraceChannel_DispMode = dispMode

            mIHITInvTraceChannel_RetryCountMax = 5


            ' restore control field information.
            mInvTraceLastCtrlField = 0


            ' --- Start a new tracing
            '  Call tracing thread function.
            '  Back this DeviceConnection instance, unitSize,buffSize,packSize,traceMode,dispMode, mode A, resultlock.

            If mInvTraceBuffManager Is Nothing Then
                ' The buffer manager is created once and kept across traces. Each start only
                ' updates its sizes and clears both buffers, discarding data from the previous
                ' trace.
                mInvTraceBuffManager = New Draviria.ModbusComm.InvTraceBuffManager( _
                    mIHITInvTraceChannel_BuffSize, _
                    mIHITInvTraceChannel_UnitSize, _
                    mIHITInvTraceChannel_PackSize)
            End If

            mInvTraceBuffManager.SingleSampleDataSize = mIHITInvTraceChannel_UnitSize
            mInvTraceBuffManager.DataBufferSize = mIHITInvTraceChannel_BuffSize
            mInvTraceBuffManager.PackDataSize = mIHITInvTraceChannel_PackSize

            mInvTraceBuffManager.ClearTraceInfoBuff()
            mInvTraceBuffManager.ClearTracePackBuff()

            mInvTraceTask = New SingleTaskEx("Category:Trace")
            ' The thread receives this connection and its TransResourceLock, which it takes
            ' together with the channel lock around each read cycle. It runs under a fresh GUID
            ' rather than the caller's invoke id and is stopped through mInvTraceTask.
            Dim args As New InvTraceArguments( _
                mInvTraceTask, _
                conn, _
                conn.TransResourceLock)
            args.UnitSize = mIHITInvTraceChannel_UnitSize
            args.BuffSize = mIHITInvTraceChannel_BuffSize
            args.PackSize = mIHITInvTraceChannel_PackSize
            args.TraceMode = mIHITInvTraceChannel_TraceMode
            args.DispMode = mIHITInvTraceChannel_DispMode
            ' 0: mode A, 1: mode B
            args.ReadMode = 0
            args.RetryCountMax = mIHITInvTraceChannel_RetryCountMax

            mInvTraceTask.StrategyDelegate = AddressOf InvTraceThreadFunc
            mInvTraceTask.Argument = args

            Dim taskname As String = System.Guid.NewGuid.ToString
            mCommMainImpl.ThreadManager.Start(taskname, mInvTraceTask)

            ' True means the thread was started. Invalid settings that the thread finds later end
            ' it, and ReadTraceState then reports End.
            success = True

        Catch ex As Exception
            SharedResource.TraceEvent( _
               TraceEventType.Error, 0, _
               ex.Message & ChrW(13) & ex.StackTrace)
            success = False
        End Try

        Return success

    End Function


    Friend Function StatTraceB(ByVal conn As DeviceConnection, ByVal InvokeId As String, _
                                                    ByVal unitSize As UInt16, ByVal buffSize As UInt16, ByVal packSize As UInt16, _
                                                    ByVal traceMode As Byte, ByVal dispMode As Byte) As Boolean _
                                                    Implements IHITInvTraceChannel.StatTraceB

        Dim success As Boolean = False
        Try
            ' --- Validate the arguments
            If (unitSize <= 0) Or (buffSize < unitSize) Or _
                ((traceMode <> 0) And (traceMode <> 1) And (traceMode <> 2)) Then
                Exit Try
            End If

            ' --- Stop the current tracing
            If StopTrace(conn, InvokeId) = False Then
                Exit Try
            End If

            mIHITInvTraceChannel_UnitSize = unitSize
            mIHITInvTraceChannel_BuffSize = buffSize
            mIHITInvTraceChannel_PackSize = packSize
            mIHITInvTraceChannel_TraceMode = traceMode
            mIHITInvTraceChannel_DispMode = dispMode

            mIHITInvTraceChannel_RetryCountMax = 5

            ' restore control field information.
            mInvTraceLastCtrlField = 0


            ' --- Start a new tracing
            '  Call tracing thread function.
            '  Back this DeviceConnection instance, unitSize,buffSize,packSize,traceMode,dispMode, mode B, resultlock.
            If mInvTraceBuffManager Is Nothing Then
                mInvTraceBuffManager = New Draviria.ModbusComm.InvTraceBuffManager( _
                    mIHITInvTraceChannel_BuffSize, _
                    mIHITInvTraceChannel_UnitSize, _
                    mIHITInvTraceChannel_PackSize)
            End If

            mInvTraceBuffManager.SingleSampleDataSize = mIHITInvTraceChannel_UnitSize
            mInvTraceBuffManager.DataBufferSize = mIHITInvTraceChannel_BuffSize
            mInvTraceBuffManager.PackDataSize = mIHITInvTraceChannel_PackSize

            mInvTraceBuffManager.ClearTraceInfoBuff()
            mInvTraceBuffManager.ClearTracePackBuff()

            ' Identical to StatTraceA except for ReadMode 1. That mode makes the thread send
            ' vendor request &H3 on its first read cycle and &H1 afterwards, finish when a read
            ' returns nothing, and run the stop sequence on abort.
            mInvTraceTask = New SingleTaskEx("Category:Trace")
            Dim args As New InvTraceArguments(mInvTraceTask, _
                conn, _
                conn.TransResourceLock)
            args.UnitSize = mIHITInvTraceChannel_UnitSize
            args.BuffSize = mIHITInvTraceChannel_BuffSize
            args.PackSize = mIHITInvTraceChannel_PackSize
            args.TraceMode = mIHITInvTraceChannel_TraceMode
            args.DispMode = mIHITInvTraceChannel_DispMode
            ' 0: mode A, 1: mode B
            args.ReadMode = 1
            args.RetryCountMax = mIHITInvTraceChannel_RetryCountMax

            mInvTraceTask.StrategyDelegate = AddressOf InvTraceThreadFunc
            mInvTraceTask.Argument = args

            Dim taskname As String = System.Guid.NewGuid.ToString
            mCommMainImpl.ThreadManager.Start(taskname, mInvTraceTask)

            success = True

        Catch ex As Exception
            SharedResource.TraceEvent( _
               TraceEventType.Error, 0, _
               ex.Message & ChrW(13) & ex.StackTrace)
            success = False
        End Try

        Return success

    End Function

    Friend Function StopTrace(ByVal conn As DeviceConnection, ByVal InvokeId As String) As Boolean _
        Implements IHITInvTraceChannel.StopTrace
        ' --- Initialize
        Dim success As Boolean = False

        Try
            ' No task means nothing is running, which counts as stopped.
            If mInvTraceTask Is Nothing Then
                ' Mark  SUCCESS -->  nochange
                success = True
                Exit Try
            End If

            ' --- Issue abort request
            mInvTraceTask.AbortRequest()
            ' --- Wait for the thread function results are stoped.
            If mInvTraceTask.ExtStStopEvent.WaitOne(3000) = False Then
                ' The thread sets ExtStStopEvent in its Finally. If that does not happen within
                ' 3000 ms, the call fails and mInvTraceTask is kept, so StatTraceA and StatTraceB
                ' keep failing until the thread has ended.
                Exit Try
            End If

            mInvTraceTask = Nothing

            ' Mark as SUCCESS -->  stopped
            success = True

        Catch ex As Exception
            SharedResource.TraceEvent( _
                TraceEventType.Error, 0, _
                ex.Message & ChrW(13) & ex.StackTrace)
            success = False
        End Try

        Return success
    End Function

    Friend Function ReadTraceState(ByVal conn As DeviceConnection, ByVal InvokeId As String, _
                                                                  ByRef state As UInt16, ByRef readableTraceSize As Integer, _
                                                                  ByRef readablePackCount As Integer, ByRef controlField As Byte) As Boolean _
                               Implements IHITInvTraceChannel.ReadTraceState
        ' --- Initialize
        Dim success As Boolean = False
        Try

            ' End is reported while no task exists; otherwise the task's own state is returned,
            ' which the thread moves from Init to Recv and finally to End.
            If mInvTraceTask Is Nothing Then
                ' --- Read trace thread does'nt run.
                state = cInvTraceStateEnd
            Else
                ' --- Read trace thread running.
                state = mInvTraceTask.TaskState
            End If

            Dim traceSizeLarge As Int64 = 0
            ' The buffer manager exists only after a first trace start; before that, these calls
            ' throw into the Catch and the method returns False.
            readablePackCount = mInvTraceBuffManager.GetCntTracePackBuff()

            ' --- Peek the trace information required data.
            traceSizeLarge = mInvTraceBuffManager.GetCntTraceInfoBuff

            '对齐UnitLen。因为上位应用收到LastFrameFlag = true时，默认cntUslen == InevRespLen
            traceSizeLarge = (traceSizeLarge \ mInvTraceBuffManager.SingleSampleDataSize) * mInvTraceBuffManager.SingleSampleDataSize

            '  Correction the count as not over the LenSQP=65535
            If (traceSizeLarge > 65535) Then
                ' Worked example of the size reported above, with a sample size of 12 and 1000
                ' bytes buffered. Rounding down to whole samples gives 996 bytes. Any result above
                ' 65535 is capped at 65535 \ 12 * 12 = 65532, so the
                ' reported size stays a whole number of samples.
                readableTraceSize = ((65535 \ mInvTraceBuffManager.SingleSampleDataSize) * mInvTraceBuffManager.SingleSampleDataSize)
            Else
                readableTraceSize = CInt(traceSizeLarge)
            End If

            ' Reports the flags the thread has set since the last start, which resets them to 0.
            controlField = mInvTraceLastCtrlField

            success = True
        Catch ex As Exception
            SharedResource.TraceEvent( _
                TraceEventType.Error, 0, _
                ex.Message & ChrW(13) & ex.StackTrace)

            success = False
        End Try

        Return success

    End Function

    Friend Sub InvTraceThreadFunc(ByVal invokeId As String, ByVal args As Object)
        ' --- Initialize
        Dim failed As Boolean = False
        ' Device key, resolved in the Init state. Each Recv cycle checks it again, so a device
        ' closed by Disconnect ends the trace.
        Dim sdc As String = String.Empty
        ' -- Create a temporary buffer.
        Dim tmpBuff(63) As Byte
        ' Bytes counted toward the current pack across reads and cycles. Init resets it, and the
        ' main loop subtracts PackSize when a pack completes.
        Dim readedCount As Integer = 0
        ' In mode B only the first successful cycle sends vendor request &H3; later cycles send
        ' &H1.
        Dim firstReadUnit As Boolean = True

        ' --- Check the args type or null-or-nothing
        Dim CastedArgs As InvTraceArguments = TryCast(args, Draviria.ModbusComm.InvTraceArguments)
        If CastedArgs Is Nothing Then
            ' --- Quit the task
            failed = True
        End If

        ' --- Check the arguments
        If CastedArgs.UnitSize > 0 AndAlso _
            CastedArgs.BuffSize >= CastedArgs.UnitSize Then
            ' Invalid settings set failed, so the loop never runs and the Finally marks the task
            ' ended at once. These are: unit size 0, a buffer smaller than a unit, a trace mode
            ' outside 0 to 2, or a display mode or read mode outside 0 to 1.
            If (CastedArgs.TraceMode <> &H0 And CastedArgs.TraceMode <> &H1 And CastedArgs.TraceMode <> &H2) Then
                failed = True
            ElseIf (CastedArgs.DispMode <> &H0 And CastedArgs.DispMode <> &H1) Then
                failed = True
            ElseIf CastedArgs.ReadMode <> &H0 And CastedArgs.ReadMode <> &H1 Then
                failed = True
            End If
        Else
            failed = True
        End If

        ' --- Start the trace data retrieval.
        CastedArgs.TaskObj.SetTaskState(cInvTraceStateInit)


        ' Stays zero until the Init state finds the device key in the handle list; the abort path
        ' uses whatever handle has been resolved.
        Dim h As IntPtr = IntPtr.Zero

        Try
            While failed = False
                ' When this thread has recieved the abort request, pay out 
                '  trace data in the trace buffer is, and quit the task.
                If CastedArgs.TaskObj.AbortRequestEvent.WaitOne(TimeSpan.Zero) Then
                    ' The abort request is polled without waiting at the top of every pass, and
                    ' mode A simply leaves the loop. Mode B marks end of trace, sends &H2 then &H0
                    ' with guard times, resets the manager's read count, and leaves through Exit
                    ' Sub, which still runs the Finally.
                    failed = True

                    ' --- Check the read trace mode
                    If CastedArgs.ReadMode <> &H1 Then
                        Exit While
                    End If

                    ' --- Update control field about end of trace
                    mInvTraceLastCtrlField = mInvTraceLastCtrlField Or CTRLFIELD_END_OF_TRACE

                    ' Stop The inverter trace ---------------------------------------
                    If UnsafeNativeMethods.UsbVendorRequest(h, &H2) = False Then
                        SharedResource.TraceEvent( _
                            TraceEventType.Error, 0, _
                            "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                        UnsafeNativeMethods.UsbVendorRequest(h, &H0)
                        failed = True
                    End If

                    Threading.Thread.Sleep(cGuardTimeVendorRequest)

                    ' Stop the background ---------------------------------------------
                    If UnsafeNativeMethods.UsbVendorRequest(h, &H0) = False Then
                        SharedResource.TraceEvent( _
                            TraceEventType.Error, 0, _
                            "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                        failed = True
                    End If
                    Threading.Thread.Sleep(cGuardTimeVendorRequest)

                    mInvTraceBuffManager.ClearReadDataCount()

                    Exit Sub
                End If
                ' Each pass waits 200 ms before acting on the state, so an abort is seen at the
                ' latest after the current cycle plus this pause.
                Threading.Thread.Sleep(200)

                ' --- Acturally retrieve the trace data from the device.
                Select Case CastedArgs.TaskObj.TaskState
                    Case cInvTraceStateInit
                        ' --- Initialize the temporary trace state
                        readedCount = 0

                        ' --- Get the hostdriver handle
                        Dim infs As String() = CastedArgs.Conn.SlaveAddress.Split("/"c)
                        ' A slave address without four parts ends the thread. If the device has no
                        ' handle, h stays zero and the next Recv cycle ends the thread because the
                        ' key is missing.
                        If infs.Length <> 4 Then
                            failed = True
                        Else
                            sdc = infs(0) & "/" & infs(1) & "/" & infs(2)
                            ' --- Update state
                            CastedArgs.TaskObj.SetTaskState(cInvTraceStateRecv)
                        End If

                        ' Get the UsbDevice handle from sdc !
                        If mUsbHandleList.ContainsKey(sdc) Then
                            h = mUsbHandleList.Item(sdc)
                        End If

                    Case cInvTraceStateRecv
                        ' --- To defend to a inadvertent exception, when you're trying to read a device 
                        ' --- is completely disconnected 
                        Dim transResourceLock_done As Boolean = False
                        Dim resourceLock_done As Boolean = False
                        Dim readCount As UInt32 = 0
                        Try
                            If mUsbHandleList.ContainsKey(sdc) Then

                                Dim retcode As Integer = 0

                                ' Waiting for an element of communication from the dtm. 
                                '  Channel trace read first thread, the dtm Waiting for the end of the reading of one frame, 
                                '  the firstReadUnit flag to prevent USB communication access Preempted by the other thread.
                                transResourceLock_done = CastedArgs.TransResourceLock.WaitOne(3000, False)
                                ' Lock order is the connection lock, then the channel lock, each
                                ' with a 3000 ms wait, and the Finally releases them in reverse. A
                                ' timeout jumps to the exit label, skipping this cycle's reads.
                                If transResourceLock_done = False Then
                                    GoTo FRAME_PROCESS_EXIT
                                End If

                                ' To defend to a inadvertent exception, when you're trying to read a device 
                                ' is completely disconnected 
                                resourceLock_done = mCommResourceLock.WaitOne(3000, False)
                                If resourceLock_done = False Then
                                    GoTo FRAME_PROCESS_EXIT
                                End If


                                ' First read .... and.... 
                                ' -----
                                If CastedArgs.ReadMode = 0 Then
                                    ' to clean inevitable response data.
                                    If UnsafeNativeMethods.UsbClearBuffer(h) = False Then
                                        ' Vendor-request operate error ... 
                                        UnsafeNativeMethods.UsbVendorRequest(h, &H0)
                                        SharedResource.TraceEvent( _
                                            TraceEventType.Error, 0, _
                                            "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                                        ' A failed buffer clear ends the thread at once: Exit Sub
                                        ' still runs both Finally blocks, which release the locks
                                        ' and mark the task ended. Failures of bulk start or
                                        ' vendor request &H1 only skip this cycle, and the next
                                        ' pass tries again.
                                        failed = True
                                        Exit Sub
                                    End If

                                    ' Start the bulk-in transfer.
                                    If UnsafeNativeMethods.UsbBulkStart(h) = False Then
                                        ' Vendor-request operate error ... 
                                        UnsafeNativeMethods.UsbVendorRequest(h, &H0)
                                        SharedResource.TraceEvent( _
                                            TraceEventType.Error, 0, _
                                            "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                                        GoTo FRAME_PROCESS_EXIT
                                    End If

                                    ' Channel prepared trace data sending for sending from a trace buffer.
                                    If UnsafeNativeMethods.UsbVendorRequest(h, &H1) = False Then
                                        ' Vendor-request operate error ... 
                                        UnsafeNativeMethods.UsbVendorRequest(h, &H0)
                                        SharedResource.TraceEvent( _
                                            TraceEventType.Error, 0, _
                                            "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                                        GoTo FRAME_PROCESS_EXIT
                                    End If
                                    ' Every vendor request is followed by the 5 ms guard time
                                    ' before the next USB access.
                                    Threading.Thread.Sleep(cGuardTimeVendorRequest)
                                ElseIf CastedArgs.ReadMode = 1 Then
                                    If firstReadUnit = True Then
                                        ' Channel prepared trace data sending for sending from a trace buffer.
                                        If UnsafeNativeMethods.UsbVendorRequest(h, &H3) = False Then
                                            ' Vendor-request operate error ... 
                                            UnsafeNativeMethods.UsbVendorRequest(h, &H0)
                                            SharedResource.TraceEvent( _
                                                TraceEventType.Error, 0, _
                                                "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                                            GoTo FRAME_PROCESS_EXIT
                                        End If
                                        firstReadUnit = False
                                        Threading.Thread.Sleep(cGuardTimeVendorRequest)
                                    Else
                                        ' Channel prepared trace data sending for sending from a trace buffer.
                                        If UnsafeNativeMethods.UsbVendorRequest(h, &H1) = False Then
                                            ' Vendor-request operate error ... 
                                            UnsafeNativeMethods.UsbVendorRequest(h, &H0)
                                            SharedResource.TraceEvent( _
                                                TraceEventType.Error, 0, _
                                                "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                                            GoTo FRAME_PROCESS_EXIT
                                        End If
                                        Threading.Thread.Sleep(cGuardTimeVendorRequest)
                                    End If
                                End If


                                ' -----
                                ' to prepare trace data from a inverter, and read during maximum unit data count.
                                Dim readedNoData_Count As Integer = 5

                                ' Each cycle reads until a read comes back empty or 5 reads have
                                ' returned data, at most 64 bytes per read with a 200 ms timeout.
                                ' In mode A a read asks only for what the driver reports pending,
                                ' e.g. 20 pending reads 20 bytes, and none pending asks for 0.
                                Do
                                    retcode = 0
                                    Dim traceSize As Integer = 0
                                    If CastedArgs.ReadMode = 0 Then
                                        ' When you read one transmission for, Adjust the read size, so that it does not exceed the amount of data 
                                        ' of the reception buffer.
                                        readCount = UnsafeNativeMethods.UsbReceivedSize(h)
                                        If readCount > 0 Then
                                            traceSize = tmpBuff.Length
                                            If (readCount < tmpBuff.Length) Then
                                                traceSize = CInt(readCount)
                                            End If
                                        End If
                                    ElseIf CastedArgs.ReadMode = 1 Then
                                        traceSize = tmpBuff.Length
                                    End If

                                    ' Read Usb trace frame from usb commiunication buffer.
                                    retcode = _
                                    CInt(UnsafeNativeMethods.UsbReceive( _
                                     h, tmpBuff, traceSize, 200))

                                    ' An empty read ends this cycle's loop. In mode B it also ends
                                    ' the trace: end of trace is flagged, &H2 is sent, and the
                                    ' thread finishes after this cycle.
                                    If retcode = 0 Then

                                        ' In next  operation trace data is not included, and so quit the trace.
                                        readedNoData_Count = 0
                                        If CastedArgs.ReadMode = 1 Then
                                            ' Update control field about end of trace
                                            mInvTraceLastCtrlField = mInvTraceLastCtrlField Or CTRLFIELD_END_OF_TRACE

                                            ' Stop The inverter trace ---------------------------------------
                                            If UnsafeNativeMethods.UsbVendorRequest(h, &H2) = False Then
                                                SharedResource.TraceEvent( _
                                                    TraceEventType.Error, 0, _
                                                    "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                                            End If

                                            Threading.Thread.Sleep(cGuardTimeVendorRequest)

                                            failed = True
                                        End If
                                    Else

                                        ' Trace data has been received, so the device no longer waits for the trigger.
                                        mInvTraceLastCtrlField = CByte(mInvTraceLastCtrlField And (255 - CTRLFIELD_END_WAIT_TRIGGER))

                                        ' Record count to measure that the count does not become more than the count of a buffer.
                                        Dim dataSize As Integer = 0
                                        ' The amount of memory consumption does not become more than one buffer is performed only once the buffer size
                                        If CastedArgs.TraceMode = &H2 Then
                                            ' Except in trace mode 2, the stored amount is clamped
                                            ' so that a pack never exceeds PackSize. For example,
                                            ' PackSize 100 with 90 counted and 64 received stores
                                            ' 10 bytes and drops 54; the count reaches 100, the
                                            ' pack ends and the count returns to 0. In mode 2 all
                                            ' 64 are stored and 54 carry into the next pack.
                                            dataSize = retcode
                                        ElseIf (readedCount + retcode) > PackSize Then
                                            dataSize = PackSize - readedCount
                                        Else
                                            dataSize = retcode
                                        End If
                                        readedCount += dataSize

                                        Dim endOfTrace As Boolean = False

                                        ' If the trace buffer is filled, then I change to the end of the process of trace buffer.
                                        '2:事务数据满包
                                        '1:事务数据非满包,即pack 数据接收完整
                                        If readedCount >= PackSize Then
                                            endOfTrace = True
                                            ' Update control field about end of trace
                                            mInvTraceLastCtrlField = mInvTraceLastCtrlField Or CTRLFIELD_END_OF_TRACE
                                            readedCount = readedCount - PackSize
                                        End If


                                        ' Registers the trace information buffer.
                                        If (mInvTraceBuffManager.RegTraceInfo(tmpBuff, 0, dataSize, endOfTrace) = False) Then
                                            ' 发生事故，放弃通信并停止当前InvTrace任务 
                                            SharedResource.TraceEvent( _
                                                TraceEventType.Error, 0, _
                                                "ChannelUsbImpl::InvTraceThreadFunc() trace data management error.")
                                            ' A registration failure stops the thread after this
                                            ' cycle; the remaining reads of the current loop still
                                            ' run.
                                            failed = True
                                        End If

                                        ' When the pack buffer is complete,
                                        If endOfTrace Then
                                            ' --- "End of Inv-Response pack === Watiting for trigger event"
                                            If UnsafeNativeMethods.UsbVendorRequest(h, &H2) = False Then
                                                ' Vendor-request operate error ... 
                                                SharedResource.TraceEvent( _
                                                    TraceEventType.Error, 0, _
                                                    "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                                                failed = True
                                            End If

                                            ' --- Guard time 
                                            Threading.Thread.Sleep(cGuardTimeVendorRequest)

                                            Threading.Thread.Sleep(cGuardTimeVendorRequest)

                                            ' After a completed pack, vendor request &H2 has been
                                            ' sent; trace mode 0 then ends the thread after this
                                            ' cycle, while modes 1 and 2 carry on with the next
                                            ' pack.
                                            If CastedArgs.TraceMode = 0 Then
                                                ' --- Disable restarting tracingg
                                                failed = True
                                            End If
                                        End If

                                        readedNoData_Count = readedNoData_Count - 1
                                    End If
                                Loop While readedNoData_Count > 0


                                If UnsafeNativeMethods.UsbVendorRequest(h, &H0) = False Then
                                    ' Vendor-request operate error ... 
                                    SharedResource.TraceEvent( _
                                        TraceEventType.Error, 0, _
                                        "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                                    failed = True
                                End If
                                Threading.Thread.Sleep(cGuardTimeVendorRequest)
                            Else
                                ' --- draviria hostdriver handle was A note-attained to.
                                failed = True
                            End If

' The remaining-data drain below runs for read mode A only. It waits 50 ms, then reads in 10 ms
' steps until no bytes are pending, using the same PackSize clamping as the main loop, and finally
' stops the bulk transfer. It is skipped when the lock was not taken.
FRAME_PROCESS_EXIT:
                            ' --- Read the trace data remaining in the reception buffer.
                            If CastedArgs.ReadMode = 0 AndAlso resourceLock_done Then
                                Threading.Thread.Sleep(50)
                                Do
                                    Threading.Thread.Sleep(10)
                                    readCount = UnsafeNativeMethods.UsbReceivedSize(h)
                                    If readCount > 0 Then
                                        Dim remainSize As Integer = tmpBuff.Length
                                        Dim remainCount As UInt32 = _
                                            UnsafeNativeMethods.UsbReceive(h, tmpBuff, remainSize, 200)
                                        ' Pending bytes followed by an empty read are taken as a
                                        ' timeout and stop the draining.
                                        If remainCount = 0 Then
                                            SharedResource.TraceEvent( _
                                                TraceEventType.Error, 0, _
                                                "ChannelUsbImpl::InvTraceThreadFunc() last trace data management timeout error.")
                                            Exit Do
                                        End If

                                        mInvTraceLastCtrlField = CByte(mInvTraceLastCtrlField And (255 - CTRLFIELD_END_WAIT_TRIGGER))

                                        Dim remainDataSize As Integer = 0
                                        If CastedArgs.TraceMode = &H2 Then
                                            remainDataSize = CInt(remainCount)
                                        ElseIf (readedCount + remainCount) > PackSize Then
                                            remainDataSize = PackSize - readedCount
                                        Else
                                            remainDataSize = CInt(remainCount)
                                        End If
                                        readedCount += remainDataSize

                                        Dim remainEndOfTrace As Boolean = False
                                        If readedCount >= PackSize Then
                                            remainEndOfTrace = True
                                            mInvTraceLastCtrlField = mInvTraceLastCtrlField Or CTRLFIELD_END_OF_TRACE
                                        End If

                                        If mInvTraceBuffManager.RegTraceInfo(tmpBuff, 0, remainDataSize, remainEndOfTrace) = False Then
                                            SharedResource.TraceEvent( _
                                                TraceEventType.Error, 0, _
                                                "ChannelUsbImpl::InvTraceThreadFunc() last trace data management error.")
                                            failed = True
                                            Exit Do
                                        End If

                                        If remainEndOfTrace Then
                                            If UnsafeNativeMethods.UsbVendorRequest(h, &H2) = False Then
                                                SharedResource.TraceEvent( _
                                                    TraceEventType.Error, 0, _
                                                    "ChannelUsbImpl::InvTraceThreadFunc() USB vender-request error.")
                                                failed = True
                                            End If
                                            Threading.Thread.Sleep(cGuardTimeVendorRequest)

                                            If CastedArgs.TraceMode = 0 Then
                                                failed = True
                                                Exit Do
                                            End If
                                        End If
                                    Else
                                        ' No data: the device waits for the trigger.
                                        mInvTraceLastCtrlField = mInvTraceLastCtrlField Or CTRLFIELD_END_WAIT_TRIGGER
                                    End If
                                Loop While UnsafeNativeMethods.UsbReceivedSize(h) > 0

                                ' A failed bulk stop is followed by vendor request &H0.
                                If UnsafeNativeMethods.UsbBulkStop(h) = False Then
                                    UnsafeNativeMethods.UsbVendorRequest(h, &H0)
                                End If
                            End If

                        Catch ex3 As Exception
                            ' An exception inside a cycle is logged and the loop goes on with the
                            ' next pass; the Finally still releases both locks.
                            SharedResource.TraceEvent( _
                                    TraceEventType.Error, 0, _
                                    ex3.Message & ChrW(13) & ex3.StackTrace)

                        Finally
                            ' Every cycle that took the locks ends with vendor request &H0, and
                            ' every cycle ends with a guard time, whether it completed or jumped here.
                            If CastedArgs.ReadMode = 0 AndAlso resourceLock_done AndAlso _
                                UnsafeNativeMethods.UsbClearBuffer(h) = False Then
                                UnsafeNativeMethods.UsbVendorRequest(h, &H0)
                            End If

                            If resourceLock_done AndAlso mUsbHandleList.ContainsKey(sdc) Then
                                UnsafeNativeMethods.UsbVendorRequest(h, &H0)
                            End If

                            Threading.Thread.Sleep(cGuardTimeVendorRequest)

                            ' Each lock is released only if this cycle acquired it, so a timed-out
                            ' wait never signals a lock held by someone else.
                            If resourceLock_done = True Then
                                mCommResourceLock.Set()
                            End If
                            If transResourceLock_done = True Then
                                CastedArgs.TransResourceLock.Set()
                            End If

                        End Try

                    ' State End stops the loop; any unexpected state does the same.
                    Case cInvTraceStateEnd
                        ' --- Terminate thread
                        failed = True
                    Case Else
                        failed = True
                End Select
            End While
        Catch ex As Exception
            ' An exception outside a cycle ends the thread; it is logged, and the Finally still
            ' reports the stop.
            SharedResource.TraceEvent( _
              TraceEventType.Error, 0, _
              ex.Message & ChrW(13) & ex.StackTrace)
        Finally
            ' --- Release system resources.
            If CastedArgs IsNot Nothing AndAlso _
                CastedArgs.TaskObj IsNot Nothing AndAlso _
                CastedArgs.TaskObj.ExtStStopEvent IsNot Nothing Then

                ' --- Notify the stopped event.
                CastedArgs.TaskObj.SetTaskState(cInvTraceStateEnd)
                ' Setting End and then ExtStStopEvent is what StopTrace waits for. It happens on
                ' every exit, including the Exit Sub paths.
                CastedArgs.TaskObj.ExtStStopEvent.Set()
            End If
        End Try


    End Sub


#End Region

#Region "  Utility  "

    ''' <summary>
    ''' Copies the online connections while holding the communication resource lock.
    ''' </summary>
    Private Function GetOnlineDtmSnapshot() As DeviceConnection()
        ' Waits without a timeout, unlike the channel operations. The AutoResetEvent has no owner,
        ' so a thread already holding it would block here. The lock must also exist, so Open has
        ' to have run.
        mCommResourceLock.WaitOne()
        Try
            ' An empty online list gives an array of length 0, since Count - 1 is -1.
            Dim onlinecopy(mOnlineDtmList.Count - 1) As DeviceConnection
            mOnlineDtmList.Values.CopyTo(onlinecopy, 0)
            Return onlinecopy
        Finally
            mCommResourceLock.Set()
        End Try
    End Function

    ''' <summary>
    ''' This method checks the devices behind an usb device for the model of the table entry
    ''' and if matched, returns the entry with the result modbus address.
    ''' </summary>
    ''' <param name="devid">The usb id to probe</param>
    ''' <param name="checkedUsb">The usb id entry of the usb id translation table</param>
    ''' <returns>
    ''' the ScanDevice entry of the usb id translation table that is corresponded
    ''' </returns>
    ''' <remarks>
    ''' Assume following conditions have been met.
    ''' -- A device is connected by USB 
    ''' -- A connection information is not reistered
    '''    at this moment.
    ''' </remarks>
    Private Function CheckDeviceModel( _
        ByVal devid As String, _
        ByVal checkedUsb As UsbIdTranslationTable_UsbDevice) As UsbIdTranslationTable_ScanDevice

        Dim resultAddress As Integer
        Dim ret1 As UsbIdTranslationTable_ScanDevice = Nothing
        Dim ccom As IDtmEvents = CType(mCommMainImpl.FdtContainer, IDtmEvents)

        Dim adrs() As String = _
            devid.Split(New Char() {"\"c, "&"c})

        Dim vendorId As Integer = _
        Integer.Parse( _
            adrs(1).Substring(4), _
            System.Globalization.NumberStyles.HexNumber)
        Dim productId As Integer = _
        Integer.Parse( _
            adrs(2).Substring(4), _
            System.Globalization.NumberStyles.HexNumber)

        ' Serial value {device number}
        Dim serial As Integer = 1

        ' The serial is the fourth token when it parses as a decimal integer, otherwise 1, and it
        ' is formatted to 12 digits in the device key. For example, vendor 6699, product 15437 and
        ' serial "42" give "6699/15437/000000000042".
        If adrs.Length <> 4 Or _
            Not Integer.TryParse( _
            adrs(3), _
            System.Globalization.NumberStyles.Integer, _
            System.Globalization.CultureInfo.InvariantCulture, _
            serial) Then
            serial = 1
        End If

        Dim usbadr As String = String.Format( _
                            "{0}/{1}/{2:D12}", vendorId, productId, serial)

        ' -- Connection information used for the scanning.
        Dim linkeddtm As New DeviceConnection(Me, Me)
        ' The probing connection uses the all-zero system tag. Connect treats that tag like a
        ' linked child and opens the device, and Disconnect likewise treats it as owning the
        ' handle.
        linkeddtm.DeviceSystemTag = "00000000-0000-0000-0000-000000000000"

        ' -- Skip the usb device which is already online.
        For Each onlinedtm As DeviceConnection In GetOnlineDtmSnapshot()
            Dim onlineadrs() As String = onlinedtm.SlaveAddress.Split("/"c)
            Dim onlineusbadr As String = _
                onlineadrs(0) & "/" & onlineadrs(1) & "/" & onlineadrs(2)
            ' Devices already online are skipped. They are matched by the padded key or, when a
            ' serial token exists, by its raw text; e.g. serial "AB12" cannot parse, so the raw
            ' form catches an online "6699/15437/AB12".
            If onlineusbadr = usbadr OrElse _
                (adrs.Length = 4 AndAlso onlineusbadr = vendorId & "/" & productId & "/" & adrs(3)) Then
                Return Nothing
            End If
        Next

        Dim conflicteddevlist As IList(Of String) = New List(Of String)

        ' Probe order is the address equal to the serial number first, then 1 to 254 without it,
        ' e.g. serial 3 gives 3, 1, 2, 4 and so on to 254. A serial outside 1 to 254 is probed
        ' first and followed by all 254 addresses.
        conflicteddevlist.Add( _
            CStr(serial))

        For ix As Integer = 1 To 254
            If ix <> serial Then
                conflicteddevlist.Add( _
                    CStr(ix))
            End If

        Next ix

        ' Saved so that progress can be set to exactly 254 steps past this point once probing
        ' finishes, however early a unit answered.
        Dim beforeCount As Integer = mNowScanningCount

        Dim confusedDevsList() As String = Nothing
        ' The string entries are converted to Integer by the loop variable's type.
        For Each confusedid As Integer In conflicteddevlist

            ' -- Check the abort request.
            If mScanStop = True Then
                Throw New OperationCanceledException( _
                    "Scan is aborted.")
            End If
            mNowScanningCount = mNowScanningCount + 1

            ccom.OnProgress( _
                mCommMainImpl.SystemTag, _
                "Scanning device on USB, address = " & confusedid.ToString(), _
                CShort((mNowScanningCount * 100) / _
                       mTotalScanningCount), _
                True)

            linkeddtm.FdtCommunicationEvents = Nothing
            ' The same probing connection is reused for every address; only the unit part of its
            ' address changes, and the header is rebuilt from the table entry the same way
            ' ConnectRequest does it.
            linkeddtm.SlaveAddress = usbadr & "/" & confusedid.ToString()

            linkeddtm.MessageHeaderByte = Nothing

            If Not String.IsNullOrEmpty(checkedUsb.UsbHeader) Then
                Dim usbHeaderLen As Integer = checkedUsb.UsbHeader.Length \ 2

                Dim usbHeaderArray(usbHeaderLen - 1) As Byte
                usbHeaderArray.Initialize()

                For m As Integer = 0 To usbHeaderLen - 1
                    usbHeaderArray(m) = Convert.ToByte(checkedUsb.UsbHeader.Substring(m * 2, 2), 16)
                Next

                linkeddtm.MessageHeaderByte = usbHeaderArray
            End If

            Dim reqdtm As Integer

            Dim reqs As New List(Of PduData)

            For reqdtm = 0 To checkedUsb.IdRegisters.Items.Length - 1

                Dim req As New PduData()

                ' One holding-register read per ID register of the entry. Table addresses are hex
                ' and 1-based, and counts are decimal, e.g. address "1000" with count "2" gives
                ' start &H0FFF and objectCount 2.
                Dim adr As UInt16 = _
                    CType(UInt16.Parse( _
                        checkedUsb.IdRegisters.Items(reqdtm).Address, _
                        System.Globalization.NumberStyles.HexNumber) - 1, UInt16)

                req += CType(3, Byte)
                req += adr
                req += UInt16.Parse(checkedUsb.IdRegisters.Items(reqdtm).Count)
                req.objectCount = UInt16.Parse(checkedUsb.IdRegisters.Items(reqdtm).Count)

                reqs.Add(req)
            Next reqdtm

            ' TransactionForScan returns one response text per request. A unit counts as found
            ' when at least one of them is not a CommunicationError. If no address answers, the
            ' last address's responses remain and resultAddress stays 0.
            confusedDevsList = _
                linkeddtm.TransactionForScan( _
                Guid.NewGuid().ToString(), reqs.ToArray())

            If Not IsNothing(confusedDevsList) Then
                ' Stop the search if a device has answered at this address.
                Dim allFailed As Boolean = True
                For ix As Integer = 0 To confusedDevsList.Length - 1
                    allFailed = allFailed And confusedDevsList(ix).Contains("CommunicationError")
                Next ix

                If Not allFailed Then
                    resultAddress = confusedid
                    Exit For
                End If
            End If

        Next confusedid

        ' Register values are taken from the response text: 4 characters per register after '
        ' registerValues="', keyed by register Id, e.g. Count 2 takes 8 hex digits. A response
        ' without that attribute records "----".
        If Not IsNothing(confusedDevsList) Then
            Dim foundid As String = " registerValues="""
            Dim varvalue As Dictionary(Of String, String) = _
                New Dictionary(Of String, String)

            For ix As Integer = 0 To confusedDevsList.Length - 1
                Dim adrInBlock As Integer = confusedDevsList(ix).IndexOf(foundid)
                If adrInBlock = -1 Then
                    varvalue.Add( _
                        checkedUsb.IdRegisters.Items(ix).Id, _
                        "----")
                Else
                    Dim varint As String
                    varint = _
                    confusedDevsList(ix).Substring( _
                        adrInBlock + foundid.Length, _
                        CInt(checkedUsb.IdRegisters.Items(ix).Count * 4))

                    varvalue.Add( _
                        checkedUsb.IdRegisters.Items(ix).Id, _
                        varint)
                End If
            Next ix

            ' -- Search a result.

            Dim modulesearch As Integer

            ' Scan-device entries are tried in table order, and the first full match decides. Each
            ' expected value is compared character by character with "*" as a wildcard, e.g.
            ' "01**" matches "0123" and "01ff" but not "0223".
            For modulesearch = 0 To checkedUsb.ScanDevices.Length - 1

                Dim validateResult As Boolean = True
                Dim resultsearch As UsbIdTranslationTable_ScanDevice = _
                    checkedUsb.ScanDevices(modulesearch).Clone()

                Dim iditem() As UsbIdTranslationTable_ModbusRegister = _
                    checkedUsb.ScanDevices(modulesearch).Items

                Dim itemindex As Integer
                For itemindex = 0 To iditem.Length - 1
                    Dim imindex As Integer
                    For imindex = 0 To iditem(itemindex).Value.Length - 1
                        If iditem(itemindex).Value.Substring(imindex, 1) <> "*" _
                            AndAlso iditem(itemindex).Value.Substring(imindex, 1) <> _
                            varvalue(iditem(itemindex).Idref).Substring(imindex, 1) Then
                            validateResult = False
                            Exit For
                        End If
                        ' The clone receives the text actually read rather than the pattern;
                        ' ScanDevice writes these values as the deviceTypeVariant of each variant
                        ' element.
                        resultsearch.Items(itemindex).Value = varvalue(iditem(itemindex).Idref)
                    Next
                    ' Leave the loop when a register value does not match.
                    If validateResult = False Then
                        Exit For
                    End If
                Next itemindex

                If validateResult Then

                    If ( _
                        Not String.IsNullOrEmpty( _
                            checkedUsb.ScanDevices(modulesearch).Caution)) Then

                        Dim cultInfo2 As System.Globalization.CultureInfo = _
                            My.Application.UICulture
                        Dim info2 As String = _
                            My.Resources.Resources.ResourceManager.GetString( _
                                checkedUsb.ScanDevices(modulesearch).Caution, _
                                cultInfo2)
                        ' A matching entry with a Caution resource key shows that text, in the UI
                        ' culture, in a message box that blocks the scan thread until it is
                        ' closed.
                        System.Windows.Forms.MessageBox.Show( _
                            info2, _
                            checkedUsb.ScanDevices(modulesearch).Name, _
                            System.Windows.Forms.MessageBoxButtons.OK, _
                            System.Windows.Forms.MessageBoxIcon.Information)
                    End If

                    ' The corresponding DTM has not been found, skip this entity
                    If (String.IsNullOrEmpty(checkedUsb.ScanDevices(modulesearch).ManufactureId) OrElse _
                        String.IsNullOrEmpty(checkedUsb.ScanDevices(modulesearch).DeviceTypeId)) Then
                        ' A match without manufacturer or device type ends the search with
                        ' Nothing; later entries are not tried.
                        Exit For
                    End If

                    ' All variables of the scan device entry are validated.
                    resultsearch.ResultUsbId = adrs(3)
                    ' ResultUsbId is the raw fourth DeviceID token, and ResultModbusAddress is the
                    ' unit that answered.
                    resultsearch.ResultModbusAddress = resultAddress

                    ' Find a designated DTM.
                    ret1 = resultsearch
                    Exit For

                End If
            Next
        End If

        ' Not reached when the device was already online or the scan was cancelled.
        mNowScanningCount = beforeCount + 254

        Return ret1
    End Function

#End Region

End Class
