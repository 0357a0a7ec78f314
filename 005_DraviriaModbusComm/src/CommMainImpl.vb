Option Explicit On

Imports Jigfdt.COMInterop
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Runtime.Serialization.Formatters.Binary
Imports Jigfdt.Fdt100
Imports Draviria.DeviceSchema
Imports Draviria.FdtChannelCollection

''' <summary>
''' The Modbus communication DTM: one FDT channel per protocol of its device type (Modbus RTU over
''' a serial port, Modbus TCP, Modbus over USB). Written from its callers in the channels, the
''' settings controls and DtmFunction, after the operator-link DTM of part 004.
''' </summary>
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

    Public Const ClassId As String = "0916e00c-bec6-4b5a-9b4e-6e95fde89a1f"
    Public Const InterfaceId As String = "c87d29b3-e35a-43f7-8338-f6f668d8d014"
    Public Const EventsId As String = "e63a9de1-8587-4646-87f8-a6aa99ba9fad"

    ''' <summary>Protocol ids (busCategory), lower case: ConnectRequest lower-cases only the incoming id.</summary>
    Public Shared ModbusSLUuid As String = "59629a40-285f-11db-a98b-0800200c9a66"
    Public Shared ModbusTCPUuid As String = "59629a41-285f-11db-a98b-0800200c9a66"
    Public Shared ModbusUSBUuid As String = "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2"
    ''' <summary>Protocol names; each is also the name of the parameter group of its channel.</summary>
    Public Shared ModbusSLName As String = "Modbus-RTU(Serial)"
    Public Shared ModbusTCPName As String = "Modbus-TCP"
    Public Shared ModbusUSBName As String = "Modbus-USB"
    ''' <summary>Channel tags, the last part of each channel path.</summary>
    Public Shared ChannelSLName As String = "Serial"
    Public Shared ChannelTCPName As String = "TCP"
    Public Shared ChannelUSBName As String = "USB"

    Public mbRequiresSave As Boolean

    Private mSchemaPath As String
    Private mIFdtContainer As IFdtContainer
    Private mSystemTag As String
    Private mDeviceName As String
    Private mProtocolList As IList(Of String) = New List(Of String)
    Private mDeviceType As Fdt_DtmDeviceType

    Private mParameter As DtmParameter
    Private mFunction As DtmFunction
    Private mThreadManager As AsyncronousProcessManager
    Private mDeviceStatus As String = "ok"
    Private mChannelList As ChannelCollection = New ChannelCollection
    Private mOnline As Boolean

#Region "Property"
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

    Friend ReadOnly Property DeviceName() As String
        Get
            Return mDeviceName
        End Get
    End Property

    Friend ReadOnly Property ProtocolList() As IList(Of String)
        Get
            Return mProtocolList
        End Get
    End Property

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

    Friend ReadOnly Property FunctionInfo() As DtmFunction
        Get
            Return mFunction
        End Get
    End Property

    Friend ReadOnly Property ThreadManager() As AsyncronousProcessManager
        Get
            Return mThreadManager
        End Get
    End Property

    Friend ReadOnly Property ChannelList() As ChannelCollection
        Get
            Return mChannelList
        End Get
    End Property

    ''' <summary>True while the channels are open (between SetCommunication and the release).</summary>
    Friend ReadOnly Property ChannelOpenStatus() As Boolean
        Get
            Return mOnline
        End Get
    End Property
#End Region

    Public Sub New()
        mThreadManager = New AsyncronousProcessManager(Me)
        mOnline = False
    End Sub

#Region "Settings controls closing"
    Private SlClosingHandler As New SerialParamSetting.ActiveXControlClosingDelegate(AddressOf ActiveXControlClosing)
    Private SlClosedHandler As New SerialParamSetting.ApplicationClosedDelegate(AddressOf ApplicationClosed)
    Private TcpClosingHandler As New TcpParamSetting.ActiveXControlClosingDelegate(AddressOf ActiveXControlClosing)
    Private TcpClosedHandler As New TcpParamSetting.ApplicationClosedDelegate(AddressOf ApplicationClosed)

    ''' <summary>Asks the frame to close the settings control of this DTM.</summary>
    Friend Sub ActiveXControlClosing(ByVal args As ApplicationEventArgs)
        If Me.Equals(args.IDtmPtr) Then
            DirectCast(mIFdtContainer, IFdtActiveX).CloseActiveXControlRequest(args.InvokeId)
        End If
    End Sub

    ''' <summary>Tells the frame that the settings control of this DTM has closed.</summary>
    Friend Sub ApplicationClosed(ByVal args As ApplicationEventArgs)
        If Me.Equals(args.IDtmPtr) Then
            DirectCast(mIFdtContainer, IDtmEvents).OnApplicationClosed(args.InvokeId)
        End If
    End Sub
#End Region

    Private Sub CreateChannels()
        For Each sProtocol As String In mProtocolList
            Select Case sProtocol.ToLowerInvariant()
                Case ModbusSLUuid
                    mChannelList.Add(New ChannelSerialImpl(Me))
                Case ModbusTCPUuid
                    mChannelList.Add(New ChannelTcpImpl(Me))
                Case ModbusUSBUuid
                    mChannelList.Add(New ChannelUsbImpl(Me))
                Case Else
                    SharedResource.TraceEvent(TraceEventType.Warning, 0, "Unknown protocol : " + sProtocol)
            End Select
        Next
    End Sub

    Private Sub CloseChannels()
        For Each thisChnl As IFdtChannel In mChannelList
            If Not CType(thisChnl, IChannel).Close() Then
                SharedResource.TraceEvent(TraceEventType.Warning, 0, "Channel to close is failed.")
            End If
        Next
    End Sub

#Region "IPersistStreamInit"
    Public Sub GetClassID(ByRef pClassID As System.Guid) Implements UCOMIPersistStreamInit.GetClassID
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::GetClassID")
        pClassID = Me.GetType.GUID
    End Sub

    Public Sub GetSizeMax(ByRef pcbSize As Long) Implements UCOMIPersistStreamInit.GetSizeMax
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::GetSizeMax")
        pcbSize = 0
    End Sub

    Public Sub InitNew() Implements UCOMIPersistStreamInit.InitNew
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::InitNew")
    End Sub

    Public Function IsDirty() As Integer Implements UCOMIPersistStreamInit.IsDirty
        If mbRequiresSave Then
            Return 0
        End If
        Return 1
    End Function

    ''' <summary>Reads the private data written by Save and rebuilds the channels.</summary>
    Public Sub Load(ByVal pStm As UCOMIStream) Implements UCOMIPersistStreamInit.Load
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::Load")
        If pStm Is Nothing Then Exit Sub
        Dim statstg As New System.Runtime.InteropServices.STATSTG
        pStm.Stat(statstg, 0)
        Dim cbSize As Integer = CType(statstg.cbSize, Integer)
        Dim pBuf(cbSize) As Byte
        Dim pcbRead As IntPtr
        pStm.Read(pBuf, cbSize, pcbRead)

        Dim strm As New MemoryStream(pBuf, 0, cbSize)
        Try
            Dim binFor As New BinaryFormatter()
            binFor.Binder = New DeserializationBinder()
            Dim table As Hashtable = CType(binFor.Deserialize(strm), Hashtable)
            For Each key As String In table.Keys
                Select Case key
                    Case "mDeviceName"
                        mDeviceName = DirectCast(table(key), String)
                    Case "mDeviceType"
                        mDeviceType = DirectCast(table(key), Fdt_DtmDeviceType)
                    Case "mProtocolList"
                        mProtocolList = DirectCast(table(key), IList(Of String))
                    Case "mParameter"
                        mParameter = DirectCast(table(key), DtmParameter)
                        mParameter.CommMain = Me
                    Case "mFunction"
                        mFunction = DirectCast(table(key), DtmFunction)
                        mFunction.CommMain = Me
                        mFunction.InitAfterPreload()
                End Select
            Next
            CreateChannels()
        Finally
            strm.Close()
        End Try
    End Sub

    ''' <summary>Writes the private data (version, device, protocols, parameters, functions).</summary>
    Public Sub Save(ByVal pStm As UCOMIStream, ByVal fClearDirty As Boolean) Implements UCOMIPersistStreamInit.Save
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IPersistStreamInit::Save")
        If pStm Is Nothing Then Exit Sub
        Dim truck As New MemoryStream()
        Try
            Dim table As New Hashtable()
            table.Add("mVersion", Assembly.GetExecutingAssembly().GetName().Version.ToString)
            table.Add("mDeviceName", mDeviceName)
            table.Add("mDeviceType", mDeviceType)
            table.Add("mProtocolList", mProtocolList)
            table.Add("mParameter", mParameter)
            table.Add("mFunction", mFunction)
            Dim ser As New BinaryFormatter()
            ser.Serialize(truck, table)

            Dim pBuf As Byte() = truck.ToArray()
            Dim pcbWritten As IntPtr
            pStm.Write(pBuf, pBuf.Length, pcbWritten)
            If fClearDirty Then
                mbRequiresSave = False
            End If
        Finally
            truck.Close()
        End Try
    End Sub
#End Region

#Region "IDtm"
    Public Function Config(ByVal userInfo As String) As Boolean Implements IDtm.Config
        Return True
    End Function

    Public Function Environment(ByVal systemTag As String, ByVal container As IFdtContainer) As Boolean Implements IDtm.Environment
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IDtm::Environment")
        mSystemTag = systemTag
        mIFdtContainer = container
        mSchemaPath = mIFdtContainer.GetXmlSchemaPath
        XdrSchemaXmlDocument.SchemaPath = mSchemaPath

        ' A DTM loaded from its private data already has its functions.
        If mFunction Is Nothing Then
            mFunction = New DtmFunction(Me)
            mFunction.Init()
        End If

        ' The settings controls call these shared delegates to have the frame close them.
        SerialParamSetting.ActiveXControlClosingHandler = CType([Delegate].Combine(SerialParamSetting.ActiveXControlClosingHandler, SlClosingHandler), SerialParamSetting.ActiveXControlClosingDelegate)
        SerialParamSetting.ApplicationClosedHandler = CType([Delegate].Combine(SerialParamSetting.ApplicationClosedHandler, SlClosedHandler), SerialParamSetting.ApplicationClosedDelegate)
        TcpParamSetting.ActiveXControlClosingHandler = CType([Delegate].Combine(TcpParamSetting.ActiveXControlClosingHandler, TcpClosingHandler), TcpParamSetting.ActiveXControlClosingDelegate)
        TcpParamSetting.ApplicationClosedHandler = CType([Delegate].Combine(TcpParamSetting.ApplicationClosedHandler, TcpClosedHandler), TcpParamSetting.ApplicationClosedDelegate)
        Return True
    End Function

    Public Function GetFunctions(ByVal operationState As String) As String Implements IDtm.GetFunctions
        Return mFunction.GetXmlDocument()
    End Function

    ''' <summary>Takes the device type from the init document, makes the parameters and one channel per protocol.</summary>
    Public Function InitNew1(ByVal deviceType As String) As Boolean Implements IDtm.InitNew
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IDtm::InitNew")
        Dim xmlObj As New DTMInitSchema()
        xmlObj.Deserialize(deviceType)
        If xmlObj.Items.DtmDeviceType.Length >= 1 Then
            mDeviceType = xmlObj.Items.DtmDeviceType(0)
            If mDeviceType.VersionInformation.Length >= 1 Then
                mDeviceName = mDeviceType.VersionInformation(0).name
            End If
            For Each busCategories As Fdt_BusCategories In mDeviceType.BusCategories
                For Each busCategory As Fdt_BusCategory In busCategories.BusCategory
                    mProtocolList.Add(busCategory.busCategory)
                Next
            Next
        End If

        mParameter = New DtmParameter()
        mParameter.CommMain = Me
        mParameter.Init()
        mParameter.SetDeviceType(mDeviceType)

        CreateChannels()
        Return True
    End Function

    Public Function InvokeFunctionRequest(ByVal invokeId As String, ByVal functionCall As String) As Boolean Implements IDtm.InvokeFunctionRequest
        Try
            Dim funcObj As New DTMFunctionCallSchema()
            funcObj.Deserialize(functionCall)
            If Not funcObj.Items(0).FDTFunctionCall(0).functionIdSpecified Then
                Return False
            End If
            Return mFunction.StartFunction(invokeId, funcObj.Items(0).FDTFunctionCall(0).functionId)
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            Return False
        End Try
    End Function

    Public Function PrepareToDelete() As Boolean Implements IDtm.PrepareToDelete
        mFunction.Dispose()
        CloseChannels()
        mChannelList.Clear()
        mOnline = False
        Return True
    End Function

    Public Function PrepareToRelease() As Boolean Implements IDtm.PrepareToRelease
        mThreadManager.CancelAll()
        CloseChannels()
        mChannelList.Clear()
        mOnline = False
        SerialParamSetting.ActiveXControlClosingHandler = CType([Delegate].Remove(SerialParamSetting.ActiveXControlClosingHandler, SlClosingHandler), SerialParamSetting.ActiveXControlClosingDelegate)
        SerialParamSetting.ApplicationClosedHandler = CType([Delegate].Remove(SerialParamSetting.ApplicationClosedHandler, SlClosedHandler), SerialParamSetting.ApplicationClosedDelegate)
        TcpParamSetting.ActiveXControlClosingHandler = CType([Delegate].Remove(TcpParamSetting.ActiveXControlClosingHandler, TcpClosingHandler), TcpParamSetting.ActiveXControlClosingDelegate)
        TcpParamSetting.ApplicationClosedHandler = CType([Delegate].Remove(TcpParamSetting.ApplicationClosedHandler, TcpClosedHandler), TcpParamSetting.ApplicationClosedDelegate)
        If TypeOf mIFdtContainer Is IDtmEvents Then
            DirectCast(mIFdtContainer, IDtmEvents).OnPreparedToRelease(mSystemTag)
        End If
        mSystemTag = ""
        mIFdtContainer = Nothing
        Return True
    End Function

    Public Function PrepareToReleaseCommunication() As Boolean Implements IDtm.PrepareToReleaseCommunication
        CloseChannels()
        mOnline = False
        If TypeOf mIFdtContainer Is IDtmEvents Then
            Dim containerObj As IDtmEvents = DirectCast(mIFdtContainer, IDtmEvents)
            containerObj.OnOnlineStateChanged(mSystemTag, False)
            containerObj.OnPreparedToReleaseCommunication(mSystemTag)
        End If
        Return True
    End Function

    Public Function PrivateDialogEnabled(ByVal enabled As Boolean) As Boolean Implements IDtm.PrivateDialogEnabled
        Return True
    End Function

    Public Function ReleaseCommunication() As Boolean Implements IDtm.ReleaseCommunication
        Return True
    End Function

    ''' <summary>Opens each channel and reports the DTM online when one opened.</summary>
    Public Function SetCommunication(ByVal communication As IFdtCommunication) As Boolean Implements IDtm.SetCommunication
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IDtm::SetCommunication")
        Dim rtn As Boolean = False
        For Each thisChnl As IFdtChannel In mChannelList
            If CType(thisChnl, IChannel).Open() Then
                rtn = True
            Else
                SharedResource.TraceEvent(TraceEventType.Warning, 0, "Channel to open is failed.")
            End If
        Next
        If rtn AndAlso TypeOf mIFdtContainer Is IDtmEvents Then
            DirectCast(mIFdtContainer, IDtmEvents).OnOnlineStateChanged(mSystemTag, True)
            mOnline = True
        End If
        Return rtn
    End Function

    Public Function SetLanguage(ByVal languageId As Integer) As Boolean Implements IDtm.SetLanguage
        Return True
    End Function
#End Region

#Region "IDtmActiveXInformation"
    Private Shared Function CalledFunctionId(ByVal functionCall As String) As Integer
        Dim funcObj As New DTMFunctionCallSchema()
        funcObj.Deserialize(functionCall)
        If Not funcObj.Items(0).FDTFunctionCall(0).functionIdSpecified Then
            Return -1
        End If
        Return funcObj.Items(0).FDTFunctionCall(0).functionId
    End Function

    ''' <summary>Function 1 is the serial settings control, 2 the TCP settings control.</summary>
    Public Function GetActiveXGuid(ByVal functionCall As String) As String Implements IDtmActiveXInformation.GetActiveXGuid
        Select Case CalledFunctionId(functionCall)
            Case 1
                Return SerialParamSetting.ClassId
            Case 2
                Return TcpParamSetting.ClassId
        End Select
        Return String.Empty
    End Function

    Public Function GetActiveXProgId(ByVal functionCall As String) As String Implements IDtmActiveXInformation.GetActiveXProgId
        Select Case CalledFunctionId(functionCall)
            Case 1
                Return GetType(SerialParamSetting).FullName
            Case 2
                Return GetType(TcpParamSetting).FullName
        End Select
        Return String.Empty
    End Function
#End Region

#Region "IDtmChannel"
    Public Function GetChannels() As IFdtChannelCollection Implements IDtmChannel.GetChannels
        Return mChannelList
    End Function
#End Region

#Region "Not supported services"
    Public Function GetDocumentation(ByVal functionCall As String) As String Implements IDtmDocumentation.GetDocumentation
        Throw New NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    Public Function Compare() As Boolean Implements IDtmDiagnosis.Compare
        Throw New NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    Public Function InitCompare(ByVal systemTag As String) As Boolean Implements IDtmDiagnosis.InitCompare
        Throw New NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    Public Function ReleaseCompare() As Boolean Implements IDtmDiagnosis.ReleaseCompare
        Throw New NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    Public Function Verify() As Boolean Implements IDtmDiagnosis.Verify
        Throw New NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    Public Function Compare1() As String Implements IDtmOnlineDiagnosis.Compare
        Throw New NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    Public Function GetItemList() As String Implements IDtmSingleInstanceDataAccess.GetItemList
        Throw New NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    Public Function Read(ByVal itemSelectionList As String) As String Implements IDtmSingleInstanceDataAccess.Read
        Throw New NotImplementedException(My.Resources.NoSupportServiceText)
    End Function

    Public Function Write(ByVal itemList As String) As String Implements IDtmSingleInstanceDataAccess.Write
        Throw New NotImplementedException(My.Resources.NoSupportServiceText)
    End Function
#End Region

#Region "IDtmInformation"
    ''' <summary>The information document the catalog reads: name, vendor, version, protocols.</summary>
    Public Function GetInformation() As String Implements IDtmInformation.GetInformation
        Dim xmlstr As String = DocTemplate.ReadXmlTextFile("ModbusInformation.xml")
        xmlstr = xmlstr.Replace("@version@", Assembly.GetExecutingAssembly().GetName().Version.ToString())
        Return xmlstr
    End Function
#End Region

#Region "IDtmOnlineDiagnosis"
    Public Function GetDeviceStatus() As String Implements IDtmOnlineDiagnosis.GetDeviceStatus
        Dim assoc(,) As String = {{"fdt", "FDTDataTypesSchema.xml"}, {"", "DTMDeviceStatusSchema.xml"}}
        Dim xmlDoc As New XdrXmlDocument(assoc, mSchemaPath)
        xmlDoc.LoadXmlDoc(DocTemplate.ReadXmlTextFile("ModbusDeviceStatus.xml"))
        xmlDoc.SetXmlAttrValue("//DtmDeviceStatus/@fdt:statusFlag", mDeviceStatus)
        Return CType(xmlDoc.XmlObject, MSXML2.IXMLDOMDocument2).xml
    End Function
#End Region

#Region "IDtmParameter"
    Public Function GetParameters(ByVal parameterPath As String) As String Implements IDtmParameter.GetParameters
        Return mParameter.GetXmlDocument().Replace("@DeviceType@", SharedResource.installPath)
    End Function

    ''' <summary>Stores the parameters under the frame's data set lock and asks the frame to save.</summary>
    Public Function SetParameters(ByVal parameterPath As String, ByVal FdtXmlDocument As String) As Boolean Implements IDtmParameter.SetParameters
        Dim rtn As Boolean = False
        If mIFdtContainer.LockDataSet(mSystemTag) Then
            Try
                If mParameter.SetParameter(parameterPath, FdtXmlDocument) Then
                    rtn = True
                    mbRequiresSave = True
                    mIFdtContainer.SaveRequest(mSystemTag)
                End If
            Finally
                mIFdtContainer.UnlockDataSet(mSystemTag)
            End Try
        Else
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "Warning: Now parameter is locked. SetParameters can not proceed.")
        End If
        Return rtn
    End Function
#End Region

#Region "IFdtEvents"
    Public Sub OnChildParameterChanged(ByVal systemTag As String) Implements IFdtEvents.OnChildParameterChanged
    End Sub

    Public Sub OnLockDataSet(ByVal systemTag As String, ByVal userName As String) Implements IFdtEvents.OnLockDataSet
    End Sub

    ''' <summary>A child's bus address may have changed: the channels read it again.</summary>
    Public Sub OnParameterChanged(ByVal systemTag As String, ByVal parameter As String) Implements IFdtEvents.OnParameterChanged
        For Each thisChnl As IFdtChannel In mChannelList
            CType(thisChnl, IChannel).ReadChildAddress(systemTag)
        Next
    End Sub

    Public Function OnUnlockDataSet(ByVal systemTag As String, ByVal userName As String) As Boolean Implements IFdtEvents.OnUnlockDataSet
        Return True
    End Function
#End Region

End Class
