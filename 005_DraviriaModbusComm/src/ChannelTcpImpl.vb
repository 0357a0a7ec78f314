' Acts as a Modbus TCP channel inside an FDT frame application: child device DTMs are registered
' under it, and connect, disconnect, abort and transaction requests arrive as XML, are parsed, and
' are queued as tasks on the parent's thread manager. The IChannel members do the per-device
' socket work through ModbusTcpConManager, keyed by a slave address string of the form
' "ip/port/unit". Connect is the only method that creates the per-address entry in
' mTcpTransResourceDict; Send, Receive and Disconnect only look it up and wait on its lock event,
' so a successful Connect must come first. Device responses are turned back into FDT XML by
' MakeCommResponse, and failures into CommunicationError documents by MakeCommErrResponse. A
' topology scan fans out up to 64 TcpScanThread workers over an address range, and the inverter
' trace runs as a separate state-machine task that StopTrace and Close stop.
Option Strict On

Imports Jigfdt.Fdt100
Imports System.Threading
Imports System.Net
Imports Draviria.DeviceSchema
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports System.Net.Sockets

''' <summary>
''' This implementation class is able to create the XSD formatted XML.
''' </summary>
''' <remarks>
''' This class is exposed as COM object and realize the following two interfaces,
''' Fdt100 IFdtCommunnication and Fdt100 IHITFdtFbInstanceData.
''' This class is contained in the CommMainImpl class, and the lifecycle is completely independent.
''' </remarks>
<ComClass()> _
Public Class ChannelTcpImpl
    Implements Jigfdt.Fdt100.IFdtChannel
    Implements Jigfdt.Fdt100.IFdtChannelSubTopology
    Implements Jigfdt.Fdt100.IFdtCommunication
    Implements Jigfdt.Fdt100.IFdtFunctionBlockData
    Implements IChannel
    Implements IHITInvTraceChannel


#Region "Constant Member Variables"

    Private Const cConnectResponse As String = _
                "<?xml version=""1.0"" encoding=""utf-16""?>" & _
                "<FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" & _
                "<ConnectResponse communicationReference=""@communicationReference@""/>" & _
                "</FDT>"

    ''' <summary>
    ''' Reply built by Disconnect once the device has been taken off the online list; like the
    ''' connect reply, only the communication reference is filled in.
    ''' </summary>
    Private Const cDisconnectResponse As String = _
                "<?xml version=""1.0"" encoding=""utf-16""?>" & _
                "<FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" & _
                "<DisconnectResponse communicationReference=""@communicationReference@""/>" & _
                "</FDT>"

    Private Const cTransactResponse As String = _
                "<?xml version=""1.0"" encoding=""utf-16""?>" & _
                "<FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" & _
                "<@command@ communicationReference=""@communicationReference@"" @attribute1@/>" & _
                "</FDT>"

    Private Const cReadDeviceIdResponse As String = _
                "<?xml version=""1.0"" encoding=""utf-16""?>" & _
                "<FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" & _
                "<ReadDeviceIdentificationRsp communicationReference=""@communicationReference@"" readDeviceIdCode=""@readDeviceIdCode@"" conformityLevel=""@conformityLevel@"" moreFollows=""@moreFollows@"" nextObjectId=""@nextObjectId@"" numberOfObjects=""@numberOfObjects@""/>" & _
                "@objectList@" & _
                "</FDT>"

    Private Const cCommErrResponse As String = _
                "<?xml version=""1.0"" encoding=""utf-16""?>" & _
                "<FDT xmlns=""x-schema:HITModbusCommunicationSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" & _
                "<fdt:CommunicationError tag=""@systemTag@"" communicationError=""@errorSymbol@"" @errorCodeAttribute@/>" & _
                "</FDT>"

    ''' <summary>
    ''' Answer to GetSupportedProtocols, naming this channel's single protocol by its UUID and
    ''' display name.
    ''' </summary>
    Private Const cSupportedProtocolResponse As String = _
                "<?xml version=""1.0"" encoding=""utf-16""?>" & _
                "<FDT xmlns=""x-schema:DTMProtocolsSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"">" & _
                "<fdt:BusCategories>" & _
                "<fdt:BusCategory busCategory=""@protocolId@"" busCategoryName=""@protocolName@"">" & _
                "<fdt:CommunicationTypeEntry communicationType=""supported""/>" & _
                "</fdt:BusCategory>" & _
                "</fdt:BusCategories>" & _
                "</FDT>"

    Private Const cScanResponseFrame As String = _
        "<?xml version=""1.0"" encoding=""utf-16""?>" & _
        "<TopologyScan xmlns=""x-schema:HITTopologyScanSchema.xml"" xmlns:hitdevice=""x-schema:HITDeviceSchema.xml"" xmlns:addr=""HITModbusAddressSchema"" xmlns:inf=""x-schema:DTMParameterSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml"" >" & _
        "@detectDeviceItems@" & _
        "</TopologyScan>"

    ''' <summary>
    ''' Filled with String.Format by position: {0} to {2} come from the matched table entry, {3},
    ''' {4} and {7} all receive the unit ID, {5} the IP text, {6} the port and {8} the concatenated
    ''' variant items.
    ''' </summary>
    Private Const cScanResponseItem As String = "<hitdevice:HitDevice fdt:manufacturerId=""{0}"" fdt:deviceTypeId=""{1}"" fdt:subDeviceType=""{2}"" busAddress=""{3}"">" & _
        "<inf:BusInformation>" & _
        "<inf:SlaveAddress slaveAddress=""{4}""/>" & _
        "<inf:UserDefinedBus>" & _
        "<addr:ModbusTCP tcpAddress=""{5}"" tcpPort=""{6}"" slaveAddress=""{7}""/>" & _
        "</inf:UserDefinedBus>" & _
        "</inf:BusInformation>" & _
        "<fdt:DeviceTypeVariants>{8}</fdt:DeviceTypeVariants>" & _
        "</hitdevice:HitDevice>"

    ''' <summary>
    ''' One variant per item of the matched scan device: {0} is the item's Idref and {1} the value
    ''' read from the device.
    ''' </summary>
    Private Const cScanResponseVarItem As String = "<fdt:DeviceTypeVariant orderCode=""{0}"" deviceTypeVariant=""{1}""/>"

    ''' <summary>
    ''' Upper bound on TcpScanThread workers alive at once in CheckDeviceModel; the same number is
    ''' handed to the ModbusTcpConManager constructor.
    ''' </summary>
    Private Const cScanPararelCount As Integer = 64
    ''' <summary>
    ''' Address counts above this make ScanRequest ask the user to confirm with OK or Cancel before
    ''' scanning.
    ''' </summary>
    Private Const cScanWarnCount As Long = 256
    ''' <summary>
    ''' Address counts above this are refused outright by ScanRequest, and CheckDeviceModel checks
    ''' the same limit again before starting any worker.
    ''' </summary>
    Private Const cScanMaxCount As Long = 1024
#End Region

#Region "Member Variables"
    ''' <summary>
    ''' Second part of the path returned by GetChannelPath; ChannelName can replace it.
    ''' </summary>
    Private mChannelTag As String = CommMainImpl.ChannelTCPName

    ''' <summary>
    ''' Parameter names and values are taken from the parent's parameter set once, in the
    ''' constructor, and exposed read-only through properties.
    ''' </summary>
    Private mChannelParameterNameList() As String
    Private mChannelParameterValueList As System.Collections.Generic.IDictionary(Of String, Fdt_Variant)

    ''' <summary>
    ''' Owns the TCP sessions, the unit IDs registered on each session and the frames sent and
    ''' received; the scan workers share this same instance.
    ''' </summary>
    Private mModbusTcpConManager As ModbusTcpConManager = Nothing
    ''' <summary>
    ''' Holds, per slave address, an AutoResetEvent used as a per-address lock and the frame Send
    ''' last put on the wire so Receive can wait for its reply; lookups and inserts are done under
    ''' SyncLock on the dictionary itself.
    ''' </summary>
    Private mTcpTransResourceDict As New Dictionary(Of String, TcpTransResourceMgr)      '<slaveaddress, seqno list>
    ''' <summary>
    ''' Next Modbus TCP transaction identifier; GenerateTransactionID hands it out and advances it
    ''' under mMutexTID, wrapping from 65535 back to 0.
    ''' </summary>
    Private mTransactionId As UInt16 = 0 'Initial value is immaterial
    Private mMutexTID As New Mutex()
    ''' <summary>
    ''' Source of the channel parameters, the FDT container used for topology and events, the schema
    ''' path and the thread manager that runs every queued task.
    ''' </summary>
    Private mCommMainImpl As CommMainImpl

    ''' <summary>
    ''' Set by Open and cleared by Close; ConnectRequest and ScanRequest refuse to start work while
    ''' it is False.
    ''' </summary>
    Private mIsOpened As Boolean = False

    ''' <summary>
    ''' Children attached through OnAddChild, keyed by system tag; ValidateAddChild caps it at 32
    ''' entries.
    ''' </summary>
    Private mLinkedDtmList As IDictionary(Of String, DeviceConnection) = New Dictionary(Of String, DeviceConnection)      '<systemTag, conn>
    ''' <summary>
    ''' Connections that completed Connect, keyed by communication reference; Connect adds,
    ''' Disconnect and Close remove, and TransactionRequest, Abort and DisconnectRequest only act on
    ''' references found here.
    ''' </summary>
    Private mOnlineDtmList As IDictionary(Of String, DeviceConnection) = New Dictionary(Of String, DeviceConnection)      '<communicationreference, conn>
    ''' <summary>
    ''' Loaded from TcpIdTranslationTable.xml in the constructor; it lists which registers to read
    ''' from each scanned address and the value patterns that identify a device type.
    ''' </summary>
    Private mTranslationTable As TcpIdTranslationTable

    ''' <summary>
    ''' Invoke id of the scan in progress, or empty when idle; ScanDevice sets and clears it,
    ''' ScanRequest compares against it and Close polls it.
    ''' </summary>
    Private mScaning As String = String.Empty
    ''' <summary>
    ''' Polled by the CheckDeviceModel loop; when True the running workers are stopped and the scan
    ''' result comes back empty.
    ''' </summary>
    Private mScanStop As Boolean = False

    ''' <summary>
    ''' Total and completed address counts used to compute the progress percentage reported during a
    ''' scan.
    ''' </summary>
    Private mTotalScanningCount As Integer
    Private mNowScanningCount As Integer

    '%%%IHITInvTrace start%%%
    Private Const cInvTraceStateInit As UInt16 = &H0US
    ''' <summary>
    ''' Task states of the trace state machine: send states sit in the 0x1000 range, receive states
    ''' in the 0x2000 range, and 0xF000 is the end state, which ReadTraceState also reports when no
    ''' trace task exists.
    ''' </summary>
    Private Const cInvTraceStateSendGetTraceData As UInt16 = &H1000US
    Private Const cInvTraceStateSendDeleteTraceData As UInt16 = &H1001US
    Private Const cInvTraceStateRecvGetTraceData As UInt16 = &H2000US
    Private Const cInvTraceStateRecvDeleteTraceData As UInt16 = &H2001US
    Private Const cInvTraceStateEnd As UInt16 = &HF000US

    Private CTRLFIELD_END_OF_TRACE As Byte = 1
    Private CTRLFIELD_END_ABORTED As Byte = 2
    Private CTRLFIELD_END_WAIT_TRIGGER As Byte = 4
    '%%%IHITInvTrace end%%%

    Private mInvTraceBuffManager As InvTraceBuffManager = Nothing
    ''' <summary>
    ''' Currently running trace task, or Nothing; StartTrace variants, StopTrace and Close all
    ''' replace or stop it.
    ''' </summary>
    Private mInvTraceTask As SingleTaskEx = Nothing
    ''' <summary>
    ''' Returned by ReadTraceState as the control field; each trace start resets it to 0.
    ''' </summary>
    Private mInvTraceLastCtrlField As Byte = 0
    ''' <summary>
    ''' Trace parameters of the last started trace; the UnitSize, BuffSize and PackSize properties
    ''' also overwrite the first three from the channel parameters.
    ''' </summary>
    Private mIHITInvTraceChannel_UnitSize As Integer = 0
    Private mIHITInvTraceChannel_BuffSize As Integer = 0
    Private mIHITInvTraceChannel_PackSize As Integer = 0
    Private mIHITInvTraceChannel_TraceMode As Byte = 0
    Private mIHITInvTraceChannel_DispMode As Byte = 0
    ''' <summary>
    ''' Retry limit handed to the trace task; both trace starters set it back to 5.
    ''' </summary>
    Private mIHITInvTraceChannel_RetryCountMax As Integer = 5
#End Region


    Public Enum TcpRequestType
        ClassRequest = 0
        VendorRequest
        DataRequest
        BackgroundStartRequest
        BackgroundStopRequest
    End Enum

#Region "Constructor"

    ''' <summary>
    ''' Builds the channel for its parent: reads the parameter lists, loads the device
    ''' identification table and creates the shared connection manager.
    ''' </summary>
    Friend Sub New(ByVal parent As CommMainImpl)
        mCommMainImpl = parent

        ' Looks up the value list stored under the Modbus TCP name in the parent's variables list;
        ' these are the parameter names exposed through ChannelParameterNameList.
        mChannelParameterNameList = mCommMainImpl.Parameter.VariablesList.GetValues(CommMainImpl.ModbusTCPName)
        mChannelParameterValueList = mCommMainImpl.Parameter.VariantList

        '------------------------------------------------------------------------------

        Dim Resource As String = DocTemplate.ReadXmlTextFile("TcpIdTranslationTable.xml")

        ' The identification table must deserialize here, because CheckDeviceModel clones its
        ' Items for every scan worker and has no other source.
        mTranslationTable = New TcpIdTranslationTable
        mTranslationTable.Deserialize(Resource)

        ' The manager is created before the lock, so the SyncLock has an object to lock on; inside
        ' it the check finds the instance already set.
        If mModbusTcpConManager Is Nothing Then
            mModbusTcpConManager = New ModbusTcpConManager(cScanPararelCount)
        End If
        SyncLock (mModbusTcpConManager)
            If mModbusTcpConManager Is Nothing Then
                mModbusTcpConManager = New ModbusTcpConManager(cScanPararelCount)
            End If
        End SyncLock

    End Sub
#End Region

#Region "IFdtChannel"
    ''' <summary>
    ''' Indicates if the communication between the call and callee is possible.
    ''' </summary>
    ''' <param name="parameterPath">
    ''' Path to individual parameter, format “Parameter/Parameter name”. Empty for any parameter.
    ''' </param>
    ''' <param name="protocolId">
    ''' Identification of the communication protocol.
    ''' </param>
    ''' <returns>Communication possible via the channel parameters provided</returns>
    ''' <remarks></remarks>
    Public Function GetChannelParameters(ByVal parameterPath As String, ByVal protocolId As String) As String Implements Jigfdt.Fdt100.IFdtChannel.GetChannelParameters

        ' No parameters are returned; the result is Nothing whatever path or protocol is asked
        ' for.
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtChannel::GetChannelParameters")

        Dim Result As String = Nothing

        '　Not supported yet.

        Return Result

    End Function

    ''' <summary>
    ''' Indicates the caller the path of the callee in the network topology parent component’s network view.
    ''' </summary>
    ''' <returns>
    ''' A unique path to channel providing the communication to the caller.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function GetChannelPath() As String Implements Jigfdt.Fdt100.IFdtChannel.GetChannelPath

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtChannel::GetChannelPath")

        Dim Result As String

        ' Joins the parent's system tag and the channel tag with a slash, so a parent tag "P1" and
        ' channel tag "CH" give "P1/CH".
        Result = mCommMainImpl.SystemTag & "/" & mChannelTag

        Return Result

    End Function

    ''' <summary>
    ''' Sets communication channel parameters within the FDT parameter set.
    ''' </summary>
    ''' <param name="parameterPath">
    ''' Path to individual parameter, format “Parameter/Parameter name”. Empty for any parameter.
    ''' </param>
    ''' <param name="protocolId">
    ''' Identification of the communication protocol.
    ''' </param>
    ''' <param name="XmlDocument">
    ''' In case parameterPath is not specified well-formed XML parameter set valid against FDT parameter type library for the dedicated protocol. Otherwise individual element or attribute value as string.
    ''' </param>
    ''' <returns>
    ''' False - Validation failed
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SetChannelParameters(ByVal parameterPath As String, ByVal protocolId As String, ByVal XmlDocument As String) As Boolean Implements Jigfdt.Fdt100.IFdtChannel.SetChannelParameters

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtChannel::SetChannelParameters")

        ' The parameters are ignored and False is always returned.
        Dim Result As Boolean = False

        '　Not supported yet.

        Return Result

    End Function
#End Region

#Region "IFdtChannelSubTopology"
    ''' <summary>
    ''' Inform the channel DTM that a device DTM (the child) was attached to the channel DTM (the parent)
    ''' The channel DTM may not reject the child DTM only by returning True.
    ''' </summary>
    ''' <param name="childsystemTag">
    ''' Systemtag with respect to the hierarchy level of the channel DTM
    ''' </param>
    ''' <remarks>
    ''' If the Child is already added, nothing is done.
    ''' Else, The child is added.　The systemTag identyfiing the Child mush at least be unique within the parent’s hierarchy level.
    ''' </remarks>
    Public Sub OnAddChild(ByVal childsystemTag As String) Implements Jigfdt.Fdt100.IFdtChannelSubTopology.OnAddChild

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtChannelSubTopology::OnAddChild")

        ' A repeated tag is ignored with a warning, which also keeps the Dictionary.Add at the end
        ' from throwing on a duplicate key.
        If mLinkedDtmList.ContainsKey(childsystemTag) Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "Already add")
            Return
        End If

        '<>>Device子群の追加
        Dim Conn As DeviceConnection = New DeviceConnection(Me, Me)
        ' The new connection remembers which child it serves; its slave address is filled in below
        ' from the child's bus information.
        Conn.DeviceSystemTag = childsystemTag

        'FDT/DtmDevice/BusInformation 要素属性情報の取得
        Dim Param As IDtmParameter
        Dim BusInformation As String
        ' The child DTM is fetched by tag, its FDT parameter document is read, and it is released
        ' again at once; the bus information string stays valid after the release.
        With DirectCast(mCommMainImpl.FdtContainer, IFdtTopology)
            Param = DirectCast(.GetDtmForSystemTag(childsystemTag), IDtmParameter)
            BusInformation = Param.GetParameters("FDT")
            Dim bSuccess As Boolean = .ReleaseDtmForSystemTag(childsystemTag)
        End With

        ' Prefix fdt maps to the FDT data types, mb to the Modbus address schema, and the empty
        ' prefix to the DTM parameter schema, which lets the XPath queries below name
        ' mb:ModbusTCP.
        Dim Schemas(,) As String = {{"fdt", "FDTDataTypesSchema.xml"}, {"mb", "HITModbusAddressSchema.xml"}, {"", "DTMParameterSchema.xml"}}
        Dim xmlDocument As New XdrXmlDocument(Schemas, mCommMainImpl.SchemaPath)
        ' A document that fails to load throws ArgumentException before anything is added to
        ' mLinkedDtmList.
        Dim bRet As Boolean = xmlDocument.LoadXmlDoc(BusInformation)
        If bRet = False Then
            Throw New ArgumentException("fieldbusFrame")
        End If

        ' The IP, port and unit ID are read from the ModbusTCP element under UserDefinedBus; a
        ' missing attribute yields whatever GetAttributeValue returns for it.
        Dim strTcpIp As String = xmlDocument.GetAttributeValue("//BusInformation/UserDefinedBus/mb:ModbusTCP/@tcpAddress")
        Dim strTcpPort As String = xmlDocument.GetAttributeValue("//BusInformation/UserDefinedBus/mb:ModbusTCP/@tcpPort")
        Dim strAddress As String = xmlDocument.GetAttributeValue("//BusInformation/UserDefinedBus/mb:ModbusTCP/@slaveAddress")

        Conn.SlaveAddress = MakeSlaveAddress(strTcpIp, strTcpPort, strAddress)

        ' The child becomes visible to ValidateRemoveChild, ConnectRequest, IsSlaveRegistered and
        ' ReadChildAddress once it is in this dictionary.
        mLinkedDtmList.Add(childsystemTag, Conn)

    End Sub

    ''' <summary>
    ''' Inform the channel DTM that a device DTM (the child) was removed from the channel DTM (the parent).
    ''' </summary>
    ''' <param name="childsystemTag">
    ''' Systemtag with respect to the hierarchy level of the channel DTM.
    ''' </param>
    ''' <remarks></remarks>
    Public Sub OnRemoveChild(ByVal childsystemTag As String) Implements Jigfdt.Fdt100.IFdtChannelSubTopology.OnRemoveChild

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtChannelSubTopology::OnRemoveChild")

        ' An unknown tag is reported as a warning and nothing is removed.
        If mLinkedDtmList.ContainsKey(childsystemTag) = False Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "Nothing a child concern with the systemTag")
            Return
        End If

        '<>>Device子群の削除
        mLinkedDtmList.Remove(childsystemTag)

    End Sub

    ''' <summary>
    ''' Indication from the communication channel DTM to start a scan.
    ''' </summary>
    ''' <param name="invokeId">
    ''' An invokeId unique within this interface shall be passed to the callee. (NOT USE)
    ''' </param>
    ''' <returns>
    ''' False - The scan didn’t start because of unavailability.
    ''' </returns>
    ''' <remarks>
    ''' The channel DTM runs the procedure below to detect devices. A string containing topology scan XML-document containing all addresses detected is backed via IFdtCommununicationEvents.OnScanResponse()
    ''' ＜FDT＞
    '''   ＜TopologyScan＞
    '''     ＜HitDevice＞
    '''       ：
    '''
    ''' If a scan request is repeated while the channel DTM has not responded to the previous request with ScanResponse, then the original scan request must be aborted. At minimum the callee will return the last completed topology scan, if any.
    ''' If the scan request repetition is caused by functions other than IFdtCommunication::ScanRequest it is abortion same as above.
    ''' </remarks>
    Public Function ScanRequest(ByVal invokeId As String) As Boolean Implements Jigfdt.Fdt100.IFdtChannelSubTopology.ScanRequest

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtChannelSubTopology::ScanRequest")

        ' A repeat request with the same invoke id as the running scan only raises the stop flag;
        ' CheckDeviceModel notices it, stops its workers and the scan ends with an empty result. A
        ' different invoke id falls through and starts a new scan.
        If mScaning = invokeId Then
            mScanStop = True
            Return True
        End If

        Dim bResult As Boolean = False

        ' Placeholders only; TryParse overwrites them on success and leaves the flags below to
        ' record failure.
        Dim ipScanStart As IPAddress = New IPAddress(0)
        Dim ipScanEnd As IPAddress = New IPAddress(0)

        Dim bIpScanStartOK As Boolean = True
        Dim bIpScanEndOK As Boolean = True

        ' The scan range comes from the ScanStartIP and ScanEndIP channel parameters, each parsed
        ' on its own.
        If False = IPAddress.TryParse(CStr(mCommMainImpl.Parameter.VariantList.Item("ScanStartIP").ToValue), ipScanStart) Then
            bIpScanStartOK = False
        End If

        If False = IPAddress.TryParse(CStr(mCommMainImpl.Parameter.VariantList.Item("ScanEndIP").ToValue), ipScanEnd) Then
            bIpScanEndOK = False
        End If

        ' If either end of the range fails to parse, both ends are replaced by a range computed
        ' from the first network adapter found; WMI is tried first and the NetworkInterface list
        ' is the fallback.
        If Not bIpScanStartOK Or Not bIpScanEndOK Then
            Dim listNIC As List(Of NICItem) = New List(Of NICItem)
            'Win32_NetworkAdapterConfiguration が使えない場合の代替処理
            If False = IpNetworkProps.GetNICListByWMI(listNIC) Then
                IpNetworkProps.GetNICListByNetworkInterface(listNIC)
            End If

            Dim strIpScan As String = String.Empty
            Dim strSmScan As String = String.Empty
            If listNIC.Count > 0 Then
                ' CalcScanRange writes the range start into the first string and the range end
                ' into the second; failure, or no adapter at all, ends the request with False.
                bResult = IpNetworkProps.CalcScanRange(listNIC(0), strIpScan, strSmScan)
                If Not bResult Then
                    Return False
                End If
            Else
                Return False
            End If

            ' Both strings from CalcScanRange are parsed with IPAddress.Parse, which throws if
            ' either is not a valid address.
            ipScanStart = IPAddress.Parse(strIpScan)
            ipScanEnd = IPAddress.Parse(strSmScan)
        End If

        Dim uiIPCount As UInt64 = 0
        bResult = GetScanIpCount(ipScanStart, ipScanEnd, uiIPCount)

        If Not bResult Then
            Return False
        End If

        ' Over the hard limit the user only gets an OK box and the request returns False.
        If uiIPCount > cScanMaxCount Then
            Dim strTitle As String = String.Format(My.Resources.MessageBoxTitleScanFormat, CommMainImpl.ModbusTCPName)
            Dim strScanWarnMes As String = String.Format(My.Resources.MessageBoxIPScanOverRange, cScanMaxCount)

            Dim dRes As DialogResult = MessageBox.Show(strScanWarnMes, strTitle, _
                                                       MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Return False
        End If

        ' Between 257 and 1024 addresses the user may cancel, which returns False without
        ' scanning.
        If uiIPCount > cScanWarnCount Then
            Dim strTitle As String = String.Format(My.Resources.MessageBoxTitleScanFormat, CommMainImpl.ModbusTCPName)
            Dim strScanWarnMes As String = String.Format(My.Resources.MessageBoxIPScanLongTime, cScanWarnCount)

            Dim dRes As DialogResult = MessageBox.Show(strScanWarnMes, strTitle, _
                                                       MessageBoxButtons.OKCancel, MessageBoxIcon.Warning)

            If dRes = DialogResult.Cancel Then Return False
        End If

        ' The resolved range is written back to the parameters because ScanDevice reads
        ' ScanStartIP and ScanEndIP again instead of receiving them, so a range derived from the
        ' adapter has to be stored first.
        mCommMainImpl.Parameter.VariantList.Item("ScanStartIP").SetValue(ipScanStart.ToString)
        mCommMainImpl.Parameter.VariantList.Item("ScanEndIP").SetValue(ipScanEnd.ToString)

        ' The open check comes after the dialogs and the write-back, so a closed channel still
        ' stores the range before reporting that scanning is not available.
        If Not mIsOpened Then
            DirectCast(mCommMainImpl.FdtContainer, IDtmEvents).OnErrorMessage(mCommMainImpl.SystemTag, My.Resources.ScanNotAvailable)
            Return False
        End If

        ' ScanDevice runs on the thread manager under the caller's invoke id; it sets mScaning
        ' only once it starts running.
        Dim t As SingleTask = New SingleTask("Category:Scan")
        t.Argument = Me
        t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf Me.ScanDevice)
        mCommMainImpl.ThreadManager.Start(invokeId, t)

        Return True

    End Function

    ''' <summary>
    ''' Opened communication makes it possible that the callee get the permission, See ‘Opening subtopology sequence’.
    ''' </summary>
    ''' <param name="childsystemTag">
    ''' (in) Systemtag with respect to the hierarchy level of the channel DTM
    ''' </param>
    ''' <returns>
    ''' False - The channel DTM rejects the child DTM.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function ValidateAddChild(ByVal childsystemTag As String) As Boolean Implements Jigfdt.Fdt100.IFdtChannelSubTopology.ValidateAddChild

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtChannelSubTopology::ValidateAddChild")

        ' The 33rd child and every later one is rejected with an error message to the frame
        ' application.
        If mLinkedDtmList.Count >= 32 Then
            Dim ev As IDtmEvents = DirectCast(mCommMainImpl.FdtContainer, IDtmEvents)
            ev.OnErrorMessage(mCommMainImpl.SystemTag, My.Resources.AddingDtmIsLimitted)

            SharedResource.TraceEvent(TraceEventType.Warning, 0, "Count of linked dtm over")
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Opened communication makes it possible that the callee get the permission, See ‘Opening subtopology sequence’.
    ''' Closing of the channel always succeed. See ‘Closing subtopology sequence’.
    ''' </summary>
    ''' <param name="childsystemTag">
    ''' (in) Systemtag with respect to the hierarchy level of the channel DTM
    ''' </param>
    ''' <returns>
    ''' False - The channel DTM rejects the child DTM.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function ValidateRemoveChild(ByVal childsystemTag As String) As Boolean Implements Jigfdt.Fdt100.IFdtChannelSubTopology.ValidateRemoveChild

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtChannelSubTopology::ValidateRemoveChild")

        ' Removal is refused for a tag that was never added and for a child whose connection is
        ' currently online.
        If mLinkedDtmList.ContainsKey(childsystemTag) = False Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "No dtm with the systemTag, not remove")
            Return False
        Else
            'リンクされてるときは、リンクされたDeviceが存在するときは、削除OK
            Dim myConn As DeviceConnection = mLinkedDtmList(childsystemTag)
            ' A child that never connected may have no communication reference; the Nothing check
            ' keeps ContainsKey from being called with a null key.
            Dim myCommunicationReference As String = myConn.CommunicationReference()
            If myCommunicationReference IsNot Nothing AndAlso mOnlineDtmList.ContainsKey(myCommunicationReference) Then
                SharedResource.TraceEvent(TraceEventType.Warning, 0, "Now online, no removable")
                Return False
            End If
        End If

        Return True

    End Function
#End Region

#Region "IFdtCommunication"
    ''' <summary>
    ''' Abort the current communication.
    ''' This method does not return a completion notification event.
    ''' </summary>
    ''' <param name="fieldbusFrame">
    ''' Data format according to fieldbus protocol, encapsulated by XML.
    ''' </param>
    ''' <remarks>
    ''' If the provided communication reference is not established or the current communication of the communication reference is already in processing of canceling a command, then this method shall do nothing.
    ''' If the provided communication reference is established, this method cancels the frame associated the communicationReference at first. It also prevents request which is arrived later immediately from executing, and responds the CommunicationError that an abort was performed.</remarks>
    Public Sub Abort(ByVal fieldbusFrame As String) Implements Jigfdt.Fdt100.IFdtCommunication.Abort

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtCommunication::Abort")

        Dim strAbort As String
        Dim strCommunicationReference As String

        ' The Modbus communication schema is the default namespace, so the abort element and its
        ' communicationReference attribute can be found without a prefix.
        Dim Schemas(,) As String = {{"fdt", "FDTDataTypesSchema.xml"}, {"mb", "HITModbusAddressSchema.xml"}, {"", "HITModbusCommunicationSchema.xml"}}
        Dim xmlDocument As New XdrXmlDocument(Schemas, mCommMainImpl.SchemaPath)

        Dim bRet As Boolean = xmlDocument.LoadXmlDoc(fieldbusFrame)
        If bRet = False Then
            Throw New ArgumentException("fieldbusFrame")
        End If

        ' Only the first child element of FDT is examined, and only an element named Abort has any
        ' effect.
        strAbort = xmlDocument.GetXmlChildTagName("//FDT")
        ' The reference is taken from the first communicationReference attribute anywhere in the
        ' document.
        strCommunicationReference = xmlDocument.GetAttributeValue("//@communicationReference")

        ' An abort for a reference that is not online is silently ignored, as the remarks require.
        If Not mOnlineDtmList.ContainsKey(strCommunicationReference) Then
            Return
        End If

        Select Case strAbort
            Case "Abort"
                ' Cancelling is left to the online DeviceConnection itself; no reply is generated
                ' here.
                DirectCast(mOnlineDtmList(strCommunicationReference), DeviceConnection).Abort()
        End Select

    End Sub

    ''' <summary>
    ''' Request to open a communication link to form a dedicated device instance described by the specified deviceType.
    ''' Caller shall pass ConnectResponse event handler (passed in this function) in IFdtCommunication.OpenRequest().
    ''' If the open request succeeds, transactions via the channel are possible.
    ''' </summary>
    ''' <param name="callBack">
    ''' (in) A callback method to trigger the connect completion notification.(ConnectResponse)
    ''' </param>
    ''' <param name="invokeId">
    ''' (in) An invokeId unique within this interface shall be passed to the callee.
    ''' </param>
    ''' <param name="protocolId">
    ''' (in) Identification of the communication protocol.
    ''' </param>
    ''' <param name="fieldbusFrame">
    ''' (in) Data format according to fieldbus protocol, encapsulated by XML.
    ''' </param>
    ''' <returns>
    ''' False – The formatting of fieldbusFrame is not valid OR the rejection of the open transaction caused by the invokeId overlapping.
    '''</returns>
    ''' <remarks>
    ''' The interface “IFdtCommunication” is only supported by the channel DTM. So the DTM (caller) calls the method.
    ''' 　　・When two or more opening communication is caused by device DTM, the channel DTM opens only one communication.
    ''' 　　・When two or more opening communication is executed by the device DTM at the same time, the channel DTM does not perform the superposition call.
    ''' </remarks>
    Public Function ConnectRequest(ByVal callBack As IFdtCommunicationEvents, ByVal invokeId As String, ByVal protocolId As String, ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.ConnectRequest

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtCommunication::ConnectRequest")

        ' Only a missing callback throws; every other rejection below returns False.
        If callBack Is Nothing Then
            Throw New ArgumentNullException("callBack")
        End If

        ' The caller's protocol id is lowercased before comparison, while the constant is compared
        ' as stored.
        If protocolId.ToLowerInvariant <> CommMainImpl.ModbusTCPUuid Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "Protocol unmatch")
            Return False
        End If

        ' Without Open nothing can connect, so the request is refused before the frame is even
        ' parsed.
        If mIsOpened = False Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "Now offline, we can not have connection")
            Return False
        End If

        Dim conn As DeviceConnection
        Dim slaveAddress As String

        Dim Schemas(,) As String = {{"fdt", "FDTDataTypesSchema.xml"}, {"fdtparam", "DTMParameterSchema.xml"}, {"mb", "HITModbusAddressSchema.xml"}, {"", "HITModbusCommunicationSchema.xml"}}
        Dim xmlDocument As New XdrXmlDocument(Schemas, mCommMainImpl.SchemaPath)

        Dim bRet As Boolean = xmlDocument.LoadXmlDoc(fieldbusFrame)
        If bRet = False Then
            Throw New ArgumentException("fieldbusFrame")
        End If

        ' The system tag uses the fdt prefix and the address attributes sit on the mb:ModbusTCP
        ' child of ConnectRequest.
        Dim strSystemTag As String = xmlDocument.GetAttributeValue("//ConnectRequest/@fdt:systemTag")
        Dim strAddress As String = xmlDocument.GetAttributeValue("//ConnectRequest/mb:ModbusTCP/@slaveAddress")
        Dim strTcpIp As String = xmlDocument.GetAttributeValue("//ConnectRequest/mb:ModbusTCP/@tcpAddress")
        Dim strTcpPort As String = xmlDocument.GetAttributeValue("//ConnectRequest/mb:ModbusTCP/@tcpPort")

        ' A missing unit ID defaults to 255 and a missing port to 502, the registered Modbus TCP
        ' port.
        If String.IsNullOrEmpty(strAddress) Then
            strAddress = CByte(&HFF).ToString
        End If
        If String.IsNullOrEmpty(strTcpPort) Then
            strTcpPort = CUShort(502).ToString
        End If

        ' The IP must parse as an address and the port must lie in 1 to 65535; a port that is not
        ' numeric makes CUInt throw rather than reach the error branch.
        If Not String.IsNullOrEmpty(strTcpIp) Then
            Dim pip As String = strTcpIp
            Dim ipaddr As IPAddress = Nothing

            If Not IPAddress.TryParse(pip, ipaddr) OrElse _
                CUInt(strTcpPort) < 1 Or 65535 < CUInt(strTcpPort) Then
                ' The jump shares the error reporting of the Else branch, so an invalid address
                ' and a missing address produce the same message and return False.
                GoTo LB_UNSPECIFIED_IP
            End If
        Else
LB_UNSPECIFIED_IP:
            Dim ev As IDtmEvents = DirectCast(mCommMainImpl.FdtContainer, IDtmEvents)
            ev.OnErrorMessage(mCommMainImpl.SystemTag, My.Resources.UnspecifiedIP)

            SharedResource.TraceEvent(TraceEventType.Warning, 0, "IP address is not specified.")

            Return False
        End If

        ' The key is built the same way as in OnAddChild, so a linked child and a new connection
        ' to the same device produce the same string.
        slaveAddress = MakeSlaveAddress(strTcpIp, strTcpPort, strAddress)

        ' A child already linked under the channel reuses its connection object; any other tag
        ' must either be the all-zero tag or have parent nodes in the topology, otherwise the
        ' frame is rejected with an exception.
        If mLinkedDtmList.ContainsKey(strSystemTag) Then
            conn = mLinkedDtmList(strSystemTag)
        Else
            ' An empty array here means the topology reported no parents for the tag.
            Dim parentDtms As String() = GetParentSystemTag(strSystemTag)

            '指定されたデバイスが一つ上位の親DeviceDTMに紐付いているか？
            If (String.Compare(strSystemTag, "00000000-0000-0000-0000-000000000000") <> 0) AndAlso (parentDtms.Length = 0) Then
                '上位の親Deviceがない（もしくは上位がCommMainでない)
                Throw New ArgumentException("fieldbusFrame.systemTag")
            Else

                ' Connections created for deeper devices are not added to mLinkedDtmList; Connect
                ' later uses that absence to choose the shared-session branch.
                conn = New DeviceConnection(Me, Me)
                conn.DeviceSystemTag = strSystemTag

            End If
        End If

        ' Another online connection with the identical address string blocks this one; the
        ' comparison is textual, so the port and unit text must match exactly as produced by
        ' MakeSlaveAddress.
        If IsSlaveOnlineed(slaveAddress) Then
            Dim ev As IDtmEvents = DirectCast(mCommMainImpl.FdtContainer, IDtmEvents)
            ev.OnErrorMessage(mCommMainImpl.SystemTag, My.Resources.ConflictSlaveAddress)
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "The address is conflicted")
            Return False
        End If

        ' The callback, address and header are set before the task is queued, because conn.Connect
        ' runs later on another thread and reads them there.
        conn.FdtCommunicationEvents = callBack
        conn.SlaveAddress = slaveAddress
        conn.MessageHeaderByte = Nothing

        Dim t As SingleTask = New SingleTask("Category:Connect")
        t.Argument = Nothing
        t.CallbackDelegate = Nothing
        t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Connect)
        ' True only means the connect task was queued under the caller's invoke id; the outcome of
        ' the connection is reported later, not through this return value.
        mCommMainImpl.ThreadManager.Start(invokeId, t)

        bRet = True

        Return bRet

    End Function

    ''' <summary>
    ''' Method to close the communication link.
    ''' (This method does not return a completion notification event)
    ''' </summary>
    ''' <param name="invokeId">
    ''' (in) An invokeId unique within this interface shall be passed to the callee.
    ''' </param>
    ''' <param name="fieldbusFrame">
    ''' (in) Data format according to fieldbus protocol, encapsulated by XML.
    ''' </param>
    ''' <returns>
    ''' False – The formatting of fieldbusFrame is not valid OR the rejection of the disconnect transaction caused by the invokeId overlapping.
    ''' </returns>
    ''' <remarks></remarks>
    Public Function DisconnectRequest(ByVal invokeId As String, ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.DisconnectRequest

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtCommunication::DisconnectRequest")

        Dim strCommunicationReference As String
        Dim conn As DeviceConnection

        Dim Schemas(,) As String = {{"fdt", "FDTDataTypesSchema.xml"}, {"fdtparam", "DTMParameterSchema.xml"}, {"mb", "HITModbusAddressSchema.xml"}, {"", "HITModbusCommunicationSchema.xml"}}
        Dim xmlDocument As New XdrXmlDocument(Schemas, mCommMainImpl.SchemaPath)

        Dim bRet As Boolean = xmlDocument.LoadXmlDoc(fieldbusFrame)
        If bRet = False Then
            Throw New ArgumentException("fieldbusFrame")
        End If

        ' Only the communication reference is needed; a reference that is not online returns
        ' False, with the reference written to the verbose trace.
        strCommunicationReference = xmlDocument.GetAttributeValue("//DisconnectRequest/@communicationReference")

        If Not mOnlineDtmList.ContainsKey(strCommunicationReference) Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "Now offline, disconnect is not necesary")
            SharedResource.TraceEvent(TraceEventType.Verbose, 0, "The communicationReference is " & vbCr & strCommunicationReference)
            Return False
        End If

        conn = mOnlineDtmList(strCommunicationReference)

        ' The disconnect itself runs later on the thread manager, so True here means only that the
        ' task was queued.
        Dim t As SingleTask = New SingleTask("Category:Disconnect")
        t.Argument = Nothing
        t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Disconnect)
        mCommMainImpl.ThreadManager.Start(invokeId, t)

        bRet = True

        Return bRet

    End Function

    ''' <summary>
    ''' Optional method to be requested by host DTM to get the list of protocols supported.
    ''' </summary>
    ''' <returns>
    ''' Protocols supported by the DTM
    ''' </returns>
    ''' <remarks>
    ''' The specifications of the XML-document below
    ''' According to the " DTMProtocolDtmProtocolsSchema " element, the DTM returns the protocol that it corresponds as the XML-document.
    ''' ＜FDT＞
    ''' 　＜ BusCategories ＞
    ''' 　　　＜BusCategory busCategory="{4D30486D-E983-4955-8D1D-FFD49B32B823}" busCategoryName="Modbus RTU">
    ''' 　　　　　＜CommunicationTypeEntry communicationType="supported"/>
    ''' 　　　＜/BusCategory >
    ''' 　＜/ BusCategories ＞
    '''　＜/FDT＞
    '''</remarks>
    Public Function GetSupportedProtocols() As String Implements Jigfdt.Fdt100.IFdtCommunication.GetSupportedProtocols

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtCommunication::GetSupportedProtocols")

        Dim result As String

        ' Both tokens are replaced, giving one BusCategory entry for this channel's protocol.
        result = cSupportedProtocolResponse.Replace("@protocolId@", CommMainImpl.ModbusTCPUuid)
        result = result.Replace("@protocolName@", CommMainImpl.ModbusTCPName)

        Return result

    End Function

    ''' <summary>
    ''' Optional method to be requested by HostDTM to mark the Begin of a fieldbus command sequence.
    ''' </summary>
    ''' <param name="fieldbusFrame">
    ''' Data format according to fieldbus protocol, encapsulated by XML.
    ''' </param>
    ''' <returns>
    ''' Always False
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SequenceBegin(ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.SequenceBegin

        ' Sequence handling is not offered, so the frame is ignored and False is returned.
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtCommunication::SequenceBegin")

        '  "SequenceBegin"コールバックはサポートしない

        Return False

    End Function

    ''' <summary>
    ''' Optional method to be requested by HostDTM to mark the End of a fieldbus command sequence.
    ''' </summary>
    ''' <param name="fieldbusFrame">
    ''' Data format according to fieldbus protocol, encapsulated by XML.
    ''' </param>
    ''' <returns>
    ''' Always False
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SequenceEnd(ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.SequenceEnd

        ' Same as SequenceBegin: the frame is ignored.
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtCommunication::SequenceEnd")

        '  "SequenceEnd"コールバックはサポートしない

        Return False

    End Function

    ''' <summary>
    ''' Optional method to be requested by HostDTM to mark the Start of a fieldbus command sequence.
    ''' </summary>
    ''' <param name="fieldbusFrame">
    ''' Data format according to fieldbus protocol, encapsulated by XML.
    ''' </param>
    ''' <returns>
    ''' Always False
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SequenceStart(ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.SequenceStart

        ' Same as SequenceBegin: the frame is ignored.
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtCommunication::SequenceStart")

        '  "SequenceStart"コールバックはサポートしない

        Return False

    End Function

    ''' <summary>
    ''' Optional method to be requested by HostDTM for communication services.
    ''' </summary>
    ''' <param name="invokeId">
    ''' An invokeId unique for this interface is passed to the recipient
    ''' </param>
    ''' <param name="fieldbusFrame">
    ''' Data format according to fieldbus protocol, encapsulated by XML.
    ''' </param>
    ''' <returns>
    ''' False – The formatting of fieldbusFrame is not valid
    '''         OR the rejection of the transaction caused by the source DTM blocking caused by the invokeId overlapping.
    ''' </returns>
    ''' <remarks>
    ''' The interface IFdtCommunication is only supported by the channel DTM. So a DTM calls the method to communicate with the device.
    ''' </remarks>
    Public Function TransactionRequest(ByVal invokeId As String, ByVal fieldbusFrame As String) As Boolean Implements Jigfdt.Fdt100.IFdtCommunication.TransactionRequest
        Const cDiag As Integer = TraceEventType.Information
        Const cDiagCode As Integer = 0
        Const cDiagMsg As String = "IFdtCommunication::TransactionRequest at "
        ' The trace line carries the time of day, so the gap between successive transaction
        ' requests can be read from the log.
        SharedResource.TraceEvent(CType(cDiag, TraceEventType), cDiagCode, cDiagMsg & Date.Now.TimeOfDay.ToString)

        ' Every queued task is keyed by invoke id, so an empty or missing one is rejected with an
        ' exception.
        If invokeId Is Nothing OrElse invokeId.Length() = 0 Then
            SharedResource.TraceEvent(TraceEventType.Error, 0, invokeId)
            Throw New ArgumentException("invokeId")
        End If

        Dim conn As DeviceConnection

        Dim regex As Regex
        Dim pattern As String
        Dim match As Match

        ' Group 1 captures the first element name after the FDT start tag and group 2 the
        ' communicationReference value, which must consist of hex digits and dashes; a frame such
        ' as <FDT ...><ReadCoilsReq communicationReference="ab-12" startAddress="1"
        ' quantity="8"/></FDT> yields "ReadCoilsReq" and "ab-12".
        pattern = "<FDT[^>]*>[^<]*<(\w+)(?:\s*|.*)*communicationReference\s*=\s*""([0-9a-fA-F-]+)"""
        regex = New Regex(pattern)
        match = regex.Match(fieldbusFrame)
        If Not match.Success Then
            SharedResource.TraceEvent(TraceEventType.Error, 0, fieldbusFrame)
            Throw New ArgumentException("fieldbusFrame")
        End If
        Dim clssname As String, communicationReference As String
        clssname = match.Groups(1).Value
        communicationReference = match.Groups(2).Value

        ' Requests for a reference that is not online return False before any attribute is parsed.
        If Not mOnlineDtmList.ContainsKey(communicationReference) Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "No connected")
            SharedResource.TraceEvent(TraceEventType.Verbose, 0, "The communicationReference is " & vbCr & communicationReference)
            Return False
        End If

        conn = mOnlineDtmList(communicationReference)

        ' Each branch below fills the PDU and points the task at the connection's Transaction
        ' method; the task is named by the communication reference.
        Dim pdu As PduData
        Dim t As SingleTask = New SingleTask(communicationReference)
        pdu = New PduData

        Select Case clssname

            Case "ReadCoilsReq"

                ' The alternation repeated twice lets startAddress and quantity appear in either
                ' order; an attribute whose text is exactly "0" is rejected, and UInt16.Parse
                ' throws on values above 65535.
                pattern = "<ReadCoilsReq\s(?:[^>]*startAddress\s*=\s*""(\d+)""|[^>]*quantity\s*=\s*""(\d+)""){2}"
                Dim rgxRCR As New Regex(pattern)
                Dim matchRCR As Match = rgxRCR.Match(fieldbusFrame)

                If Not matchRCR.Success OrElse _
                    matchRCR.Groups(1).Value = "0" OrElse _
                    matchRCR.Groups(2).Value = "0" Then
                    Throw New ArgumentException("fieldbusFrame.ReadCoilsReq")
                End If

                Dim rcrStartAddress As UInt16
                Dim rcrQuantity As UInt16

                ' Both values are parsed as decimal text; building the actual Modbus request is
                ' left to PduManager, which may still refuse it.
                rcrStartAddress = UInt16.Parse(matchRCR.Groups(1).Value)
                rcrQuantity = UInt16.Parse(matchRCR.Groups(2).Value)

                If Not PduManager.MakePduReq_ReadCoils(pdu, rcrStartAddress, rcrQuantity) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "ReadHoldingRegistersReq"

                ' Same two-attribute form as the coil read; the literal value "0" for either
                ' attribute is rejected.
                pattern = "ReadHoldingRegistersReq\s(?:[^>]*startAddress\s*=\s*""(\d+)""|[^>]*quantity\s*=\s*""(\d+)""){2}"
                Dim rgxRHRR As New Regex(pattern)
                Dim matchRHRR As Match = rgxRHRR.Match(fieldbusFrame)

                If Not matchRHRR.Success OrElse _
                    matchRHRR.Groups(1).Value = "0" OrElse _
                    matchRHRR.Groups(2).Value = "0" Then
                    Throw New ArgumentException("fieldbusFrame.ReadHoldingRegistersReq")
                End If

                Dim rhrrStartAddress As UInt16
                Dim rhrrQuantity As UInt16

                rhrrStartAddress = UInt16.Parse(matchRHRR.Groups(1).Value)
                rhrrQuantity = UInt16.Parse(matchRHRR.Groups(2).Value)

                If Not PduManager.MakePduReq_ReadHoldingRegister(pdu, rhrrStartAddress, rhrrQuantity) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "WriteSingleCoilReq"

                ' outputAddress must not be "0"; singleCoilValue may be any digit string, but only
                ' its first digit is used, so "10" is read as 1 and "0" as 0.
                pattern = "WriteSingleCoilReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*singleCoilValue\s*=\s*""(\d+)""){2}"
                Dim rgxWSCR As New Regex(pattern)
                Dim matchWSCR As Match = rgxWSCR.Match(fieldbusFrame)

                If Not matchWSCR.Success OrElse _
                    matchWSCR.Groups(1).Value = "0" OrElse _
                   String.IsNullOrEmpty(matchWSCR.Groups(2).Value) Then
                    Throw New ArgumentException("fieldbusFrame.WriteSingleCoilReq")
                End If

                Dim wscrOAddress As UInt16
                Dim wscrSCValue As UInt16

                wscrOAddress = UInt16.Parse(matchWSCR.Groups(1).Value)
                wscrSCValue = UInt16.Parse(matchWSCR.Groups(2).Value.Substring(0, 1))

                If Not PduManager.MakePduReq_WriteSingleCoil(pdu, wscrOAddress, wscrSCValue) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "WriteSingleRegisterReq"

                ' singleRegister is hex text whose length must be a multiple of four; "00FF" gives
                ' 255, and eight characters are accepted only if the value still fits in 16 bits,
                ' as in "000012AB".
                pattern = "WriteSingleRegisterReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*singleRegister\s*=\s*""(\w+)""){2}"
                Dim rgxWSRR As New Regex(pattern)
                Dim matchWSRR As Match = rgxWSRR.Match(fieldbusFrame)

                If Not matchWSRR.Success OrElse _
                    matchWSRR.Groups(1).Value = "0" OrElse _
                    String.IsNullOrEmpty(matchWSRR.Groups(2).Value) OrElse _
                    matchWSRR.Groups(2).Value.Length Mod 4 <> 0 Then
                    Throw New ArgumentException("fieldbusFrame.WriteSingleRegisterReq")
                End If

                Dim wsrrOAddress As UInt16
                Dim wsrrSRegister As UInt16

                wsrrOAddress = UInt16.Parse(matchWSRR.Groups(1).Value)
                wsrrSRegister = Convert.ToUInt16(matchWSRR.Groups(2).Value, 16)

                If Not PduManager.MakePduReq_WriteSingleRegister(pdu, wsrrOAddress, wsrrSRegister) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "DiagnosticsReq"

                ' The lookahead makes diagnosticsSubFct required while diagnosticsData stays
                ' optional; the data must have an even number of characters, so an absent or empty
                ' data attribute passes.
                pattern = "DiagnosticsReq\s(?=[^>]*diagnosticsSubFct\s*=\s*""(\w+)"")(?:[^>]*diagnosticsData\s*=\s*""(\w+)"")?"
                Dim rgxDR As New Regex(pattern)
                Dim matchDR As Match = rgxDR.Match(fieldbusFrame)

                If Not matchDR.Success OrElse
                 (matchDR.Groups(2).Value.Length Mod 2 <> 0) Then
                    Throw New ArgumentException("fieldbusFrame.DiagnosticsReq")
                End If

                ' The sub-function is parsed as hex into 16 bits and the data string is handed
                ' over unparsed.
                If Not PduManager.MakePduReq_Diagnostics(pdu, Convert.ToUInt16(matchDR.Groups(1).Value, 16), matchDR.Groups(2).Value) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "WriteMultipleCoilsReq"

                ' The coil values must be digits only and non-empty; how the digit string becomes
                ' coil bits is left to PduManager.
                pattern = "WriteMultipleCoilsReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*multipleCoilValues\s*=\s*""(\d+)""){2}"
                Dim rgxWMCR As New Regex(pattern)
                Dim matchWMCR As Match = rgxWMCR.Match(fieldbusFrame)

                If Not matchWMCR.Success OrElse _
                    matchWMCR.Groups(1).Value = "0" OrElse _
                       String.IsNullOrEmpty(matchWMCR.Groups(2).Value) Then
                    Throw New ArgumentException("fieldbusFrame.WriteMultipleCoilsReq")
                End If

                Dim wmcrOAddress As UInt16

                wmcrOAddress = UInt16.Parse(matchWMCR.Groups(1).Value)

                If Not PduManager.MakePduReq_WriteMultipleCoils(pdu, wmcrOAddress, matchWMCR.Groups(2).Value) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "WriteMultipleRegistersReq"

                ' registerValues carries four hex characters per register, so "0001FFFF" describes
                ' two registers; lengths that are not a multiple of four are rejected.
                pattern = "WriteMultipleRegistersReq\s(?:[^>]*outputAddress\s*=\s*""(\d+)""|[^>]*registerValues\s*=\s*""(\w+)""){2}"
                Dim rgxWMRR As New Regex(pattern)
                Dim matchWMRR As Match = rgxWMRR.Match(fieldbusFrame)

                If Not matchWMRR.Success OrElse _
                    matchWMRR.Groups(1).Value = "0" OrElse _
                       String.IsNullOrEmpty(matchWMRR.Groups(2).Value) OrElse _
                       matchWMRR.Groups(2).Value.Length Mod 4 <> 0 Then
                    Throw New ArgumentException("fieldbusFrame.WriteMultipleRegistersReq")
                End If

                Dim wmrrOAddress As UInt16

                wmrrOAddress = UInt16.Parse(matchWMRR.Groups(1).Value)

                If Not PduManager.MakePduReq_WriteMultipleRegisters(pdu, wmrrOAddress, matchWMRR.Groups(2).Value) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "ReadDeviceIdentificationReq"

                ' Both attributes are required but may appear in either order.
                pattern = "ReadDeviceIdentificationReq\s(?:[^>]*readDeviceIdCode\s*=\s*""(\w+)""|[^>]*objectId\s*=\s*""(\w+)""){2}"
                Dim rgxRDIR As New Regex(pattern)
                Dim matchRDIR As Match = rgxRDIR.Match(fieldbusFrame)

                If Not matchRDIR.Success Then
                    Throw New ArgumentException("fieldbusFrame.ReadDeviceIdentificationReq")
                End If

                Dim rdirRdCode As Byte
                Dim rdirObjectId As Byte

                ' The read code is parsed as decimal and the object id as hex, so readDeviceIdCode
                ' "1" and objectId "0A" give 1 and 10; values above 255 throw OverflowException.
                rdirRdCode = Byte.Parse(matchRDIR.Groups(1).Value, System.Globalization.NumberStyles.Integer)
                rdirObjectId = Byte.Parse(matchRDIR.Groups(2).Value, System.Globalization.NumberStyles.AllowHexSpecifier)

                If Not PduManager.MakePduReq_EIT_ReadDeviceIdentification(pdu, rdirRdCode, rdirObjectId) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "EzsqDownLoadReadyReq"

                pattern = "EzsqDownLoadReadyReq\s(?:[^>]*requestCode\s*=\s*""(\d+)""|[^>]*frameCount\s*=\s*""(\d+)""){2}"
                Dim rgxEDLRR As New Regex(pattern)
                Dim matchEDLRR As Match = rgxEDLRR.Match(fieldbusFrame)

                ' requestCode must be exactly "1" or "2"; frameCount is any decimal digit string
                ' that fits in 32 bits.
                If Not matchEDLRR.Success OrElse _
                    Not (matchEDLRR.Groups(1).Value = CByte(1).ToString OrElse matchEDLRR.Groups(1).Value = CByte(2).ToString) Then
                    Throw New ArgumentException("fieldbusFrame.EzsqDownLoadReadyReq")
                End If

                Dim edlrrRqCode As UInt16
                Dim edlrrFrmCount As UInt32

                edlrrRqCode = UInt16.Parse(matchEDLRR.Groups(1).Value)
                edlrrFrmCount = UInt32.Parse(matchEDLRR.Groups(2).Value)

                If Not PduManager.MakePduReq_EzsqDownLoadReadyReq(pdu, edlrrRqCode, edlrrFrmCount) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "EzsqDownLoadReqReq"

                pattern = "EzsqDownLoadReqReq\s(?:[^>]*programData\s*=\s*""(\w+)"")"
                Dim rgxEDLRR As New Regex(pattern)
                Dim matchEDLRR As Match = rgxEDLRR.Match(fieldbusFrame)

                ' programData must be non-empty hex text of even length and at most 16 characters,
                ' that is one to eight bytes.
                If Not matchEDLRR.Success OrElse _
                    String.IsNullOrEmpty(matchEDLRR.Groups(1).Value) OrElse _
                    Not (matchEDLRR.Groups(1).Value.Length Mod 2 = 0 AndAlso
                         matchEDLRR.Groups(1).Value.Length <= 16) Then
                    Throw New ArgumentException("fieldbusFrame.EzsqDownLoadReqReq")
                End If

                If Not PduManager.MakePduReq_EzsqDownLoadRequestReq(pdu, matchEDLRR.Groups(1).Value) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "EzsqUpLoadReadyReq"

                ' Only requestCode is read; the text must be exactly "1" or "2".
                pattern = "EzsqUpLoadReadyReq\s(?:[^>]*requestCode\s*=\s*""(\d+)""){1}"
                Dim rgxEULRR As New Regex(pattern)
                Dim matchEULRR As Match = rgxEULRR.Match(fieldbusFrame)

                If Not matchEULRR.Success OrElse _
                    Not (matchEULRR.Groups(1).Value = CByte(1).ToString OrElse matchEULRR.Groups(1).Value = CByte(2).ToString) Then
                    Throw New ArgumentException("fieldbusFrame.EzsqUpLoadReadyReq")
                End If

                Dim euLRRRequestCode As UInt16

                euLRRRequestCode = UInt16.Parse(matchEULRR.Groups(1).Value)

                If Not PduManager.MakePduReq_EzsqUpLoadReadyReq(pdu, euLRRRequestCode) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "EzsqUpLoadReqReq"

                pattern = "EzsqUpLoadReqReq\s(?:[^>]*requestCode\s*=\s*""(\d+)""){1}"
                Dim rgxEULRQR As New Regex(pattern)
                Dim matchEULRQR As Match = rgxEULRQR.Match(fieldbusFrame)

                ' For the upload request itself the accepted codes are "0" and "1".
                If Not matchEULRQR.Success OrElse _
                   Not (matchEULRQR.Groups(1).Value = CByte(0).ToString OrElse matchEULRQR.Groups(1).Value = CByte(1).ToString) Then
                    Throw New ArgumentException("fieldbusFrame.EzsqUpLoadReqReq")
                End If

                Dim euLRQRequestCode As UInt16

                euLRQRequestCode = UInt16.Parse(matchEULRQR.Groups(1).Value)

                If Not PduManager.MakePduReq_EzsqUpLoadRequestReq(pdu, euLRQRequestCode) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "EzsqEepromReqReq"

                pattern = "EzsqEepromReqReq\s(?:[^>]*requestCode\s*=\s*""(\d+)""|[^>]*requestParam\s*=\s*""(\d+)""){2}"
                Dim rgxEERR As New Regex(pattern)
                Dim matchEERR As Match = rgxEERR.Match(fieldbusFrame)

                ' requestCode must be "0" or "1" and requestParam "1" or "2"; anything else
                ' throws.
                If Not matchEERR.Success OrElse _
                    Not (matchEERR.Groups(1).Value = CByte(0).ToString OrElse matchEERR.Groups(1).Value = CByte(1).ToString) OrElse _
                    Not (matchEERR.Groups(2).Value = CUInt(1).ToString OrElse matchEERR.Groups(2).Value = CUInt(2).ToString) Then
                    Throw New ArgumentException("fieldbusFrame.EzsqEepromReqReq")
                End If

                Dim eerrRqCode As UInt16
                Dim eerrRqParam As UInt16

                eerrRqCode = UInt16.Parse(matchEERR.Groups(1).Value)
                eerrRqParam = UInt16.Parse(matchEERR.Groups(2).Value)

                If Not PduManager.MakePduReq_EzsqEepromRequestReq(pdu, eerrRqCode, eerrRqParam) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "EzsqSetPasswordReq"

                pattern = "EzsqSetPasswordReq\s(?:[^>]*pwCtrlCode\s*=\s*""(\d+)""|[^>]*password\s*=\s*""(\w+)""){2}"
                Dim rgxESPR As New Regex(pattern)
                Dim matchESPR As Match = rgxESPR.Match(fieldbusFrame)

                ' pwCtrlCode is checked numerically, so "00" and "2" both pass, and the password
                ' must be even-length text of at most 16 characters.
                If Not matchESPR.Success OrElse _
                    Not (CDbl(matchESPR.Groups(1).Value) = 0 OrElse CDbl(matchESPR.Groups(1).Value) = 1 OrElse CDbl(matchESPR.Groups(1).Value) = 2) OrElse _
                    String.IsNullOrEmpty(matchESPR.Groups(2).Value) OrElse _
                    Not (matchESPR.Groups(2).Value.Length Mod 2 = 0 AndAlso matchESPR.Groups(2).Value.Length <= 16) Then
                    Throw New ArgumentException("fieldbusFrame.EzsqSetPasswordReq")
                End If

                Dim espRPwCtrlCode As Byte

                espRPwCtrlCode = Byte.Parse(matchESPR.Groups(1).Value)

                If Not PduManager.MakePduReq_EzsqPasswordSettingReq(pdu, espRPwCtrlCode, matchESPR.Groups(2).Value) Then
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Make PDU message failed.")
                    Return False
                End If
                t.Argument = pdu
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.Transaction)

            Case "PrivateModbusReq"

                ' The private request is passed through as raw bytes: its text must have even
                ' length and is split into hex pairs.
                pattern = "<PrivateModbusReq\s[^>]*privateRequest\s*=\s*""(\w+)"""
                Dim rgxVMR As New Regex(pattern)
                Dim matchRgx2 As Match = rgxVMR.Match(fieldbusFrame)

                If Not matchRgx2.Success OrElse _
                    matchRgx2.Groups(1).Value.Length Mod 2 <> 0 Then
                    Throw New ArgumentException("fieldbusFrame.PrivateModbusReq")
                End If

                If matchRgx2.Groups(1).Value.Length Mod 2 <> 0 Then
                    Throw New ArgumentException("fieldbusFrame.privateRequest")
                End If

                ' For example "0103000A" gives four bytes 0x01, 0x03, 0x00 and 0x0A; a pair that
                ' is not valid hex makes Convert.ToByte throw.
                Dim lenData As Integer = CInt(matchRgx2.Groups(1).Value.Length / 2)
                Dim data(lenData - 1) As Byte
                For idxData As Integer = 0 To lenData - 1
                    data(idxData) = Convert.ToByte(matchRgx2.Groups(1).Value.Substring(idxData * 2, 2), 16)
                Next

                t.Argument = data
                ' Unlike the other branches, the argument is a byte array and the task calls
                ' TransactionPrivate rather than Transaction.
                t.StrategyDelegate = New SingleTask.strategyFunction(AddressOf conn.TransactionPrivate)

            ' Element names without a branch here are reported as unsupported and return False.
            Case Else
                SharedResource.TraceEvent(TraceEventType.Warning, 0, "No supported.")
                Return False
        End Select

        '  Limit the number of queued transactions to prevent unlimited thread generation.
        If mCommMainImpl.ThreadManager.QueueCount > 160 Then
            Return False
        End If

        ' The task runs under the caller's invoke id; the reply is produced later from the device
        ' response.
        mCommMainImpl.ThreadManager.Start(invokeId, t)

        Return True

    End Function

#End Region

#Region "IFdtFunctionBlockData"

    ''' <summary>
    ''' Indicates the the FB instance data identified by its system tag. 
    ''' The FB instance data selected shall represent the FB starting from the level of the system tag passed on as argument.
    ''' </summary>
    ''' <param name="systemTag">
    ''' (in) Unique identification of a FB. Empty if selected FB is needed.
    ''' </param>
    ''' <returns>
    ''' XML formatted instance data (耐故障性情報）
    ''' </returns>
    ''' <remarks></remarks>
    Public Function GetFBInstanceData(ByVal systemTag As String) As String Implements Jigfdt.Fdt100.IFdtFunctionBlockData.GetFBInstanceData

        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtFunctionBlockData::GetFBInstanceData")

        ' 未サポート。
        Dim result As String = "<?xml version=""1.0"" encoding=""utf-16"" ?><FDT xmlns=""x-schema:FDTFailSafeDataSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""/>"
        Return result

    End Function

    ''' <summary>
    ''' Indicates the FB instance data identified by its system tag as selected.
    ''' </summary>
    ''' <param name="systemTag">
    ''' (in) Unique identification of a FB.
    ''' </param>
    ''' <returns>
    ''' Always false
    ''' </returns>
    ''' <remarks></remarks>
    Public Function SelectFBInstance(ByVal systemTag As String) As Boolean Implements Jigfdt.Fdt100.IFdtFunctionBlockData.SelectFBInstance

        ' Selection is not offered; False is returned whatever the tag.
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IFdtFunctionBlockData::SelectFBInstance")

        '  "SelectFBInstance"コールバックはサポートしない

        Return False

    End Function

#End Region

#Region "Properties"

    ''' <summary>
    ''' See ChannelTcp Identification section.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property ChannelName() As String
        Get
            ' The tag set here changes the path that GetChannelPath returns from then on.
            Return mChannelTag
        End Get
        Set(ByVal value As String)
            mChannelTag = value
        End Set
    End Property

    ''' <summary>
    ''' See ChannelTcp Identification section.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property ChannelParameterNameList() As String()
        Get
            Return mChannelParameterNameList
        End Get
    End Property

    Friend ReadOnly Property ChannelParameterValueList() As System.Collections.Generic.IDictionary(Of String, Fdt_Variant)
        Get
            Return mChannelParameterValueList
        End Get
    End Property

    ''' <summary>
    ''' Online DtmParameter used.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property LinkedDtmList() As System.Collections.Generic.IDictionary(Of String, DeviceConnection) Implements IChannel.LinkedDtmList
        Get
            ' The live dictionary is returned, not a copy, so callers see and can change the
            ' channel's own registrations.
            Return mLinkedDtmList
        End Get
    End Property

    ''' <summary>
    ''' See ChannelTcp Identification section.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property OnlineDtmList() As System.Collections.Generic.IDictionary(Of String, DeviceConnection)
        Get
            Return mOnlineDtmList
        End Get
    End Property

    ''' <summary>
    ''' See ChannelTcp Identification section.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property ProtocolId() As String Implements IChannel.ProtocolId
        Get
            ' The same UUID that ConnectRequest compares incoming protocol ids against.
            Return CommMainImpl.ModbusTCPUuid
        End Get
    End Property

    ''' <summary>
    ''' See ChannelTcp Identification section.
    ''' </summary>
    ''' <remarks></remarks>
    Friend ReadOnly Property ProtocolName() As String
        Get
            Return CommMainImpl.ModbusTCPName
        End Get
    End Property
#End Region

#Region "IChannel"

    ''' <summary>
    ''' Nothing needs initialising here; all set-up happens in the constructor and in Open.
    ''' </summary>
    Friend Sub Init() Implements IChannel.Init
    End Sub

    ''' <summary>
    ''' Open channel connect.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function Open() As Boolean Implements IChannel.Open

        ' Timeouts and keep-alive settings are copied from the parameters on every Open, so
        ' parameter changes take effect at the next Open; Send and Receive multiply sendTimeout
        ' and recvTimeout by 1000, so they are used as seconds.
        SyncLock mModbusTcpConManager
            If mModbusTcpConManager Is Nothing Then
                mModbusTcpConManager = New ModbusTcpConManager(cScanPararelCount)
            End If
            mModbusTcpConManager.connectTimeout = CInt(Me.mCommMainImpl.Parameter.VariantList.Item("ConnectTimeout").ToValue)
            mModbusTcpConManager.sendTimeout = CInt(Me.mCommMainImpl.Parameter.VariantList.Item("SendTimeout").ToValue)
            mModbusTcpConManager.recvTimeout = CInt(Me.mCommMainImpl.Parameter.VariantList.Item("RecvTimeout").ToValue)
            Dim boolval As Integer
            ' KeepAliveEnable is read as a number: 0 turns keep-alive off and any other value
            ' turns it on.
            boolval = Convert.ToInt16(Me.mCommMainImpl.Parameter.VariantList.Item("KeepAliveEnable").ToValue)
            If (boolval = 0) Then
                mModbusTcpConManager.keepAliveEnable = False
            Else
                mModbusTcpConManager.keepAliveEnable = True
            End If
            mModbusTcpConManager.keepAliveInterval = CInt(Me.mCommMainImpl.Parameter.VariantList.Item("KeepAliveInterval").ToValue)
        End SyncLock

        ' Open never fails; it only reloads the settings and marks the channel usable for
        ' ConnectRequest and ScanRequest.
        mIsOpened = True
        Return True
    End Function

    ''' <summary>
    ''' Close channel connect.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function Close() As Boolean Implements IChannel.Close

        '---------Scan停止-------

        mScanStop = True
        ' A running scan is asked to stop, then window messages are pumped for up to 3 seconds
        ' while waiting for ScanDevice to clear mScaning; after that the flag is cleared
        ' regardless.
        Dim stt As DateTime = DateTime.Now
        Dim span As TimeSpan = TimeSpan.Zero
        While span.TotalMilliseconds < 3000 AndAlso Not String.IsNullOrEmpty(mScaning)
            Dim ct As DateTime = DateTime.Now
            span = ct.Subtract(stt)
            Application.DoEvents()
        End While
        mScaning = String.Empty

        '---------InvTraceThread停止-------

        If mInvTraceTask IsNot Nothing Then
            ' The trace task gets up to 3 seconds to signal its stop event, which its Finally
            ' block sets; otherwise it is cancelled, and either way the reference is dropped.
            mInvTraceTask.AbortRequest()
            If mInvTraceTask.ExtStStopEvent.WaitOne(3000) Then
                mInvTraceTask = Nothing
            Else
                mInvTraceTask.Cancel()
                mInvTraceTask = Nothing
            End If
        End If


        '---------全コネクション解放-----
        mModbusTcpConManager.ReleaseAllConnection()

        ' After all sessions are released the channel is marked closed and every per-address lock
        ' event is closed, so later Send, Receive or Disconnect calls find no entry and answer
        ' ResourceBusy.
        mIsOpened = False
        For Each pair As KeyValuePair(Of String, TcpTransResourceMgr) In mTcpTransResourceDict
            pair.Value.LockEv.Close()
            pair.Value.SendFrame = Nothing
        Next
        mTcpTransResourceDict.Clear()
        SyncLock mOnlineDtmList
            ' Clearing under the same lock Connect and Disconnect use keeps a concurrent add or
            ' remove from seeing the dictionary mid-change.
            mOnlineDtmList.Clear()
        End SyncLock

        Return True

    End Function

    ''' <summary>
    ''' Modbus connection.
    ''' </summary>
    ''' <param name="conn">DeviceConnection instance.</param>
    ''' <param name="response">Response data when the connection is error.</param>
    ''' <returns>Connection result.</returns>
    ''' <remarks></remarks>
    Friend Function Connect(ByVal conn As DeviceConnection, ByRef response As String) As Boolean Implements IChannel.Connect

        ' Connects one device: takes the per-address lock, parses the slave address, then either
        ' reuses an existing session or opens a new one, and registers the connection as online on
        ' success; every path sets response.
        Dim ret As Boolean = False
        Dim eventTransRes As AutoResetEvent = Nothing

        '-----コネクション確立前にロック取得-----
        SyncLock mTcpTransResourceDict
            ' Connect is the only place that creates the per-address entry; its lock event starts
            ' signalled, so the first caller passes straight through the wait below.
            If Not mTcpTransResourceDict.ContainsKey(conn.SlaveAddress) Then
                mTcpTransResourceDict.Add(conn.SlaveAddress, New TcpTransResourceMgr)
            End If
            eventTransRes = mTcpTransResourceDict(conn.SlaveAddress).LockEv
        End SyncLock

        If Not eventTransRes Is Nothing Then
            ' The event acts as a per-address mutex: a caller that cannot take it within 3 seconds
            ' gets a DeviceBusy error without touching the session.
            If Not eventTransRes.WaitOne(3000, False) Then
                response = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceBusy)
                Return False
            End If
        Else
            response = MakeCommErrResponse(conn, CommunicationErrorArgs.ResourceBusy)
            Return False
        End If
        Try
            Dim slaveAddress As String
            Dim tcpIp As String
            Dim tcpPort As Int64
            Dim unitID As Int64

            slaveAddress = conn.SlaveAddress
            ' A malformed address gives an empty IP or -1, and any value out of range throws,
            ' which the Catch below turns into a DeviceDisconnected reply.
            tcpIp = Me.GetTcpIpFromSlaveAddress(slaveAddress)
            tcpPort = Me.GetTcpPortFromSlaveAddress(slaveAddress)
            unitID = Me.GetUnitIDFromSlaveAddress(slaveAddress)
            If (tcpIp = String.Empty Or tcpPort < 0 Or tcpPort > 65535 Or unitID < 0 Or unitID > 255) Then
                Throw New ArgumentException("SlaveAddress in response")
            End If

            ' A device that is neither the all-zero tag nor a direct child shares a session
            ' another device already opened: it succeeds only if its unit ID is already registered
            ' on that IP and port, and Exit Try skips the common registration block below so it is
            ' added only once.
            If (String.Compare(conn.DeviceSystemTag, "00000000-0000-0000-0000-000000000000") <> 0) AndAlso Not mLinkedDtmList.ContainsKey(conn.DeviceSystemTag) Then
                'CommMainImplのchildの場合
                SharedResource.TraceEvent(TraceEventType.Information, 0, "child following child")

                If CBool(Me.mModbusTcpConManager.IsConnectedUnitID(tcpIp, CUShort(tcpPort), CByte(unitID))) Then
                    response = cConnectResponse.Replace("@communicationReference@", conn.CommunicationReference)
                    ' DEVICE連番でのタグ名をキーにDictionaryに登録（key:CommunicationReference, value:WorkConnection）
                    SyncLock mOnlineDtmList
                        mOnlineDtmList.Add(conn.CommunicationReference, conn)
                    End SyncLock
                    ret = True
                    Exit Try
                Else
                    SharedResource.TraceEvent(TraceEventType.Error, 0, "Parent Device is no connection")
                    response = MakeCommErrResponse(conn, CommunicationErrorArgs.ResourceBusy)
                    Exit Try
                End If
            Else
                'Channelの子の場合、コネクションがない場合
                SharedResource.TraceEvent(TraceEventType.Information, 0, "child")
                ' Direct children and the all-zero tag get their own session: the TCP connection
                ' is established, the unit ID is registered on it, and the connect is performed
                ' with the ConnectTimeout parameter converted from seconds to milliseconds.
                If CBool(Me.mModbusTcpConManager.EstablishConnection(tcpIp, CUShort(tcpPort))) Then
                    If CBool(Me.mModbusTcpConManager.AddUnitID(tcpIp, CUShort(tcpPort), CByte(unitID))) Then
                        Dim toit As Integer = CInt(Me.mCommMainImpl.Parameter.VariantList.Item("ConnectTimeout").ToValue)
                        toit = toit * 1000
                        Dim bRet As Boolean = Me.mModbusTcpConManager.Connect(tcpIp, CUShort(tcpPort), toit)
                        If CBool(bRet) Then
                            ret = True
                        End If
                    End If
                End If
            End If

            ' Any failed step leaves ret False, and the caller gets a DeviceDisconnected error
            ' document instead of a ConnectResponse.
            If ret Then
                response = cConnectResponse.Replace("@communicationReference@", conn.CommunicationReference)
                ' DEVICE連番でのタグ名をキーにDictionaryに登録（key:CommunicationReference, value:WorkConnection）
                SyncLock mOnlineDtmList
                    ' Dictionary.Add throws if the reference is already online; the Catch then
                    ' reports DeviceDisconnected.
                    mOnlineDtmList.Add(conn.CommunicationReference, conn)
                End SyncLock
            Else
                SharedResource.TraceEvent(TraceEventType.Error, 0, "To open is failed")
                response = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected)
            End If
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            response = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected)
            ret = False
        Finally
            If eventTransRes IsNot Nothing Then
                ' The lock is released in Finally, so exceptions and early exits from the Try
                ' still let the next caller for this address proceed.
                eventTransRes.Set()
            End If
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Modbus disconnection.
    ''' </summary>
    ''' <param name="conn">DeviceConnection instance.</param>
    ''' <param name="response">Response data when the connection is error.</param>
    ''' <returns>Connection result.</returns>
    ''' <remarks></remarks>
    Friend Function Disconnect(ByVal conn As DeviceConnection, ByRef response As String, ByVal resetFlag As Boolean) As Boolean Implements IChannel.Disconnect

        ' Without a resource entry, which only Connect creates, the device is reported as
        ' ResourceBusy.
        Dim eventTransRes As AutoResetEvent = Nothing
        '-----Discコネクション確立前にロック取得-----
        SyncLock mTcpTransResourceDict
            If mTcpTransResourceDict.ContainsKey(conn.SlaveAddress) Then
                eventTransRes = mTcpTransResourceDict(conn.SlaveAddress).LockEv
            End If
        End SyncLock

        If Not eventTransRes Is Nothing Then
            ' Same 3-second per-address lock as Connect, so a disconnect waits for any Send or
            ' Receive on the same address to finish.
            If Not eventTransRes.WaitOne(3000, False) Then
                response = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceBusy)
                Return False
            End If
        Else
            response = MakeCommErrResponse(conn, CommunicationErrorArgs.ResourceBusy)
            Return False
        End If

        Dim ret As Boolean = False
        Try
            Dim slaveAddress As String
            Dim tcpIp As String
            Dim tcpPort As Int64
            Dim unitID As Int64

            slaveAddress = conn.SlaveAddress
            tcpIp = Me.GetTcpIpFromSlaveAddress(slaveAddress)
            tcpPort = Me.GetTcpPortFromSlaveAddress(slaveAddress)
            unitID = Me.GetUnitIDFromSlaveAddress(slaveAddress)
            ' The same address validation as Connect; a failure here becomes a DeviceDisconnected
            ' reply through the Catch.
            If (tcpIp = String.Empty Or tcpPort < 0 Or tcpPort > 65535 Or unitID < 0 Or unitID > 255) Then
                Throw New ArgumentException("SlaveAddress in response")
            End If

            ' Connections that registered their own unit ID, the all-zero tag and direct children,
            ' remove it from the session; deeper devices only leave the online list, so the
            ' session they share stays registered.
            If (String.Compare(conn.DeviceSystemTag, "00000000-0000-0000-0000-000000000000") = 0) Or mLinkedDtmList.ContainsKey(conn.DeviceSystemTag) Then
                'CommMainImplの孫デバイスの場合　または、Channelの下の子DeviceDtmの場合
                Me.mModbusTcpConManager.RemoveUnitID(tcpIp, CUShort(tcpPort), CByte(unitID))
                ' ChannelTCPが切断中と答えるのはConnect中のデバイスのみだからOnlineリストに格納されていない場合が＊かならず＊ある
                SyncLock mOnlineDtmList
                    If mOnlineDtmList.ContainsKey(conn.CommunicationReference) Then
                        mOnlineDtmList.Remove(conn.CommunicationReference)
                    End If
                End SyncLock
                ret = True
            Else
                SyncLock mOnlineDtmList
                    If mOnlineDtmList.ContainsKey(conn.CommunicationReference) Then
                        mOnlineDtmList.Remove(conn.CommunicationReference)
                    End If
                End SyncLock
                ret = True
            End If

            ' On success the per-address entry is removed, so a later Connect to the same address
            ' creates a fresh lock and frame slot.
            If ret Then
                response = cDisconnectResponse.Replace("@communicationReference@", conn.CommunicationReference)
                SyncLock mTcpTransResourceDict
                    mTcpTransResourceDict.Remove(conn.SlaveAddress)
                End SyncLock
            Else
                response = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected)
            End If
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            response = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected)
            ret = False
        Finally
            If eventTransRes IsNot Nothing Then
                ' The lock event is still set after its entry has been removed, which releases any
                ' caller that was already waiting on it.
                eventTransRes.Set()
            End If
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Modbus process of send.
    ''' </summary>
    ''' <param name="conn">DeviceConnection instance.</param>
    ''' <param name="data">Data of process.</param>
    ''' <param name="errorResp">Response data when the connection is error.</param>
    ''' <returns>Send result.</returns>
    ''' <remarks></remarks>
    Friend Function Send(ByVal conn As DeviceConnection, ByVal data As Byte(), ByRef errorResp As String) As Boolean Implements IChannel.Send

        ' Sends one request: takes the per-address lock, wraps the request in a Modbus TCP frame,
        ' stores the frame for Receive and waits for the send to complete.
        Dim bLink As Boolean = False
        Dim eventTransRes As AutoResetEvent = Nothing
        Dim ret As Boolean = False

        ' An empty errorResp marks success; every failure path below fills it with a
        ' CommunicationError document.
        errorResp = String.Empty

        '-----Sendコネクション確立前にロック取得-----
        SyncLock mTcpTransResourceDict
            If mTcpTransResourceDict.ContainsKey(conn.SlaveAddress) Then
                eventTransRes = mTcpTransResourceDict(conn.SlaveAddress).LockEv
            End If
        End SyncLock

        If Not eventTransRes Is Nothing Then
            If Not eventTransRes.WaitOne(3000, False) Then
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceBusy)
                Return False
            End If
        Else
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.ResourceBusy)
            Return False
        End If
        Try
            Dim slaveAddress As String
            Dim tcpIp As String
            Dim tcpPort As Int64
            Dim unitID As Int64

            slaveAddress = conn.SlaveAddress
            tcpIp = GetTcpIpFromSlaveAddress(slaveAddress)
            tcpPort = GetTcpPortFromSlaveAddress(slaveAddress)
            unitID = GetUnitIDFromSlaveAddress(slaveAddress)

            '-----コネクション-----
            If Not CBool(mModbusTcpConManager.IsConnectedUnitID(tcpIp, CUShort(tcpPort), CByte(unitID))) Then
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.ResourceBusy)
                bLink = True
                Exit Try
            End If
            ' Each send gets fresh events; the frame is stored in the resource entry so Receive
            ' for the same address waits on this frame's reply, and a second Send before Receive
            ' replaces it.
            Dim sendDoneEvent As New AutoResetEvent(False)
            Dim recvDoneEvent As New AutoResetEvent(False)
            Dim frame As New ModbusTcpFrame(sendDoneEvent, recvDoneEvent)
            mTcpTransResourceDict(conn.SlaveAddress).SendFrame = frame
            ' A unique transaction id lets GetRecvFrame match the reply to this request later.
            If Not GenerateTransactionID(frame.transactionId) Then
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected)
                Exit Try
            End If
            ' Protocol id 0 is the Modbus value in the Modbus TCP header, and the length field
            ' counts the unit byte plus the PDU.
            frame.protocolId = 0
            frame.unitId = CByte(unitID)
            ' The request arrives with a leading byte and two trailing bytes that are not sent:
            ' for 8 input bytes, bytes 1 to 5 become the PDU and followLength is 6; the input must
            ' be at least 3 bytes long.
            Dim sendData(data.Length - 3 - 1) As Byte
            Buffer.BlockCopy(data, 1, sendData, 0, sendData.Length)
            frame.pdu = sendData
            frame.followLength = CUShort(1 + sendData.Length)

            ' The send is asynchronous; the wait uses sendTimeout in seconds and a miss is
            ' reported as DeviceTimeout.
            mModbusTcpConManager.BeginSendCommand(tcpIp, CUShort(tcpPort), frame)
            If Not frame.sendDoneEvent.WaitOne(Me.mModbusTcpConManager.sendTimeout * 1000) Then
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceTimeout)
                Exit Try
            End If
            ret = True

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceCommunicationError)
            ret = False
        Finally
            If eventTransRes IsNot Nothing Then
                eventTransRes.Set()
            End If
            If bLink Then
                Throw New UnplugedException("TCP Sessioion " & conn.SlaveAddress)
            End If
        End Try
        Return ret

    End Function

    ''' <summary>
    ''' Modbus process of receive.
    ''' </summary>
    ''' <param name="conn">DeviceConnection instance.</param>
    ''' <param name="data">Data of process.</param>
    ''' <param name="errorResp">Response data when the connection is error.</param>
    ''' <returns>Receive result.</returns>
    ''' <remarks></remarks>
    Friend Function Receive(ByVal conn As DeviceConnection, ByRef data As Byte(), ByRef errorResp As String) As Boolean Implements IChannel.Receive

        ' Receives the reply to the frame the last Send stored for this address, under the same
        ' per-address lock, and returns it in the layout Send accepts.
        Dim frame As ModbusTcpFrame = Nothing
        Dim ret As Boolean = False

        errorResp = String.Empty

        Dim eventTransRes As AutoResetEvent = Nothing
        SyncLock mTcpTransResourceDict
            If mTcpTransResourceDict.ContainsKey(conn.SlaveAddress) Then
                eventTransRes = mTcpTransResourceDict(conn.SlaveAddress).LockEv
            End If
        End SyncLock

        If eventTransRes IsNot Nothing Then
            If Not eventTransRes.WaitOne(3000, False) Then
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceBusy)
                Return False
            End If
        Else
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.ResourceBusy)
            Return False
        End If
        Try
            Dim slaveAddress As String
            Dim tcpIp As String
            Dim tcpPort As Int64
            Dim unitID As Int64

            slaveAddress = conn.SlaveAddress
            tcpIp = GetTcpIpFromSlaveAddress(slaveAddress)
            tcpPort = GetTcpPortFromSlaveAddress(slaveAddress)
            unitID = GetUnitIDFromSlaveAddress(slaveAddress)
            ' Without a stored frame, either no Send happened or Close dropped it, and the device
            ' is reported as disconnected.
            frame = mTcpTransResourceDict(conn.SlaveAddress).SendFrame
            If frame Is Nothing Then
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected)
                Exit Try
            End If

            ' The stored frame must belong to the same unit as this connection; a mismatch means
            ' another device's request occupies the slot.
            If frame.unitId <> unitID Then
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.CommunicationError)
                Exit Try
            End If
            ' Waits recvTimeout seconds for the reply event set by the connection manager; then
            ' the reply is fetched by unit and transaction id, and a missing frame also counts as
            ' a timeout.
            If Not frame.recvDoneEvent.WaitOne(Me.mModbusTcpConManager.recvTimeout * 1000) Then
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceTimeout)
                Exit Try
            End If
            frame = mModbusTcpConManager.GetRecvFrame(tcpIp, CUShort(tcpPort), frame.unitId, frame.transactionId)
            If frame Is Nothing Then
                errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceTimeout)
                Exit Try
            End If

            '-----返送された電文を返信-----
            Dim recvData(1 + (frame.pdu.Length() - 1) + 2) As Byte

            ' The array is one byte longer than the PDU plus two spare zero bytes: a 5-byte PDU
            ' gives 8 bytes, the unit ID, the PDU and two zeros, matching the leading byte and two
            ' trailing bytes Send strips.
            recvData(0) = frame.unitId
            Buffer.BlockCopy(frame.pdu, 0, recvData, 1, frame.pdu.Length)

            data = recvData
            ret = True
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceCommunicationError)
            ret = False
        Finally
            If Not eventTransRes Is Nothing Then
                eventTransRes.Set()
            End If
        End Try

        Return ret

    End Function

    Friend Function SendPrivate(ByVal conn As DeviceConnection, ByVal type As Integer, ByVal data As Object, ByRef errorResp As String) As Boolean Implements IChannel.SendPrivate

        ' Private sends are not supported on this channel and always return an unsupported-message
        ' error.
        errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.UnsupportedMessageReceivedFromDevice)
        Return False

    End Function

    Friend Function ReceivePrivate(ByVal conn As DeviceConnection, ByVal size As UInteger, ByRef data As Byte(), ByRef errorResp As String) As Boolean Implements IChannel.ReceivePrivate
        ' Same as SendPrivate: always an unsupported-message error.
        errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.UnsupportedMessageReceivedFromDevice)
        Return False
    End Function

    Friend Function ReceivePrivateForBackground(ByVal conn As DeviceConnection, ByVal size As UInteger, ByRef data As Byte(), ByRef errorResp As String) As Boolean Implements IChannel.ReceivePrivateForBackground

        ' Same as SendPrivate: always an unsupported-message error.
        errorResp = MakeCommErrResponse(conn, CommunicationErrorArgs.UnsupportedMessageReceivedFromDevice)
        Return False

    End Function

    ''' <summary>
    ''' Turns a Modbus response PDU into the FDT reply XML by its first byte, the function code;
    ''' each case checks the length before reading fields and falls back to a DeviceDisconnected
    ''' error carrying the raw bytes when the check fails.
    ''' </summary>
    Friend Function MakeCommResponse(ByVal conn As DeviceConnection, ByVal respPdu As Byte(), ByVal reqPdu As PduData) As String Implements IChannel.MakeCommResponse

        Dim retXml As String = Nothing

        Dim commandCode As Byte
        ' The PDU must hold at least one byte; an empty array throws here.
        commandCode = respPdu(0)

        Select Case commandCode
            Case 1
                '-----Read Coil-----
                retXml = cTransactResponse.Replace("@command@", "ReadCoilsRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length() >= respPdu(1) + 2 AndAlso _
                    respPdu(1) * 8 >= reqPdu.objectCount Then
                    ' The byte count in respPdu(1) must be covered by the array and give at least
                    ' as many bits as coils were requested. Each byte is written least significant
                    ' bit first: 0x05 becomes "00000101" and then "10100000", so coils one and
                    ' three are set; the string is then cut to the requested count.
                    Dim count As Byte = respPdu(1)
                    Dim bit01 As String = String.Empty
                    For idx As Integer = 1 To count
                        Dim bit8 As String
                        bit8 = Convert.ToString(respPdu(idx + 1), 2)
                        bit8 = bit8.PadLeft(8, "0"c)
                        Dim bit8ar() As Char = bit8.ToCharArray()
                        Array.Reverse(bit8ar, 0, 8)
                        bit01 = bit01 & New String(bit8ar)
                    Next
                    bit01 = bit01.Substring(0, reqPdu.objectCount)
                    retXml = retXml.Replace("@attribute1@", "multipleCoilValues=""" & bit01 & """")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 3
                '-----Read Holding Register-----
                retXml = cTransactResponse.Replace("@command@", "ReadHoldingRegistersRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length() >= respPdu(1) + 2 Then
                    ' Each data byte becomes two lowercase hex characters, so bytes 00 0A 01 F4
                    ' give registerValues "000a01f4"; the byte count is not compared with the
                    ' requested quantity.
                    Dim count As Byte = respPdu(1)
                    Dim regvalues As String = String.Empty
                    For idx As Integer = 1 To count
                        regvalues = regvalues & Convert.ToString(respPdu(idx + 1), 16).PadLeft(2, "0"c)
                    Next
                    retXml = retXml.Replace("@attribute1@", "registerValues=""" & regvalues & """")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 5
                '-----Write Single Coil-----
                retXml = cTransactResponse.Replace("@command@", "WriteSingleCoilRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 5 AndAlso reqPdu.Compare(respPdu, 1, 4) Then
                    ' Write replies carry no data; the check asks the request PDU to match the
                    ' four bytes after the function code, which a Modbus write reply echoes.
                    retXml = retXml.Replace("@attribute1@", "")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 6
                '-----Write Single Register-----
                retXml = cTransactResponse.Replace("@command@", "WriteSingleRegisterRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 5 AndAlso reqPdu.Compare(respPdu, 1, 4) Then
                    retXml = retXml.Replace("@attribute1@", "")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 8
                '-----Diagnostics-----
                retXml = cTransactResponse.Replace("@command@", "DiagnosticsRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 3 + reqPdu.objectCount Then
                    ' The sub-function is the two bytes after the function code, written as four
                    ' hex characters, followed by as many data bytes as the request counted, two
                    ' hex characters each.
                    Dim subfunc As String = String.Empty
                    Dim data As String
                    subfunc = subfunc & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c)
                    subfunc = subfunc & Convert.ToString(respPdu(2), 16).PadLeft(2, "0"c)
                    data = String.Empty
                    For idx As Integer = 1 To reqPdu.objectCount
                        data = data & Convert.ToString(respPdu(2 + idx), 16).PadLeft(2, "0"c)
                    Next
                    retXml = retXml.Replace("@attribute1@", "diagnosticsSubFct=""" & subfunc & """ diagnosticsData=""" & data & """")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 15
                '-----Write Multiple Coils-----
                retXml = cTransactResponse.Replace("@command@", "WriteMultipleCoilsRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 5 AndAlso reqPdu.Compare(respPdu, 1, 4) Then
                    retXml = retXml.Replace("@attribute1@", "")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 16
                '-----Write Multiple Registers-----
                retXml = cTransactResponse.Replace("@command@", "WriteMultipleRegistersRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 5 AndAlso reqPdu.Compare(respPdu, 1, 4) Then
                    retXml = retXml.Replace("@attribute1@", "")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 43
                '-----MEI-----
                Dim meiType As Byte = 0
                ' Function code 43 is split further by the MEI type in the second byte; a one-byte
                ' PDU leaves meiType at 0 and is answered as unsupported.
                If respPdu.Length >= 2 Then
                    meiType = respPdu(1)
                End If
                Select Case meiType
                    Case 14
                        '-----Read Device Identification-----
                        retXml = cReadDeviceIdResponse.Replace("@command@", "ReadDeviceIdentificationRsp")
                        retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                        ' レスポンスデータに補正
                        If respPdu.Length >= 7 Then
                            ' First pass: walk the objects declared in byte 6, each an id, a
                            ' length and that many value bytes, to prove they fit. With 2 objects
                            ' of 3 and 1 value bytes the index goes 7, 12, 15, and a 15-byte PDU
                            ' passes; a header past the end forces the index beyond the length so
                            ' the check fails.
                            Dim next_idx As Integer

                            next_idx = 7
                            For idx As Integer = 0 To respPdu(6) - 1
                                If next_idx + 1 >= respPdu.Length Then
                                    next_idx = respPdu.Length + 1
                                    Exit For
                                End If
                                Dim length As Byte = respPdu(next_idx + 1)
                                next_idx = next_idx + (2 + length)
                            Next
                            If respPdu.Length >= next_idx Then
                                ' Second pass reads the header fields: a moreFollows byte of 0xFF
                                ' becomes "1" and anything else "0", the conformity level and next
                                ' object id are written in hex, and each object's value bytes
                                ' become two hex characters apiece.
                                Dim retVReadCode As Byte = respPdu(2)
                                Dim retVConformityLv As Byte = respPdu(3)
                                Dim retVMoreFllws As String = "0"
                                If respPdu(4) = CByte(255) Then retVMoreFllws = "1"
                                Dim retVNextObjId As Byte = respPdu(5)
                                Dim retVNumOfObject As Byte = respPdu(6)
                                Dim idx As Integer = 7
                                Dim retList As String = String.Empty
                                For idx_object As Integer = 0 To retVNumOfObject - 1
                                    Dim objid As Byte
                                    Dim objlen As Byte
                                    objid = respPdu(idx)
                                    objlen = respPdu(idx + 1)
                                    Dim objvalue As String = String.Empty
                                    For idx_data As Integer = 0 To objlen - 1
                                        objvalue = objvalue & Convert.ToString(respPdu(idx + 2 + idx_data), 16).PadLeft(2, "0"c)
                                    Next
                                    ' Objects are listed in the order they appear in the PDU, each
                                    ' as an IdentificationObject element with a decimal objectId.
                                    retList = retList + "<IdentificationObject" & " objectId=""" & objid.ToString & """" & " objectValue=""" & objvalue & """" & "/>"
                                    idx = idx + (2 + objlen)
                                Next

                                retXml = retXml.Replace("@readDeviceIdCode@", retVReadCode.ToString)
                                retXml = retXml.Replace("@conformityLevel@", Convert.ToString(retVConformityLv, 16))
                                retXml = retXml.Replace("@moreFollows@", retVMoreFllws.ToString)
                                retXml = retXml.Replace("@nextObjectId@", Convert.ToString(retVNextObjId, 16))
                                retXml = retXml.Replace("@numberOfObjects@", retVNumOfObject.ToString)
                                retXml = retXml.Replace("@objectList@", retList)
                            Else
                                '後でレスポンスに応答
                                retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                            End If
                        Else
                            '後でレスポンスに応答
                            retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                        End If
                    Case Else
                        ' Other MEI types are answered with an unsupported-message error carrying
                        ' the raw bytes.
                        retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.UnsupportedMessageReceivedFromDevice, respPdu)
                End Select

            Case 100
                '-----EZSQ Download Ready-----
                retXml = cTransactResponse.Replace("@command@", "EzsqDownLoadReadyRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    ' Only the presence of a second byte is checked; the reply has no attributes.
                    retXml = retXml.Replace("@attribute1@", "")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 65
                '-----EZSQ Download Request-----
                retXml = cTransactResponse.Replace("@command@", "EzsqDownLoadReqRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    ' The reply always reports frameNo "0"; the response content is only checked
                    ' for length.
                    retXml = retXml.Replace("@attribute1@", "frameNo=""0""")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 66
                '-----EZSQ Upload Ready-----
                retXml = cTransactResponse.Replace("@command@", "EzsqUpLoadReadyRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 6 Then
                    ' The four bytes from index 2 are converted to hex text and the two-character
                    ' pairs are reversed end for end, so text "AABBCCDD" gives frameCount
                    ' "DDCCBBAA".
                    Dim scount As String = GlobalModule.ByteToHexStr(respPdu, 2, 4)
                    retXml = retXml.Replace("@attribute1@", "frameCount=""" & scount.Substring(6, 2) & scount.Substring(4, 2) & _
                                            scount.Substring(2, 2) & scount.Substring(0, 2) & """")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 67
                '-----EZSQ Upload Request-----
                retXml = cTransactResponse.Replace("@command@", "EzsqUpLoadReqRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 10 Then
                    ' Eight bytes from index 2 are returned as programData in hex text.
                    retXml = retXml.Replace("@attribute1@", "programData=""" & GlobalModule.ByteToHexStr(respPdu, 2, 8) & """")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 70
                '-----EZSQ EEPROM-----
                retXml = cTransactResponse.Replace("@command@", "EzsqEepromReqRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    retXml = retXml.Replace("@attribute1@", "")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            Case 103
                '-----EZSQ Set Password-----
                retXml = cTransactResponse.Replace("@command@", "EzsqSetPasswordRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 4 Then
                    Dim ResponseData As String = String.Empty
                    ' Bytes 3 and 2 are each written as decimal with at least two digits, byte 3
                    ' first, so bytes 1 and 2 at positions 2 and 3 give monitorState "0201".
                    ResponseData = String.Format("{0:00}", respPdu(3)) _
                                 & String.Format("{0:00}", respPdu(2))
                    retXml = retXml.Replace("@attribute1@", "monitorState=""" & ResponseData & """")
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' Exception replies carry the request's function code with the high bit set, 0x81
            ' being 1 plus 0x80; the second byte is the exception code, written as two hex digits
            ' next to the service name.
            Case &H81 '129
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "ReadCoils" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0x83 is function 3 with the exception bit set.
            Case &H83 '131
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "ReadHoldingRegisters" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0x85 is function 5 with the exception bit set.
            Case &H85 '133
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "WriteSingleCoil" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0x86 is function 6 with the exception bit set.
            Case &H86 '134
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "WriteSingleRegister" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0x88 is function 8 with the exception bit set.
            Case &H88 '136
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "Diagnostics" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0x8F is function 15 with the exception bit set.
            Case &H8F '143
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "WriteMultipleCoils" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0x90 is function 16 with the exception bit set.
            Case &H90 '144
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "WriteMultipleRegisters" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0xAB is function 43 with the exception bit set.
            Case &HAB '171
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "ReadDeviceIdentification" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0xE4 is function 100 with the exception bit set.
            Case &HE4 '228
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "EzsqDownLoadReady" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0xC1 is function 65 with the exception bit set.
            Case &HC1 '193
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "EzsqDownLoadReq" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0xC2 is function 66 with the exception bit set.
            Case &HC2 '194
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "EzsqUpLoadReady" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0xC3 is function 67 with the exception bit set.
            Case &HC3 '195
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "EzsqUpLoadReq" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0xC6 is function 70 with the exception bit set.
            Case &HC6 '198
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "EzsqEepromReq" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' 0xE7 is function 103 with the exception bit set.
            Case &HE7 '231
                ' 例外ファンクション

                '-----Exception Code-----
                retXml = cTransactResponse.Replace("@command@", "ModbusExceptionRsp")
                retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)

                ' レスポンスデータに補正
                If respPdu.Length >= 2 Then
                    Dim exceptionmsg As String = "modbusService=""" & "EzsqSetPassword" & """ modbusExceptionCode=""" & Convert.ToString(respPdu(1), 16).PadLeft(2, "0"c) & """"
                    retXml = retXml.Replace("@attribute1@", exceptionmsg)
                Else
                    '後でレスポンスに応答
                    retXml = MakeCommErrResponse(conn, CommunicationErrorArgs.DeviceDisconnected, respPdu)
                End If

            ' Function codes without a case return the text "False" instead of an XML document,
            ' after a warning in the trace.
            Case Else
                SharedResource.TraceEvent(TraceEventType.Warning, 0, "No supported.")
                Return CStr(False)

        End Select
        Return retXml

    End Function

    ''' <summary>
    ''' Generate CommunicaitonResponse(response) to according error message.
    ''' </summary>
    ''' <param name="conn">DeviceConnection instance.</param>
    ''' <param name="respData">Data of error.</param>
    ''' <returns>CommunicationResponse error message.</returns>
    ''' <remarks></remarks>
    Friend Function MakeCommResponsePrivate(ByVal conn As DeviceConnection, ByVal respData As Byte()) As String Implements IChannel.MakeCommResponsePrivate

        ' Wraps the raw reply of a private request: the bytes are written as uppercase hex without
        ' separators, so 0x01 and 0xAB give "01AB", and a Nothing array gives an empty
        ' privateResponse.
        Dim retXml As String = Nothing

        retXml = cTransactResponse.Replace("@command@", "PrivateModbusRsp")
        retXml = retXml.Replace("@communicationReference@", conn.CommunicationReference)
        Dim strResp As String = String.Empty
        If respData IsNot Nothing Then
            strResp = BitConverter.ToString(respData, 0, respData.Length).Replace("-", "")
        End If
        retXml = retXml.Replace("@attribute1@", "privateResponse=""" & strResp & """")

        Return retXml

    End Function

    ''' <summary>
    ''' Generate CommunicaitonResponse(response) to according error message.
    ''' </summary>
    ''' <param name="conn">DeviceConnection instance.</param>
    ''' <param name="type">Error number.</param>
    ''' <param name="data">Data of error.</param>
    ''' <returns>CommunicationResponse error message.</returns>
    ''' <remarks></remarks>
    Friend Function MakeCommErrResponse(ByVal conn As DeviceConnection, ByVal type As Integer, Optional ByVal data As Byte() = Nothing) As String Implements IChannel.MakeCommErrResponse

        ' The error symbol is the CommunicationErrorArgs member name for the given number; when
        ' raw bytes are given, each is appended in hex without padding, so bytes 0x83 and 0x02
        ' give errorCode "832".
        Dim errXml As String = Nothing
        Dim symbol As String = System.Enum.GetName(GetType(CommunicationErrorArgs), type)
        Dim errCodeAttribute As String = String.Empty
        If data IsNot Nothing Then
            errCodeAttribute = "errorCode=" & """"
            For loopCount As Integer = 0 To data.Length - 1
                errCodeAttribute = errCodeAttribute & Convert.ToString(data(loopCount), 16)
            Next
            errCodeAttribute = errCodeAttribute & """"
        End If

        ' The error is tagged with the device's system tag rather than the communication
        ' reference.
        errXml = cCommErrResponse.Replace("@systemTag@", conn.DeviceSystemTag)
        errXml = errXml.Replace("@errorSymbol@", symbol)
        errXml = errXml.Replace("@errorCodeAttribute@", errCodeAttribute)

        Return errXml

    End Function

    ''' <summary>
    ''' Set parameter of device (see HITModbusAddress.xsd).
    ''' </summary>
    ''' <param name="systemTag">SystemTag.</param>
    ''' <remarks></remarks>
    Public Sub ReadChildAddress(ByVal systemTag As String) Implements IChannel.ReadChildAddress

        ' Refreshes a linked child's address from its current DTM parameters; tags that are not
        ' linked are ignored.
        If Not mLinkedDtmList.ContainsKey(systemTag) Then
            Return
        End If
        Dim dtm As IDtm
        ' The DTM is released right after its FDT parameters are read, as in OnAddChild.
        dtm = DirectCast(mCommMainImpl.FdtContainer, IFdtTopology).GetDtmForSystemTag(systemTag)


        'FDT/DtmDevice/BusInformation 要素の取得
        Dim BusInformation As String = DirectCast(dtm, IDtmParameter).GetParameters("FDT")


        Dim bSuccess As Boolean = DirectCast(mCommMainImpl.FdtContainer, IFdtTopology).ReleaseDtmForSystemTag(systemTag)

        '<>>接続Deviceの自身アドレスの設定
        Dim param As DtmParameter = New DtmParameter
        ' The parsed parameters are stored on the connection before the UserDefinedBus check, so
        ' they are kept even when the check throws.
        param.CommMain = Nothing
        param.Init(BusInformation)
        mLinkedDtmList(systemTag).ConnectedDtmParameter = param

        If param.UserDefinedBus Is Nothing Then
            Throw New ArgumentException("fieldbusFrame.UserDefinedBus")
        End If

        ' The slave address is rebuilt with MakeSlaveAddress, keeping the "ip/port/unit" form used
        ' everywhere else.
        mLinkedDtmList(systemTag).SlaveAddress = MakeSlaveAddress(param.UserDefinedBusTCP.tcpAddress, _
                                                                  param.UserDefinedBusTCP.tcpPort.ToString, _
                                                                  param.UserDefinedBusTCP.slaveAddress.ToString)

    End Sub

    Friend Sub WriteChildAddress(ByVal systemTag As String, ByVal fieldbusFrame As String) Implements IChannel.WriteChildAddress

        ' Writes new bus information into a linked child's DTM; the connection's stored slave
        ' address is left as it is, since only OnAddChild and ReadChildAddress set it.
        If Not mLinkedDtmList.ContainsKey(systemTag) Then
            Return
        End If
        Dim dtm As IDtm
        dtm = DirectCast(mCommMainImpl.FdtContainer, IFdtTopology).GetDtmForSystemTag(systemTag)

        ' The frame is passed through unchanged to the BusInformation path of the child's
        ' parameters; the DTM is released afterwards whatever SetParameters returned.
        Dim bSuccess As Boolean = DirectCast(dtm, IDtmParameter).SetParameters("FDT/DtmDevice/BusInformation", fieldbusFrame)
        bSuccess = DirectCast(mCommMainImpl.FdtContainer, IFdtTopology).ReleaseDtmForSystemTag(systemTag)

    End Sub

#End Region

#Region "IHITInvTraceChannel"
    Friend ReadOnly Property UnitSize() As Integer Implements IHITInvTraceChannel.UnitSize
        Get
            ' UnitSize, BuffSize and PackSize re-read the channel parameters on every call and
            ' overwrite the values StatTraceA or StatTraceB stored. TraceMode, DispMode and
            ' RetryCountMax return the values of the last started trace.
            mIHITInvTraceChannel_UnitSize = CInt(mChannelParameterValueList.Item("tracesamplesize").ToValue)

            Return mIHITInvTraceChannel_UnitSize
        End Get
    End Property

    ''' <summary>
    ''' Read from the tracebuffersize parameter on every call.
    ''' </summary>
    Friend ReadOnly Property BuffSize() As Integer Implements IHITInvTraceChannel.BuffSize
        Get
            mIHITInvTraceChannel_BuffSize = CInt(mChannelParameterValueList.Item("tracebuffersize").ToValue)

            Return mIHITInvTraceChannel_BuffSize
        End Get
    End Property

    ''' <summary>
    ''' Read from the tracepacksize parameter on every call.
    ''' </summary>
    Friend ReadOnly Property PackSize() As Integer Implements IHITInvTraceChannel.PackSize
        Get
            mIHITInvTraceChannel_PackSize = CInt(mChannelParameterValueList.Item("tracepacksize").ToValue)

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

    ''' <summary>
    ''' Copies buffered trace data to the caller: len comes in as the requested size and goes out as
    ''' the number of bytes copied.
    ''' </summary>
    Friend Function GetTraceData(ByVal conn As DeviceConnection, ByVal InvokeId As String, _
            ByRef traceData() As Byte, _
            ByRef len As Integer, _
            ByRef moreData As Boolean, _
            ByRef endOfTrace As Boolean) As Boolean _
        Implements IHITInvTraceChannel.GetTraceData

        ' The conversion runs before the Try, so a len outside 0 to 65535 throws OverflowException
        ' to the caller instead of returning False.
        Dim reqLen As UInt16 = CUShort(len)
        Dim ret As Boolean = False

        Try
            ' With no trace ever started there is no buffer manager, and the call reports no data
            ' rather than failing.
            If mInvTraceBuffManager Is Nothing Then
                'Raw data load (lack data in begining)
                len = 0
                moreData = False
            Else
                len = mInvTraceBuffManager.ReadTraceInfoOrPackBuff(traceData, reqLen, endOfTrace)

                ' More data means at least one pack is buffered or at least one whole sample is
                ' buffered; moreData is only ever raised here, so otherwise it keeps the value the
                ' caller passed in.
                If mInvTraceBuffManager.GetCntTracePackBuff > 0 Or _
                 mInvTraceBuffManager.GetCntTraceInfoBuff >= mInvTraceBuffManager.SingleSampleDataSize Then
                    moreData = True
                End If
            End If

            ret = True

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            ret = False
        Finally

        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Hands out at most one buffered pack per call; traceData and len are left untouched when no
    ''' pack is available.
    ''' </summary>
    Friend Function GetTracePackData(ByVal conn As DeviceConnection, ByVal InvokeId As String, _
            ByRef traceData() As Byte, _
            ByRef len As Integer, _
            ByRef moreData As Boolean) As Boolean _
        Implements IHITInvTraceChannel.GetTracePackData

        Dim ret As Boolean = False

        Try
            If mInvTraceBuffManager Is Nothing Then
                len = 0
                moreData = False
            Else
                Dim res As Integer
                Dim tempList As New List(Of Byte())
                ' Asks the buffer manager for one pack; a result above zero means tempList holds
                ' it.
                res = mInvTraceBuffManager.ReadTracePackBuff(tempList, 1)
                If (res > 0) Then
                    traceData = tempList(0)
                    len = tempList(0).Length()
                End If

                If mInvTraceBuffManager.GetCntTracePackBuff > 0 Then
                    moreData = True
                End If

            End If

            ret = True
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            ret = False
        Finally

        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Starts a trace in read mode 0: validates the sizes and mode, stops any trace still running,
    ''' applies the new sizes to the buffer manager and starts a fresh trace task.
    ''' </summary>
    Friend Function StatTraceA(ByVal conn As DeviceConnection, ByVal InvokeId As String, _
            ByVal unitSize As UInt16, ByVal buffSize As UInt16, ByVal packSize As UInt16, _
            ByVal traceMode As Byte, ByVal dispMode As Byte) As Boolean Implements IHITInvTraceChannel.StatTraceA

        Dim ret As Boolean = False

        Try
            ' unitSize is unsigned, so the first test only rejects 0; a buffer smaller than one
            ' unit, such as unit 8 and buffer 4, or a trace mode other than 0, 1 or 2 is rejected.
            If unitSize <= 0 Or buffSize < unitSize Or _
             (traceMode <> 0 And traceMode <> 1 And traceMode <> 2) Then
                Return False
            Else
                ' The old trace must stop before its buffers are cleared and its settings
                ' overwritten.
                If Not StopTrace(conn, InvokeId) Then
                    Return False
                End If
            End If

            mIHITInvTraceChannel_UnitSize = unitSize
            mIHITInvTraceChannel_BuffSize = buffSize
            mIHITInvTraceChannel_PackSize = packSize
            mIHITInvTraceChannel_TraceMode = traceMode
            mIHITInvTraceChannel_DispMode = dispMode
            mIHITInvTraceChannel_RetryCountMax = 5
            mInvTraceLastCtrlField = 0

            ' The buffer manager is created once and then resized on every start, so buffered data
            ' from an earlier trace is discarded by the two Clear calls below.
            If mInvTraceBuffManager Is Nothing Then
                mInvTraceBuffManager = New InvTraceBuffManager( _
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
            ' The task object is passed inside the arguments so the thread function can set its
            ' state and signal its stop event.
            Dim Args As New InvTraceArguments(mInvTraceTask, conn, conn.TransResourceLock)
            Args.UnitSize = mIHITInvTraceChannel_UnitSize
            Args.BuffSize = mIHITInvTraceChannel_BuffSize
            Args.PackSize = mIHITInvTraceChannel_PackSize
            Args.TraceMode = mIHITInvTraceChannel_TraceMode
            Args.DispMode = mIHITInvTraceChannel_DispMode
            Args.ReadMode = 0
            Args.RetryCountMax = mIHITInvTraceChannel_RetryCountMax

            mInvTraceTask.StrategyDelegate = New SingleTask.strategyFunction(AddressOf InvTraceThreadFunc)
            mInvTraceTask.Argument = Args
            Dim id As Guid = Guid.NewGuid
            ' Trace tasks run under a new GUID rather than the caller's invoke id.
            mCommMainImpl.ThreadManager.Start(id.ToString, mInvTraceTask)

            ret = True

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            ret = False
        Finally

        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Identical to StatTraceA except that the task is started with read mode 1.
    ''' </summary>
    Friend Function StatTraceB(ByVal conn As DeviceConnection, ByVal InvokeId As String, _
            ByVal unitSize As UInt16, ByVal buffSize As UInt16, ByVal packSize As UInt16, _
            ByVal traceMode As Byte, ByVal dispMode As Byte) As Boolean Implements IHITInvTraceChannel.StatTraceB

        Dim ret As Boolean = False

        Try
            If unitSize <= 0 Or buffSize < unitSize Or _
             (traceMode <> 0 And traceMode <> 1 And traceMode <> 2) Then
                Return False
            Else
                ' As in StatTraceA, the previous trace is stopped before anything is changed.
                If Not StopTrace(conn, InvokeId) Then
                    Return False
                End If
            End If

            mIHITInvTraceChannel_UnitSize = unitSize
            mIHITInvTraceChannel_BuffSize = buffSize
            mIHITInvTraceChannel_PackSize = packSize
            mIHITInvTraceChannel_TraceMode = traceMode
            mIHITInvTraceChannel_DispMode = dispMode
            mIHITInvTraceChannel_RetryCountMax = 5
            mInvTraceLastCtrlField = 0

            If mInvTraceBuffManager Is Nothing Then
                mInvTraceBuffManager = New InvTraceBuffManager( _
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
            Dim Args As New InvTraceArguments(mInvTraceTask, conn, conn.TransResourceLock)
            Args.UnitSize = mIHITInvTraceChannel_UnitSize
            Args.BuffSize = mIHITInvTraceChannel_BuffSize
            Args.PackSize = mIHITInvTraceChannel_PackSize
            Args.TraceMode = mIHITInvTraceChannel_TraceMode
            Args.DispMode = mIHITInvTraceChannel_DispMode
            ' The read mode is the only setting that differs from StatTraceA.
            Args.ReadMode = 1
            Args.RetryCountMax = mIHITInvTraceChannel_RetryCountMax

            mInvTraceTask.StrategyDelegate = New SingleTask.strategyFunction(AddressOf InvTraceThreadFunc)
            mInvTraceTask.Argument = Args
            Dim id As Guid = Guid.NewGuid
            mCommMainImpl.ThreadManager.Start(id.ToString, mInvTraceTask)

            ret = True

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            ret = False
        Finally
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Stops the running trace: with no task this succeeds at once; otherwise the task gets 3
    ''' seconds to signal its stop event before it is cancelled.
    ''' </summary>
    Friend Function StopTrace(ByVal conn As DeviceConnection, ByVal InvokeId As String) As Boolean Implements IHITInvTraceChannel.StopTrace

        Dim ret As Boolean = False

        Try
            If mInvTraceTask Is Nothing Then
                ret = True
                Return True
            End If

            ' AbortRequest wakes the loop in InvTraceThreadFunc, which sends a final delete
            ' request and then signals ExtStStopEvent from its Finally block.
            mInvTraceTask.AbortRequest()
            If Not mInvTraceTask.ExtStStopEvent.WaitOne(3000) Then
                mInvTraceTask.Cancel()
            End If
            mInvTraceTask = Nothing
            ret = True

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            ret = False
        Finally

        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Reports the trace task state, the number of buffered packs and how much sample data can be
    ''' read; with no trace task the state is 0xF000.
    ''' </summary>
    Friend Function ReadTraceState(ByVal conn As DeviceConnection, ByVal InvokeId As String, _
            ByRef state As UInt16, _
            ByRef readableTraceSize As Integer, _
            ByRef readablePackCount As Integer, _
            ByRef controlField As Byte) As Boolean Implements IHITInvTraceChannel.ReadTraceState

        Dim ret As Boolean = False

        Try
            If mInvTraceTask Is Nothing Then
                state = &HF000US
            Else
                state = mInvTraceTask.TaskState
            End If
            Dim avaiableTraceSize As Long = 0

            ' The buffer manager exists only after a trace start; before that the access throws
            ' and the Catch returns False.
            readablePackCount = mInvTraceBuffManager.GetCntTracePackBuff
            avaiableTraceSize = mInvTraceBuffManager.GetCntTraceInfoBuff  'Round down
            ' Readable size is rounded down to whole samples and capped near 65535: with 6-byte
            ' samples, 20 bytes give 18, and 100000 bytes give 65535 \ 6 * 6 = 65532.
            avaiableTraceSize = (avaiableTraceSize \ mInvTraceBuffManager.SingleSampleDataSize) * mInvTraceBuffManager.SingleSampleDataSize

            If avaiableTraceSize > &HFFFFL Then
                readableTraceSize = (65535 \ mInvTraceBuffManager.SingleSampleDataSize) * mInvTraceBuffManager.SingleSampleDataSize
            Else
                readableTraceSize = CInt(avaiableTraceSize)
            End If

            controlField = mInvTraceLastCtrlField

            ret = True
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            ret = False
        Finally
        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Runs the trace as a state machine: Init checks the session, SendGet asks the device for
    ''' trace data, RecvGet waits for and stores the reply, and the loop repeats until an abort, a
    ''' stop event, a fatal reply or too many retries; Finally always moves to End and signals
    ''' ExtStStopEvent.
    ''' </summary>
    Friend Sub InvTraceThreadFunc(ByVal invokeId As String, ByVal args As Object)
        Dim prm As InvTraceArguments
        Dim mConnState As Boolean = False

        Dim mActiveSlaveAddress As String = String.Empty
        Dim mActivePort As Int64 = 0
        Dim mActiveID As Int64 = 0

        Dim frame As ModbusTcpFrame = Nothing
        Dim negoSts As Integer = 0
        ' Number of bytes taken from the last data reply; it is also the argument of the delete
        ' request.
        Dim readLen As UInt16 = 0

        Dim trgWaitHandles(1) As System.Threading.WaitHandle

        ' Holds the bytes read since the last wrap and is sent as the length argument of the next
        ' data request; a wrap resets it to 0.
        Dim retryCount As UInt16 = 0

        prm = TryCast(args, InvTraceArguments)
        If prm Is Nothing Then
            mConnState = True
        End If

        ' Any invalid setting sets mConnState before the loop, so the task goes straight to the
        ' end state without sending anything.
        If prm.UnitSize <= 0 OrElse prm.BuffSize < prm.UnitSize Then
            mConnState = True
        Else
            If prm.TraceMode <> 0 And prm.TraceMode <> 1 And prm.TraceMode <> 2 Then
                mConnState = True
            End If
            If prm.DispMode <> 0 And prm.DispMode <> 1 Then
                mConnState = True
            End If
            If prm.ReadMode <> 0 And prm.ReadMode <> 1 Then
                mConnState = True
            End If
        End If

        ' Every trace run starts from the Init state.
        prm.TaskObj.SetTaskState(cInvTraceStateInit)
        Try
            While Not mConnState
                ' The 10 ms wait on the abort event both checks for an abort and paces the state
                ' machine between steps.
                Dim timeoutVal As Integer = 10

                ' On abort a delete request with argument 0 is sent without waiting for a reply;
                ' Exit Try then leaves the loop at once, and Finally overwrites the state just set
                ' with End.
                If prm.TaskObj.AbortRequestEvent.WaitOne(timeoutVal) Then
                    mConnState = True
                    Dim pdu As New PduData
                    Dim reserve As UInt16 = 0
                    If Not PduManager.MakePduReq_TraceDeleteTraceData(pdu, reserve) Then
                        mConnState = True
                        Exit While
                    End If

                    Dim sendDoneEvent As New AutoResetEvent(False)
                    Dim recvDoneEvent As New AutoResetEvent(False)
                    frame = New ModbusTcpFrame(sendDoneEvent, recvDoneEvent)
                    If Not GenerateTransactionID(frame.transactionId) Then
                        mConnState = True
                    End If
                    frame.protocolId = 0
                    frame.unitId = CByte(mActiveID)
                    frame.pdu = pdu.ToArray()
                    frame.followLength = CUShort(1 + frame.pdu.Length)

                    mModbusTcpConManager.BeginSendCommand(mActiveSlaveAddress, CUShort(mActivePort), frame)
                    negoSts += 1
                    prm.TaskObj.SetTaskState(cInvTraceStateRecvDeleteTraceData)
                    mInvTraceBuffManager.ClearReadDataCount()
                    retryCount = 0
                    Exit Try
                End If

                Select Case prm.TaskObj.TaskState

                    Case cInvTraceStateInit
                        ' Checking the sequence status
                        mActiveSlaveAddress = GetTcpIpFromSlaveAddress(prm.Conn.SlaveAddress)
                        mActivePort = GetTcpPortFromSlaveAddress(prm.Conn.SlaveAddress)
                        mActiveID = GetUnitIDFromSlaveAddress(prm.Conn.SlaveAddress)
                        If CBool(mModbusTcpConManager.IsConnectedUnitID(mActiveSlaveAddress, CUShort(mActivePort), CByte(mActiveID))) = False Then
                            mConnState = True
                            Exit While
                        End If
                        negoSts = 0
                        prm.TaskObj.SetTaskState(cInvTraceStateSendGetTraceData)

                    ' Builds the data request with retryCount as its length argument and moves to
                    ' RecvGet; negoSts counts sends since the last good reply.
                    Case cInvTraceStateSendGetTraceData
                        ' Sending the packet
                        Dim pdu As New PduData
                        Dim len As UInt16 = 0
                        len = retryCount
                        If Not PduManager.MakePduReq_TraceGetTraceData(pdu, 0, len, 0) Then
                            mConnState = True
                            Exit While
                        End If
                        Dim sendDoneEvent As New AutoResetEvent(False)
                        Dim recvDoneEvent As New AutoResetEvent(False)
                        frame = New ModbusTcpFrame(sendDoneEvent, recvDoneEvent)
                        ' Without a transaction id the reply could not be matched, so the trace
                        ' ends.
                        If Not GenerateTransactionID(frame.transactionId) Then
                            mConnState = True
                            Exit While
                        End If
                        frame.protocolId = 0
                        frame.unitId = CByte(mActiveID)
                        frame.pdu = pdu.ToArray()
                        frame.followLength = CUShort(1 + frame.pdu.Length)

                        mModbusTcpConManager.BeginSendCommand(mActiveSlaveAddress, CUShort(mActivePort), frame)
                        negoSts += 1
                        prm.TaskObj.SetTaskState(cInvTraceStateRecvGetTraceData)

                    ' Waits up to recvTimeout seconds for either the task's stop event, index 0,
                    ' or the reply event, index 1.
                    Case cInvTraceStateRecvGetTraceData
                        ' Waiting the reply.
                        If frame Is Nothing Then
                            mConnState = True
                            Exit While
                        End If
                        trgWaitHandles(0) = prm.TaskObj.ExtStStopEvent
                        trgWaitHandles(1) = frame.recvDoneEvent
                        Dim res As Integer = WaitHandle.WaitAny(trgWaitHandles, CInt(mModbusTcpConManager.recvTimeout * 1000))

                        If res = 0 Then
                            mConnState = True
                            Exit While
                        ElseIf res = 1 Then
                            'receiving success
                            Dim recvError As Boolean = False
                            Dim recvFrm As ModbusTcpFrame = Nothing
                            recvFrm = mModbusTcpConManager.GetRecvFrame(mActiveSlaveAddress, CUShort(mActivePort), CByte(mActiveID), frame.transactionId)

                            ' A data reply must have at least 3 bytes, start with 0x69, and carry
                            ' in its second byte the PDU length minus 2; otherwise it counts as a
                            ' receive error.
                            If recvFrm Is Nothing Then
                                recvError = True
                            ElseIf recvFrm.pdu.Length < 3 Then
                                recvError = True
                            ElseIf recvFrm.pdu(0) <> &H69US Then
                                recvError = True
                            ElseIf recvFrm.pdu(1) <> CUShort(recvFrm.pdu.Length - 2) Then
                                recvError = True
                            Else
                                ' The first 4 bytes are header, so a 20-byte PDU holds 16 data
                                ' bytes from index 4; bit 0 of the fourth byte is the wrap flag.
                                readLen = CUShort(recvFrm.pdu.Length - 4)
                                If readLen > 0 OrElse (recvFrm.pdu(3) And &H1) <> 0 Then
                                    Dim wrapFlag As Boolean
                                    wrapFlag = False
                                    If (recvFrm.pdu(3) And &H1) <> 0 Then
                                        wrapFlag = True
                                    End If
                                    ' Data is stored only when there is some or when the wrap flag
                                    ' is set; a successful store resets negoSts and loops back to
                                    ' SendGet, adding the bytes read to retryCount or resetting it
                                    ' to 0 on wrap.
                                    If Not mInvTraceBuffManager.RegTraceInfo(recvFrm.pdu, 4, readLen, wrapFlag) Then
                                        recvError = True
                                    Else
                                        If wrapFlag Then
                                            retryCount = 0
                                        Else
                                            retryCount += readLen
                                        End If
                                        negoSts = 0

                                        prm.TaskObj.SetTaskState(cInvTraceStateSendGetTraceData)
                                    End If
                                Else
                                    ' A reply with no data and no wrap is still valid, and the
                                    ' next request is sent at once.
                                    negoSts = 0
                                    prm.TaskObj.SetTaskState(cInvTraceStateSendGetTraceData)
                                End If

                            End If

                            ' A bad reply is retried; once negoSts reaches RetryCountMax, 5 by
                            ' default, consecutive sends without a good reply end the trace.
                            If recvError Then
                                If negoSts >= prm.RetryCountMax Then
                                    mConnState = True
                                    Exit While
                                End If
                                prm.TaskObj.SetTaskState(cInvTraceStateSendGetTraceData)
                            End If
                        ElseIf res = WaitHandle.WaitTimeout Then
                            If negoSts >= prm.RetryCountMax Then
                                'Trace failed
                                mConnState = True
                                Exit While
                            End If
                            prm.TaskObj.SetTaskState(cInvTraceStateSendGetTraceData)
                        Else
                            'error inform
                            mConnState = True
                            Exit While
                        End If

                    ' Sends a delete request carrying the number of bytes last read and waits for
                    ' its acknowledgement in RecvDelete.
                    Case cInvTraceStateSendDeleteTraceData
                        Dim pdu As New PduData
                        If Not PduManager.MakePduReq_TraceDeleteTraceData(pdu, readLen) Then
                            mConnState = True
                            Exit While
                        End If

                        Dim sendDoneEvent As New AutoResetEvent(False)
                        Dim recvDoneEvent As New AutoResetEvent(False)
                        frame = New ModbusTcpFrame(sendDoneEvent, recvDoneEvent)
                        If Not GenerateTransactionID(frame.transactionId) Then
                            mConnState = True
                        End If
                        frame.protocolId = 0
                        frame.unitId = CByte(mActiveID)
                        frame.pdu = pdu.ToArray()
                        frame.followLength = CUShort(1 + frame.pdu.Length)

                        mModbusTcpConManager.BeginSendCommand(mActiveSlaveAddress, CUShort(mActivePort), frame)
                        negoSts += 1
                        prm.TaskObj.SetTaskState(cInvTraceStateRecvDeleteTraceData)

                    Case cInvTraceStateRecvDeleteTraceData
                        If frame Is Nothing Then
                            mConnState = True
                            Exit While
                        End If
                        trgWaitHandles(0) = prm.TaskObj.ExtStStopEvent
                        trgWaitHandles(1) = frame.recvDoneEvent
                        Dim res As Integer = WaitHandle.WaitAny(trgWaitHandles, CInt(mModbusTcpConManager.recvTimeout * 1000))

                        If res = 0 Then
                            mConnState = True
                            Exit While
                        ElseIf res = 1 Then
                            'receiving success
                            Dim recvError As Boolean = False
                            Dim recvFrm As ModbusTcpFrame = Nothing
                            recvFrm = mModbusTcpConManager.GetRecvFrame(mActiveSlaveAddress, CUShort(mActivePort), CByte(mActiveID), frame.transactionId)

                            ' The acknowledgement must be exactly two bytes, 0x6A and 0x00; unlike
                            ' data replies, any mismatch ends the trace without a retry.
                            If recvFrm Is Nothing Then
                                recvError = True
                            ElseIf recvFrm.pdu.Length <> 2 Then
                                recvError = True
                            ElseIf recvFrm.pdu(0) <> &H6AUS Then
                                recvError = True
                            ElseIf recvFrm.pdu(1) <> &H0US Then
                                recvError = True
                            Else
                                negoSts = 0
                                prm.TaskObj.SetTaskState(cInvTraceStateSendGetTraceData)
                            End If

                            If recvError Then
                                mConnState = True
                                Exit While
                            End If
                        ElseIf res = WaitHandle.WaitTimeout Then
                            ' A missing acknowledgement is retried by going back to SendGet,
                            ' within the same retry limit.
                            If negoSts >= prm.RetryCountMax Then
                                'Trace failed
                                mConnState = True
                                Exit While
                            End If
                            prm.TaskObj.SetTaskState(cInvTraceStateSendGetTraceData)
                        Else
                            'error inform
                            mConnState = True
                            Exit While
                        End If

                    ' The end state, and any state not listed, stops the loop.
                    Case cInvTraceStateEnd
                        mConnState = True
                    Case Else
                        mConnState = True
                End Select
            End While

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
        Finally
            ' Setting End and signalling the stop event here is what StopTrace, Close and
            ' ReadTraceState depend on, and Finally runs on every exit from the Try.
            If prm IsNot Nothing AndAlso prm.TaskObj IsNot Nothing AndAlso prm.TaskObj.ExtStStopEvent IsNot Nothing Then
                prm.TaskObj.SetTaskState(cInvTraceStateEnd)
                prm.TaskObj.ExtStStopEvent.Set()
            End If
        End Try

    End Sub
#End Region

#Region "Private Method"

    ''' <summary>
    ''' Builds the "ip/port/unit" key; a parsable IP is rewritten in IPAddress.ToString form, so
    ''' "0:0:0:0:0:0:0:1" becomes "::1", while a non-address string and the port and unit texts are
    ''' kept verbatim, so "0502" and "502" give different keys.
    ''' </summary>
    Friend Shared Function MakeSlaveAddress(ByVal tcpip As String, ByVal tcpport As String, ByVal slaveaddress As String) As String

        Dim rtn As String = String.Empty
        Dim ipaddr As IPAddress = New IPAddress(0)

        If IPAddress.TryParse(tcpip, ipaddr) Then
            rtn = ipaddr.ToString & "/" & tcpport.ToString & "/" & slaveaddress.ToString
        Else
            rtn = tcpip & "/" & tcpport.ToString & "/" & slaveaddress.ToString
        End If

        Return rtn

    End Function

    Friend Shared Function GetTcpIpFromSlaveAddress(ByVal slaveAddress As String) As String

        Dim rtn As String = String.Empty

        Dim sa As String = slaveAddress
        Dim dat() As String = sa.Split(New Char() {"/"c})

        If dat.Length = 3 Then  '　ここの判定は、SlaveAddressの仕様に基づく
            rtn = dat(0)
        End If

        Return rtn

    End Function

    ''' <summary>
    ''' Returns the second part as a number, or -1 when the key does not have three parts; a
    ''' non-numeric port throws.
    ''' </summary>
    Friend Shared Function GetTcpPortFromSlaveAddress(ByVal slaveAddress As String) As Int64

        Dim rtn As Int64 = -1

        Dim sa As String = slaveAddress
        Dim dat() As String = sa.Split(New Char() {"/"c})

        If dat.Length = 3 Then  '　ここの判定は、SlaveAddressの仕様に基づく
            rtn = CLng(dat(1))
        End If

        Return rtn

    End Function

    ''' <summary>
    ''' Returns the third part as a number, or -1 when the key does not have three parts; a
    ''' non-numeric unit throws.
    ''' </summary>
    Friend Shared Function GetUnitIDFromSlaveAddress(ByVal slaveAddress As String) As Int64

        Dim rtn As Int64 = -1

        Dim sa As String = slaveAddress
        Dim dat() As String = sa.Split(New Char() {"/"c})

        If dat.Length = 3 Then  '　ここの判定は、SlaveAddressの仕様に基づく
            rtn = CLng(dat(2))
        End If

        Return rtn

    End Function

    ''' <summary>
    ''' Linear search over linked children by exact address string; scan workers call it to skip
    ''' addresses already assigned to a child.
    ''' </summary>
    Friend Function IsSlaveRegistered(ByVal slaveAddress As String) As Boolean
        Dim rtn As Boolean = False

        Dim conn As DeviceConnection
        For Each conn In mLinkedDtmList.Values
            If conn.SlaveAddress = slaveAddress Then
                rtn = True
                Exit For
            End If
        Next

        Return rtn
    End Function

    ''' <summary>
    ''' Same search over online connections, under the dictionary's lock because Connect and
    ''' Disconnect change it from other threads.
    ''' </summary>
    Friend Function IsSlaveOnlineed(ByVal slaveAddress As String) As Boolean
        Dim rtn As Boolean = False

        Dim conn As DeviceConnection
        SyncLock mOnlineDtmList
            For Each conn In mOnlineDtmList.Values
                If conn.SlaveAddress = slaveAddress Then
                    rtn = True
                    Exit For
                End If
            Next
        End SyncLock

        Return rtn
    End Function

    ''' <summary>
    ''' 指定されたsystemTagをもつDeviceDtmの上位Dtmとして
    ''' ChannelTCPからまでのすべてのDeviceDtmのsystemTagをChannelに近い順にリストにした
    ''' systemTagのStringArrayを返す
    ''' 1. 主に、Comm2TCP通信指令に使用される。
    ''' 2. Comm2TCP通信指令時は、配列の先頭は必ず単デバイス（Comm2TCPにIDNo.がついていない）である。
    ''' </summary>
    ''' <param name="systemTag">指定するsystemTag。省略不可</param>
    ''' <returns>親Devicesのsystemtag。ChannelからDeviceという順序になっている。
    ''' </returns>
    ''' <remarks></remarks>
    Private Function GetParentSystemTag(ByVal systemTag As String) As String()
        ' The topology answers with an XML list of parent nodes; the systemTag attribute of every
        ' DtmSystemTag entry is returned in document order.
        Dim lstSystemTag As IList(Of String) = New List(Of String)
        Dim strParentList As String = DirectCast(mCommMainImpl.FdtContainer, IFdtTopology).GetParentNodes(systemTag)

        Dim Schemas(,) As String = {{"fdt", "FDTDataTypesSchema.xml"}, {"", "DTMSystemTagListSchema.xml"}}
        Dim xmlDocument As New XdrXmlDocument(Schemas, mCommMainImpl.SchemaPath)
        Dim bRet As Boolean = xmlDocument.LoadXmlDoc(strParentList)
        ' A list that fails to load throws ArgumentException, which leaves ConnectRequest by
        ' exception.
        If bRet = False Then
            Throw New ArgumentException("fieldbusFrame")
        End If

        Dim arySystemTags As String() = xmlDocument.GetAttributesValue("//DtmParentList/DtmSystemTagList/DtmSystemTag/@systemTag")

        Return arySystemTags

    End Function

    ''' <summary>
    ''' Runs the probe of one scanned address on its own thread: the abort event can cut short the
    ''' connect wait, and the manual-reset stop event, reset by Start and set when WorkerThread
    ''' ends, is what CheckDeviceModel waits on to see the worker finish.
    ''' </summary>
    Private Class TcpScanThread

        Private mTask As SingleTask = Nothing
        Private mWorker As New Thread(New ThreadStart(AddressOf WorkerThread))
        Private mArg As TcpScanArgs = Nothing
        Private mAbortRequestEvent As New System.Threading.AutoResetEvent(False)
        ''' <summary>
        ''' The stop event starts signalled and only Start resets it, so a worker that was never
        ''' started already reads as finished.
        ''' </summary>
        Private mExtStStopEvent As New System.Threading.ManualResetEvent(True)

        Friend ReadOnly Property task() As SingleTask
            Get
                Return mTask
            End Get
        End Property

        Friend ReadOnly Property arg() As TcpScanArgs
            Get
                Return mArg
            End Get
        End Property

        Friend ReadOnly Property abortRequestEvent() As System.Threading.AutoResetEvent
            Get
                Return mAbortRequestEvent
            End Get
        End Property

        Friend ReadOnly Property extStStopEvent() As System.Threading.ManualResetEvent
            Get
                Return mExtStStopEvent
            End Get
        End Property

        Friend Sub New(ByRef task As SingleTask, ByRef arg As TcpScanArgs)
            MyBase.New()

            mTask = task
            mArg = arg

            mWorker = New Thread(New ThreadStart(AddressOf WorkerThread))

        End Sub

        ''' <summary>
        ''' The event is reset before the thread starts so a waiter cannot see a stale signal from
        ''' before the work began.
        ''' </summary>
        Friend Sub Start()

            mExtStStopEvent.Reset()
            mWorker.Start()

        End Sub

        Friend Sub Cancel()

            ' Cancel is the hard stop CheckDeviceModel uses when a worker ignores AbortRequest for
            ' 3 seconds.
            mWorker.Abort()

        End Sub

        Friend Sub AbortRequest()

            ' Only interrupts the connect wait inside WorkerThread; once that wait has passed, the
            ' worker runs to the end of its transactions.
            mAbortRequestEvent.Set()

        End Sub

        ''' <summary>
        ''' Probes one address: opens a session and registers unit 255, connects, reads every
        ''' identification register from the table, and records which device types match; the unit
        ''' and session are removed and released again in the inner Finally.
        ''' </summary>
        Private Sub WorkerThread()
            Try

                Dim SlaveAddress As String = ChannelTcpImpl.MakeSlaveAddress(mArg.trgIp.ToString, CStr(mArg.trgPort), CStr(mArg.trgUnitID))

                ' SlaveAddressの設定が許可されてないケース
                ' ・「SlaveAddress」の重複
                ' ・TcpコネクションのUnitID登録失敗
                ' ・以下は、OS、カードの設計の問題、あるいはリソース確保状況による問題なのでチェックを省略
                '       ・サーバーへのTcpコネクション失敗
                If mArg Is Nothing Then
                    Exit Try
                End If

                If mArg.trgIp Is Nothing Then
                    Exit Try
                End If

                If mArg.pModbusTcpConManager Is Nothing Then
                    Exit Try
                End If

                If mArg.pChannelTcpImpl Is Nothing Then
                    Exit Try
                End If

                ' Addresses already assigned to a linked child are skipped so the scan does not
                ' open a second session to them.
                If mArg.pChannelTcpImpl.IsSlaveRegistered(SlaveAddress) Then
                    Exit Try
                End If

                ' The session and the unit registration come before the connect; either failing
                ' ends this address with no result.
                If False = mArg.pModbusTcpConManager.EstablishConnection(mArg.trgIp.ToString, mArg.trgPort) Then
                    Exit Try
                End If

                If False = mArg.pModbusTcpConManager.AddUnitID(mArg.trgIp.ToString, mArg.trgPort, mArg.trgUnitID) Then
                    Exit Try
                End If

                Try

                    Dim Vals() As String = Nothing
                    Dim conn As DeviceConnection
                    Dim ipAddr As String

                    Dim waitHandles(1) As WaitHandle
                    waitHandles(0) = mArg.pModbusTcpConManager.BeginConnect(mArg.trgIp.ToString, mArg.trgPort)
                    waitHandles(1) = mAbortRequestEvent

                    ' Index 0 means connected and index 1 an abort request; a timeout after
                    ' connectTime milliseconds, 5000 by default, disconnects and gives up, as the
                    ' abort does.
                    Dim retVal As Integer = WaitHandle.WaitAny(waitHandles, CInt(mArg.connectTime))
                    If retVal = 0 Then
                        'connection
                    ElseIf retVal = 1 Then
                        'waitHandles(1) = AbortRequest
                        mArg.pModbusTcpConManager.Disconnect(mArg.trgIp.ToString, mArg.trgPort, CInt(mArg.connectTime))
                        Exit Try
                    Else
                        'failed
                        mArg.pModbusTcpConManager.Disconnect(mArg.trgIp.ToString, mArg.trgPort, CInt(mArg.connectTime))
                        Exit Try
                    End If

                    ' A temporary connection with the all-zero tag is used, the tag
                    ' ConnectRequest, Connect and Disconnect treat apart from linked children; no
                    ' callback is attached.
                    conn = New DeviceConnection(mArg.pChannelTcpImpl, mArg.pChannelTcpImpl)
                    conn.DeviceSystemTag = "00000000-0000-0000-0000-000000000000"
                    conn.FdtCommunicationEvents = Nothing
                    conn.SlaveAddress = ChannelTcpImpl.MakeSlaveAddress(mArg.trgIp.ToString, _
                                                                        mArg.trgPort.ToString, _
                                                                        mArg.trgUnitID.ToString)
                    conn.MessageHeaderByte = Nothing

                    Dim reqPduList As New List(Of PduData)

                    ' One Read Holding Registers request is built per id register of every device
                    ' type, in table order, with the address read as hex and the count as decimal;
                    ' a request PduManager refuses is skipped.
                    For translationTable_TcpDeviceCounter As Integer = 0 To mArg.pTransTbl_TcpDevice.Length - 1
                        For anyRegisterCounter As Integer = 0 To mArg.pTransTbl_TcpDevice(translationTable_TcpDeviceCounter).IdRegisters.Items.Length - 1
                            Dim reqPdu As New PduData
                            Dim sadr As UInt16 = UInt16.Parse(mArg.pTransTbl_TcpDevice(translationTable_TcpDeviceCounter).IdRegisters.Items(anyRegisterCounter).Address, System.Globalization.NumberStyles.HexNumber)
                            If Not PduManager.MakePduReq_ReadHoldingRegister(reqPdu, sadr, _
                                    UInt16.Parse(mArg.pTransTbl_TcpDevice(translationTable_TcpDeviceCounter).IdRegisters.Items(anyRegisterCounter).Count)) Then
                                Continue For
                            End If
                            reqPduList.Add(reqPdu)
                        Next
                    Next
                    ' Returns one string per request; the probe gives up when fewer strings come
                    ' back than requests were sent, or when every string contains a
                    ' CommunicationError.
                    Vals = conn.TransactionForScan(Guid.NewGuid.ToString, reqPduList.ToArray)

                    If Not Vals Is Nothing Then
                        If Vals.Length < reqPduList.Count Then
                            Exit Try
                        Else
                            Dim bRet As Boolean = True
                            For loop1 As Integer = 0 To Vals.Length - 1
                                bRet = bRet And Vals(loop1).Contains("CommunicationError")
                            Next
                            If bRet Then
                                Exit Try
                            End If
                        End If
                    End If

                    If Not Vals Is Nothing Then
                        ' 上位非依存
                        Dim detectRegisterStr As String = " registerValues="""
                        ' Register ids must be unique across the whole table, since Dictionary.Add
                        ' throws on a repeat, and the inner Catch then drops the result for this
                        ' address.
                        Dim detectIdDictionary As New Dictionary(Of String, String)
                        Dim valIdx As Integer = 0

                        For translationTable_TcpDeviceCounter As Integer = 0 To mArg.pTransTbl_TcpDevice.Length - 1
                            For anyRegisterCounter As Integer = 0 To mArg.pTransTbl_TcpDevice(translationTable_TcpDeviceCounter).IdRegisters.Items.Length - 1
                                Dim detectDeviceIdx As Integer = Vals(valIdx).IndexOf(detectRegisterStr)
                                If detectDeviceIdx = -1 Then
                                    detectIdDictionary.Add(mArg.pTransTbl_TcpDevice(translationTable_TcpDeviceCounter).IdRegisters.Items(anyRegisterCounter).Id, "----")
                                Else
                                    ipAddr = Vals(valIdx).Substring(detectDeviceIdx + detectRegisterStr.Length, _
                                                        CInt(CDbl(mArg.pTransTbl_TcpDevice(translationTable_TcpDeviceCounter).IdRegisters.Items(anyRegisterCounter).Count) * 4))
                                    detectIdDictionary.Add(mArg.pTransTbl_TcpDevice(translationTable_TcpDeviceCounter).IdRegisters.Items(anyRegisterCounter).Id, ipAddr)
                                End If
                                valIdx += 1
                            Next
                        Next

                        ' Each scan device lists patterns per register id; a "*" in the pattern
                        ' matches any character and every other character must equal the read
                        ' text, so "00**" matches "0012" but not "0112".
                        For translationTable_TcpDeviceCounter As Integer = 0 To mArg.pTransTbl_TcpDevice.Length - 1
                            For identifyCount As Integer = 0 To mArg.pTransTbl_TcpDevice(translationTable_TcpDeviceCounter).ScanDevices.Length - 1
                                Dim matchDevice As Boolean = True
                                Dim scandevice As TcpIdTranslationTable_ScanDevice

                                ' Matching writes the read values into a clone, so the table
                                ' shared by all workers is never changed.
                                scandevice = mArg.pTransTbl_TcpDevice(translationTable_TcpDeviceCounter).ScanDevices(identifyCount).Clone
                                Dim scanitems() As TcpIdTranslationTable_ModbusRegister = mArg.pTransTbl_TcpDevice(translationTable_TcpDeviceCounter).ScanDevices(identifyCount).Items
                                For identifyCounter As Integer = 0 To scanitems.Length - 1
                                    For bitCounter As Integer = 0 To scanitems(identifyCounter).Value.Length() - 1
                                        If scanitems(identifyCounter).Value.Substring(bitCounter, 1) <> "*" AndAlso _
                                            scanitems(identifyCounter).Value.Substring(bitCounter, 1) <> _
                                                detectIdDictionary(scanitems(identifyCounter).Idref).Substring(bitCounter, 1) Then
                                            matchDevice = False
                                            Exit For
                                        Else
                                            ' The clone keeps the full read text for each
                                            ' register, which ScanDevice later emits as the
                                            ' variant values.
                                            scandevice.Items(identifyCounter).Value = detectIdDictionary(scanitems(identifyCounter).Idref)
                                        End If
                                    Next
                                    If matchDevice = False Then
                                        Exit For
                                    End If
                                Next

                                ' The device list is shared by all workers, so it is changed only
                                ' under its lock; the first clone stored for a device name is
                                ' kept, and every later matching address is only appended to its
                                ' resultTcpIpSlave list.
                                If matchDevice Then
                                    SyncLock mArg.mScandDeviceList
                                        If Not mArg.mScandDeviceList.ContainsKey(scandevice.Name) Then
                                            mArg.mScandDeviceList.Add(scandevice.Name, scandevice)
                                        End If
                                        mArg.mScandDeviceList(scandevice.Name).resultTcpIpSlave.Add(SlaveAddress)
                                    End SyncLock
                                End If

                            Next
                        Next
                    End If

                Catch ex As Exception
                    SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
                    Exit Try
                Finally
                    ' Runs on every path inside the inner Try, including its early exits, so each
                    ' probed address gives back its unit and its session.
                    mArg.pModbusTcpConManager.RemoveUnitID(mArg.trgIp.ToString, mArg.trgPort, mArg.trgUnitID)
                    mArg.pModbusTcpConManager.ReleaseConnection(mArg.trgIp.ToString, mArg.trgPort)
                End Try

            Catch ex As ThreadAbortException
                SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            Catch ex As Exception
                SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            End Try

            ' Signals CheckDeviceModel that this worker is done, after any exception has been
            ' logged.
            mExtStStopEvent.Set()

        End Sub

    End Class

    ''' <summary>
    ''' Runs a scan as a queued task: marks the scan as running, rereads the range stored by
    ''' ScanRequest, reports progress, collects matched devices from CheckDeviceModel and sends them
    ''' to the frame application as one TopologyScan document.
    ''' </summary>
    Private Sub ScanDevice(ByVal invokeId As String, ByVal args As Object)

        Dim ev As IDtmEvents = DirectCast(mCommMainImpl.FdtContainer, IDtmEvents)

        Dim retScanXmlList As String = String.Empty
        Dim bResult As Boolean = False
        ' The stop flag is cleared and the invoke id recorded before any work, so a repeat
        ' ScanRequest with this id can stop it from now on.
        mScanStop = False
        mScaning = invokeId
        Try

            Dim bScanStartIP As Boolean = True
            Dim bScanEndIP As Boolean = True

            Dim ipScanStart As IPAddress = New IPAddress(0)
            Dim ipScanEnd As IPAddress = New IPAddress(0)

            ' Unparsable parameters end the scan without a scan response; the final progress
            ' report and the clearing of mScaning still run.
            If False = IPAddress.TryParse(CStr(mCommMainImpl.Parameter.VariantList.Item("ScanStartIP").ToValue), ipScanStart) Then
                Exit Try
            End If

            If False = IPAddress.TryParse(CStr(mCommMainImpl.Parameter.VariantList.Item("ScanEndIP").ToValue), ipScanEnd) Then
                Exit Try
            End If

            Dim uiIPCount As UInt64 = 0
            bResult = GetScanIpCount(ipScanStart, ipScanEnd, uiIPCount)

            If Not bResult Then
                Return
            End If

            ev.OnProgress(mCommMainImpl.SystemTag, _
                    "Scanning device on TCP", _
                        CShort(0), _
                            True)

            Dim checkedTcp As Dictionary(Of String, TcpIdTranslationTable_ScanDevice) = Nothing

            ' A stopped or failed scan returns an empty dictionary, so the frame application still
            ' receives a TopologyScan document, just without devices.
            checkedTcp = Me.CheckDeviceModel(ipScanStart, ipScanEnd, mTranslationTable)

            If Not checkedTcp Is Nothing Then
                If checkedTcp.Count > 0 Then
                    For Each pair As KeyValuePair(Of String, TcpIdTranslationTable_ScanDevice) In checkedTcp
                        Dim productTcp As TcpIdTranslationTable_ScanDevice = pair.Value

                        If checkedTcp(pair.Key).resultTcpIpSlave.Count > 0 Then

                            For Each tcpipaddr As String In checkedTcp(pair.Key).resultTcpIpSlave
                                Dim retStr As String = String.Empty

                                ' The variant list is built from the matched device's items, one
                                ' element per identification register.
                                For retCounter As Integer = 0 To productTcp.Items.Length - 1
                                    retStr = retStr & _
                                                String.Format(cScanResponseVarItem, productTcp.Items(retCounter).Idref, productTcp.Items(retCounter).Value)
                                Next

                                retScanXmlList = retScanXmlList & _
                                                String.Format(cScanResponseItem, _
                                                                  productTcp.ManufactureId, _
                                                                  productTcp.DeviceTypeId, _
                                                                  productTcp.SubDeviceType, _
                                                                  ChannelTcpImpl.GetUnitIDFromSlaveAddress(tcpipaddr), _
                                                                  ChannelTcpImpl.GetUnitIDFromSlaveAddress(tcpipaddr), _
                                                                  ChannelTcpImpl.GetTcpIpFromSlaveAddress(tcpipaddr), _
                                                                  ChannelTcpImpl.GetTcpPortFromSlaveAddress(tcpipaddr), _
                                                                  ChannelTcpImpl.GetUnitIDFromSlaveAddress(tcpipaddr), _
                                                                  retStr)
                            Next

                        End If

                    Next

                End If
            End If

            ' All entries are inserted into the frame in one replacement and sent under the scan's
            ' invoke id.
            Dim retTopologyScanFrame As String = cScanResponseFrame.Replace("@detectDeviceItems@", retScanXmlList)
            ev.OnScanResponse(invokeId, retTopologyScanFrame)

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            Exit Try
        End Try

        ev.OnProgress(mCommMainImpl.SystemTag, _
                    "Scanning device on TCP", _
                        CShort(100), _
                            True)

        ' Clearing the id marks the scan as finished for Close and for ScanRequest.
        mScaning = String.Empty

    End Sub

    ''' <summary>
    ''' Probes every address of the range with at most 64 TcpScanThread workers running at once and
    ''' returns the matched device types with their addresses; a stop request or any error returns
    ''' an empty dictionary.
    ''' </summary>
    Private Function CheckDeviceModel(ByVal startIp As System.Net.IPAddress, ByVal endIp As System.Net.IPAddress, _
                                        ByVal checkedTcp As TcpIdTranslationTable) As Dictionary(Of String, TcpIdTranslationTable_ScanDevice)
        Dim ev As IDtmEvents = DirectCast(mCommMainImpl.FdtContainer, IDtmEvents)
        Dim retValue As New Dictionary(Of String, TcpIdTranslationTable_ScanDevice)

        Try

            Dim bRet As Boolean

            Dim uiIPCount As UInt64 = 0
            bRet = Me.GetScanIpCount(startIp, endIp, uiIPCount)

            If Not bRet Then
                Exit Try
            End If

            If uiIPCount < 0 Or uiIPCount > cScanMaxCount Then
                'セキュリティ的に、Scan数があんまり大きいのは例外処理にする方向で
                Exit Try
            End If

            ' Progress is computed from this total, which is at most 1024 because of the check
            ' above.
            mTotalScanningCount = CType(uiIPCount, Integer)
            mNowScanningCount = 0

            Dim arySta As Byte() = startIp.GetAddressBytes

            Dim threadScanData As Int64 = 0

            Dim arrTcpScanThread As New System.Collections.Generic.List(Of TcpScanThread)

            If startIp.AddressFamily <> Net.Sockets.AddressFamily.InterNetworkV6 Then
                For i As Integer = 0 To arySta.Length - 1
                    threadScanData = CType((threadScanData * 256) + CType(arySta(i), UInt64), Int64)
                Next
            End If

            Dim threadScanTimes As Int64 = CType(uiIPCount, Int64)

            Do
                ' On a stop request every worker gets AbortRequest and 3 seconds to finish
                ' together; those still running are cancelled, and the exception thrown next is
                ' caught below, which empties the result.
                If mScanStop Then
                    If arrTcpScanThread.Count > 0 Then
                        Dim waitHandles(arrTcpScanThread.Count - 1) As System.Threading.WaitHandle
                        For idxAbt As Integer = 0 To arrTcpScanThread.Count - 1
                            arrTcpScanThread(idxAbt).AbortRequest()
                            waitHandles(idxAbt) = arrTcpScanThread(idxAbt).extStStopEvent
                        Next
                        If Not WaitHandle.WaitAll(waitHandles, 3000) Then
                            For idxAdn As Integer = 0 To arrTcpScanThread.Count - 1
                                If Not arrTcpScanThread(idxAdn).extStStopEvent.WaitOne(1) Then
                                    arrTcpScanThread(idxAdn).Cancel()
                                End If
                            Next
                        End If
                        arrTcpScanThread.Clear()
                    End If
                    Throw New OperationCanceledException("Scan is aborted.")
                End If

                ' At most one worker is started per pass, and only while addresses remain and
                ' fewer than 64 are alive.
                If threadScanTimes > 0 And arrTcpScanThread.Count < cScanPararelCount Then

                    Dim trgIp As IPAddress = Nothing

                    ' IPv6 targets add the counter to the start address from the last byte up with
                    ' carry, so an offset of 1 on an address ending in 00 FF gives 01 00.
                    If startIp.AddressFamily = Net.Sockets.AddressFamily.InterNetworkV6 Then
                        Dim cnvAddressBytes As Byte() = CType(arySta.Clone, Byte())
                        Dim calcRest As Int64 = threadScanData
                        Dim i As Long = 15
                        Do
                            calcRest = calcRest + cnvAddressBytes(CInt(i))
                            cnvAddressBytes(CInt(i)) = CByte(calcRest Mod 256)
                            calcRest = calcRest >> 8
                            i = i - 1
                        Loop While i >= 0 AndAlso calcRest > 0
                        trgIp = New IPAddress(cnvAddressBytes)
                    Else
                        Dim cnvAddressBytes As Byte() = New Byte(3) {}
                        Dim calcRest As Int64 = threadScanData
                        Dim i As Long = 3
                        Do
                            cnvAddressBytes(CInt(i)) = CByte(calcRest Mod 256)
                            calcRest = calcRest >> 8
                            i = i - 1
                        Loop While i >= 0

                        trgIp = New IPAddress(cnvAddressBytes)
                    End If

                    ' シングルタスク生成
                    Dim task As SingleTask = New SingleTask(trgIp.ToString)
                    Dim arg As TcpScanArgs = New TcpScanArgs

                    Dim tcpScanningThread As TcpScanThread

                    tcpScanningThread = New TcpScanThread(task, arg)
                    tcpScanningThread.arg.mScandDeviceList = retValue
                    tcpScanningThread.arg.pChannelTcpImpl = Me
                    tcpScanningThread.arg.pModbusTcpConManager = mModbusTcpConManager
                    ' Each worker gets its own copy of the device array, so workers do not share
                    ' the array object with the table.
                    tcpScanningThread.arg.pTransTbl_TcpDevice = CType(checkedTcp.Items.Clone, TcpIdTranslationTable_TcpDevice())
                    ' Receive and send timeouts come from the channel parameters, while the
                    ' connect time keeps the TcpScanArgs default of 5000 ms.
                    tcpScanningThread.arg.recvTime = CType(mCommMainImpl.Parameter.VariantList.Item("RecvTimeout").ToValue, UInteger)
                    tcpScanningThread.arg.sendTime = CType(mCommMainImpl.Parameter.VariantList.Item("SendTimeout").ToValue, UInteger)
                    tcpScanningThread.arg.trgIp = trgIp
                    ' Every address is probed on port 502 with unit ID 255.
                    tcpScanningThread.arg.trgPort = 502
                    tcpScanningThread.arg.trgUnitID = 255

                    arrTcpScanThread.Add(tcpScanningThread)

                    tcpScanningThread.Start()

                    threadScanTimes = threadScanTimes - 1
                    threadScanData = threadScanData + 1

                End If

                Dim handleScanThread(arrTcpScanThread.Count - 1) As WaitHandle
                For idxTh As Integer = 0 To handleScanThread.Length - 1
                    handleScanThread(idxTh) = arrTcpScanThread(idxTh).extStStopEvent
                Next

                ' A 1 ms wait keeps the loop free to start new workers and to notice mScanStop
                ' between completions.
                Dim idx As Integer = WaitHandle.WaitAny(handleScanThread, 1)

                Select Case idx
                    Case 0 To arrTcpScanThread.Count - 1
                        ' Each finished worker frees a slot and counts one address done; for
                        ' example 50 of 254 gives 5000 / 254 = 19.7, which CShort rounds to 20
                        ' percent.
                        arrTcpScanThread.RemoveAt(idx)
                        uiIPCount = CType(uiIPCount - 1, UInt64)
                        mNowScanningCount = mNowScanningCount + 1
                        ev.OnProgress(mCommMainImpl.SystemTag, "Scanning device on TCP", CShort((mNowScanningCount * 100) / mTotalScanningCount), True)
                    Case System.Threading.WaitHandle.WaitTimeout

                    Case Else

                End Select

            Loop While uiIPCount > 0

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            retValue.Clear()
        End Try

        Return retValue

    End Function

    ''' <summary>
    ''' Increment validate Transaction ID
    ''' </summary>
    ''' <param name="tid">Generated Transaction ID</param>
    ''' <returns>True if success generating Transaction ID</returns>
    ''' <remarks></remarks>
    Private Function GenerateTransactionID(ByRef tid As UInt16) As Boolean

        ' Hands out the current id and advances it under a mutex, because Send and the trace task
        ' can ask for ids from different threads; after 65535 the next id is 0.
        Dim bResult As Boolean = False
        If Not mMutexTID.WaitOne() Then
            Return False
        End If
        Try
            tid = mTransactionId
            If mTransactionId = &HFFFFUS Then
                mTransactionId = 0
            Else
                mTransactionId = CUShort(mTransactionId + 1)
            End If
            bResult = True
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
        Finally
            mMutexTID.ReleaseMutex()
        End Try

        Return bResult
    End Function

    ''' <summary>
    ''' Settings for one probe; the defaults are port 502, unit 255, a connect wait of 5000 ms and
    ''' send and receive times of 3000.
    ''' </summary>
    Private Class TcpScanArgs

        ''' <summary>
        ''' The result dictionary shared by every worker of one scan; workers change it only under
        ''' SyncLock on the dictionary.
        ''' </summary>
        Friend mScandDeviceList As Dictionary(Of String, TcpIdTranslationTable_ScanDevice)

        Private mTrgIp As IPAddress = Nothing
        Private mTrgPort As UShort = 502
        Private mTrgUnitID As Byte = 255
        ''' <summary>
        ''' Used by WorkerThread in milliseconds, both as the connect wait and as the timeout passed
        ''' to Disconnect.
        ''' </summary>
        Private mConnectTime As UInt32 = 5000
        Private mSendTime As UInt32 = 3000
        Private mRecvTime As UInt32 = 3000
        Private mModbusTcpConManager As ModbusTcpConManager
        Private mTransTbl_TcpDevice() As TcpIdTranslationTable_TcpDevice ' THIS MUST BE CLONED
        Private mChannelTcpImpl As ChannelTcpImpl

        Friend Property trgIp() As IPAddress
            Get
                Return mTrgIp
            End Get
            Set(ByVal value As IPAddress)
                mTrgIp = value
            End Set
        End Property
        Friend Property trgPort() As UShort
            Get
                Return mTrgPort
            End Get
            Set(ByVal value As UShort)
                mTrgPort = value
            End Set
        End Property
        Friend Property trgUnitID() As Byte
            Get
                Return mTrgUnitID
            End Get
            Set(ByVal value As Byte)
                mTrgUnitID = value
            End Set
        End Property
        Friend Property connectTime() As UInt32
            Get
                Return mConnectTime
            End Get
            Set(ByVal value As UInt32)
                mConnectTime = value
            End Set
        End Property
        Friend Property sendTime() As UInt32
            Get
                Return mSendTime
            End Get
            Set(ByVal value As UInt32)
                mSendTime = value
            End Set
        End Property
        Friend Property recvTime() As UInt32
            Get
                Return mRecvTime
            End Get
            Set(ByVal value As UInt32)
                mRecvTime = value
            End Set
        End Property
        Friend Property pModbusTcpConManager() As ModbusTcpConManager
            Get
                Return mModbusTcpConManager
            End Get
            Set(ByVal value As ModbusTcpConManager)
                mModbusTcpConManager = value
            End Set
        End Property

        Friend Property pTransTbl_TcpDevice() As TcpIdTranslationTable_TcpDevice()
            Get
                Return mTransTbl_TcpDevice
            End Get
            Set(ByVal value As TcpIdTranslationTable_TcpDevice())
                mTransTbl_TcpDevice = value
            End Set
        End Property

        Friend Property pChannelTcpImpl() As ChannelTcpImpl
            Get
                Return mChannelTcpImpl
            End Get
            Set(ByVal value As ChannelTcpImpl)
                mChannelTcpImpl = value
            End Set
        End Property

        Friend Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' Per-address state for one device: a lock event serialising Connect, Disconnect, Send and
    ''' Receive, and the frame Send stored for Receive.
    ''' </summary>
    Private Class TcpTransResourceMgr

        Private m_LockEv As System.Threading.AutoResetEvent
        Private m_SendFrame As ModbusTcpFrame

        Friend ReadOnly Property LockEv() As System.Threading.AutoResetEvent
            Get
                Return m_LockEv
            End Get
        End Property

        Friend Property SendFrame() As ModbusTcpFrame
            Get
                Return m_SendFrame
            End Get
            Set(ByVal value As ModbusTcpFrame)
                m_SendFrame = value
            End Set
        End Property

        Friend Sub New()
            ' The event starts signalled, so it behaves as an unlocked mutex: WaitOne takes it and
            ' Set releases exactly one waiter.
            m_LockEv = New System.Threading.AutoResetEvent(True)
        End Sub
    End Class

    ''' <summary>
    ''' Modbus Calculate the number of Scan port again number of the maximum value is as
    ''' uiIPCount = 1024 times
    ''' </summary>
    ''' <param name="startIp">Start IP address</param>
    ''' <param name="endIp">End IP address</param>
    ''' <param name="uiIPCount">Return value(numeric)</param>
    ''' <returns>Successful or not</returns>
    ''' <remarks></remarks>
    Private Function GetScanIpCount(ByVal startIp As IPAddress, ByVal endIp As IPAddress, _
                                     ByRef uiIPCount As UInt64) As Boolean
        ' Counts the addresses from start to end inclusive; both must be of the same family, IPv4
        ' or IPv6, otherwise False is returned.
        Dim bRet As Boolean = False

        Dim aryFin As Byte() = endIp.GetAddressBytes
        Dim arySta As Byte() = startIp.GetAddressBytes

        Dim iStart As UInt64 = 0
        Dim iFin As UInt64 = 0
        Dim bLooping As Boolean = True

        Try
            Select Case startIp.AddressFamily
                Case Net.Sockets.AddressFamily.InterNetwork

                    Select Case endIp.AddressFamily
                        Case Net.Sockets.AddressFamily.InterNetwork
                            ' IP v4
                            ' FALL THROUGH
                        Case Else
                            ' ERROR
                            bRet = False
                            Exit Function
                    End Select

                Case Net.Sockets.AddressFamily.InterNetworkV6

                    Select Case endIp.AddressFamily
                        Case Net.Sockets.AddressFamily.InterNetworkV6
                            ' IP v6
                            ' FALL THROUGH
                        Case Else
                            ' ERROR
                            bRet = False
                            Exit Function
                    End Select

                Case Else
                    ' ERROR
                    uiIPCount = 0
                    bRet = False
                    Exit Function
            End Select

            Select Case startIp.AddressFamily
                Case Net.Sockets.AddressFamily.InterNetwork

                    For idxar As Integer = 0 To arySta.Length - 1
                        iStart = CType((iStart * 256) + CType(arySta(idxar), UInt64), UInt64)
                    Next
                    For idxar As Integer = 0 To aryFin.Length - 1
                        iFin = CType((iFin * 256) + CType(aryFin(idxar), UInt64), UInt64)
                    Next

                Case Net.Sockets.AddressFamily.InterNetworkV6

                    ' Identical IPv6 addresses count as one address.
                    If startIp.ToString.Equals(endIp.ToString) Then
                        uiIPCount = 1
                        bRet = True
                        Return bRet
                    End If

                    Dim bIpv6OverError As Boolean = False
                    Dim ipStart() As Byte = New Byte(7) {}
                    Dim ipFin() As Byte = New Byte(7) {}

                    System.Array.Copy(arySta, 0, ipStart, 0, 8)
                    System.Array.Copy(aryFin, 0, ipFin, 0, 8)

                    '上位8バイト
                    For idxar As Integer = 0 To 7
                        If CType((iStart * 256) + CType(ipStart(idxar), UInt64), Decimal) > UInt64.MaxValue Then
                            bIpv6OverError = True
                            Exit For
                        End If
                        iStart = CType((iStart * 256) + CType(ipStart(idxar), UInt64), UInt64)
                    Next
                    For idxar As Integer = 0 To 7
                        If CType((iFin * 256) + CType(ipFin(idxar), UInt64), Decimal) > UInt64.MaxValue Then
                            bIpv6OverError = True
                            Exit For
                        End If
                        iFin = CType((iFin * 256) + CType(ipFin(idxar), UInt64), UInt64)
                    Next
                    If bIpv6OverError Then
                        uiIPCount = UInt64.MaxValue
                        bRet = True
                        Return bRet
                    End If
                    ' If the upper halves differ, the range is reported as the largest possible
                    ' count, which the callers refuse; an upper half below the start's overflows
                    ' and returns False through the Catch.
                    If (iFin - iStart) > 0 Then
                        uiIPCount = UInt64.MaxValue
                        bRet = True
                        Return bRet
                    End If

                    iStart = 0
                    iFin = 0

                    Dim ipStartL() As Byte = New Byte(7) {}
                    Dim ipFinL() As Byte = New Byte(7) {}

                    ' With equal upper halves only the lower 8 bytes decide the count, so ::1 to
                    ' ::10 gives 16.
                    System.Array.Copy(arySta, 8, ipStartL, 0, 8)
                    System.Array.Copy(aryFin, 8, ipFinL, 0, 8)

                    '下位8バイト
                    For idxar As Integer = 0 To 7
                        If CType((iStart * 256) + CType(ipStartL(idxar), UInt64), Decimal) > UInt64.MaxValue Then
                            bIpv6OverError = True
                            Exit For
                        End If
                        iStart = CType((iStart * 256) + CType(ipStartL(idxar), UInt64), UInt64)
                    Next
                    For idxar As Integer = 0 To 7
                        If CType((iFin * 256) + CType(ipFinL(idxar), UInt64), Decimal) > UInt64.MaxValue Then
                            bIpv6OverError = True
                            Exit For
                        End If
                        iFin = CType((iFin * 256) + CType(ipFinL(idxar), UInt64), UInt64)
                    Next
                    If bIpv6OverError Then
                        uiIPCount = UInt64.MaxValue
                        bRet = True
                        Return bRet
                    End If

                Case Else
                    ' ERROR
                    uiIPCount = 0
                    bRet = False
                    Exit Function
            End Select
            ' The addition is done in Decimal so end minus start plus one cannot overflow; a range
            ' covering every value of the lower half is reported as UInt64.MaxValue.
            If (CType(iFin - iStart, Decimal) + 1) < UInt64.MaxValue Then
                uiIPCount = CType(((iFin - iStart) + 1), UInt64)
            Else
                uiIPCount = UInt64.MaxValue
            End If

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            uiIPCount = 0
            bRet = False
            Exit Function
        End Try

        Return True
    End Function

#End Region

End Class
