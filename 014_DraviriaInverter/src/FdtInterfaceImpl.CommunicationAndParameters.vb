' Implements the host-facing side of an inverter DTM: it connects to the device, answers
' information and status queries, and relays parameter and function calls. SetCommunication picks
' a protocol that both the host and this DTM support, builds the main DtmCommunication channel and
' files it in mConnectingList under a fresh invoke id. The host's callbacks then move channels
' between mConnectingList, mOnlineList and mDisconnectingList, and report each change back through
' IDtmEvents. Parameter and diagnosis calls work through the shared mParameter object, and
' application calls work through mFunction.
Option Explicit On 

Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Jigfdt.Fdt100
Imports Jigfdt.COMInterop
Imports MSXML2
Imports Draviria.MotorProgrammingInfo
Imports Draviria.DeviceSchema
Imports Draviria.DtmCustomInterface
Imports Draviria.InvSafetyTransaction

<ComVisible(True)> _
Partial Public Class FdtInterfaceImpl
    Implements UCOMIPersistStreamInit, IDtm, IDtmApplication, IDtmActiveXInformation, IDtmInformation
    Implements IDtmOnlineDiagnosis, IDtmParameter, IFdtCommunicationEvents, IDtmSingleDeviceDataAccess, IFdtEvents, IDtmOnlineParameter
    Implements IDtmSingleInstanceDataAccess, IMotorProgrammingInfo, IUserTemplate, IInvSafetyTransaction


    ''' <summary>
    ''' This interface is called by FDT host.
    ''' </summary>
    Public Function SetCommunication(ByVal communication As IFdtCommunication) As Boolean Implements IDtm.SetCommunication

        ' Called by the host to hand over a communication object. A channel is opened on it only
        ' when a protocol matches, and the method returns True only when that channel is online
        ' after a fixed wait.
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::SetCommunication")

        ' If a connection is already pending or online, the new communication object is ignored
        ' and True is returned, so a second call never opens a second main channel.
        If mConnectingList.Count > 0 Or mOnlineList.Count > 0 Then

            Return True

        End If

        Dim result As Boolean = False

        Try

            Dim supportedProtocolIds As String()
            ' Each pair maps a namespace prefix to a schema file. The empty prefix is the default
            ' namespace, which lets the XPath below use "fdt:" against the host's protocol
            ' document.
            Dim protocolSchema As String(,) = {{"fdt", "FDTDataTypesSchema.xml"}, {"", "DTMProtocolsSchema.xml"}}

            Dim protocolDocument As String = communication.GetSupportedProtocols
            Dim temp As New XdrXmlDocument(protocolSchema, mSchemaPath)
            Dim Load As Boolean = temp.LoadXmlDoc(protocolDocument)
            If Not Load Then
                Throw New ArgumentException("It failed in loading DTMProtocolsSchema.xml file.")
            End If

            mProtocolId = String.Empty
            ' Gathers every busCategory id the host advertises. The first one that appears in
            ' mProtocolList wins.
            supportedProtocolIds = temp.GetAttributesValue("//fdt:BusCategory/@busCategory")

            For Each id As String In supportedProtocolIds
                ' The candidate is lowercased before the lookup, so mProtocolList has to hold
                ' lowercase ids. mProtocolId keeps the host's own casing.
                If mProtocolList.Contains(id.ToLowerInvariant) Then
                    mProtocolId = id
                    mProtocolIdFixed = True
                    Exit For

                End If
            Next

            ' No common protocol means no channel is built and the host gets False.
            If String.IsNullOrEmpty(mProtocolId) Then

                Return False

            End If

            Dim mainChannel As DtmCommunication = Nothing
            ' Both sides are uppercased, so the host's casing of the GUID does not matter. The
            ' four cases differ only in how Address is built.
            Select Case mProtocolId.ToUpperInvariant

                Case "45680831-E2ED-4f7e-AC84-67C093307127".ToUpperInvariant

                    mainChannel = New DtmCommunication(Me, communication, mProtocolId, Nothing)
                    mainChannel.SchemaPath = mSchemaPath
                    mainChannel.ConnectError = True
                    mainChannel.Tag = "Main"

                    mainChannel.EndianFlag = EndianFlag

                Case "59629a40-285f-11db-a98b-0800200c9a66".ToUpperInvariant

                    mainChannel = New DtmCommunication(Me, communication, mProtocolId, Nothing)
                    mainChannel.SchemaPath = mSchemaPath
                    mainChannel.ConnectError = True
                    mainChannel.Tag = "Main"
                    ' In this protocol the address is just the parameter set's SlaveAddress.
                    mainChannel.Address = mParameter.SlaveAddress
                    mainChannel.EndianFlag = EndianFlag

                Case "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2".ToUpperInvariant

                    mainChannel = New DtmCommunication(Me, communication, mProtocolId, Nothing)
                    mainChannel.SchemaPath = mSchemaPath
                    mainChannel.ConnectError = True
                    mainChannel.Tag = "Main"
                    ' The address is "slaveId/slaveAddress". For example, slaveId "A" and
                    ' slaveAddress 3 give "A/3".
                    mainChannel.Address = mParameter.UserDefinedBus.slaveId & "/" & mParameter.UserDefinedBus.slaveAddress.ToString
                    mainChannel.EndianFlag = EndianFlag

                Case "59629a41-285f-11db-a98b-0800200c9a66".ToUpperInvariant

                    mainChannel = New DtmCommunication(Me, communication, mProtocolId, Nothing)
                    mainChannel.SchemaPath = mSchemaPath
                    mainChannel.ConnectError = True
                    mainChannel.Tag = "Main"
                    ' The address is "tcpAddress/tcpPort/slaveAddress". For example, "hostA", port
                    ' 1000 and slave 3 give "hostA/1000/3".
                    mainChannel.Address = mParameter.UserDefinedBusTCP.tcpAddress & "/" & mParameter.UserDefinedBusTCP.tcpPort.ToString & "/" & mParameter.UserDefinedBusTCP.slaveAddress.ToString
                    mainChannel.EndianFlag = EndianFlag

                Case Else

                    ' For an unknown protocol mainChannel stays Nothing, the block below is
                    ' skipped and the method returns False.
                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, mProtocolId & ",this protocol is not support.")

            End Select

            If mainChannel IsNot Nothing Then

                ' The new GUID is the invoke id. It keys the channel in mConnectingList so that
                ' OnConnectResponse can find it when the host answers.
                Dim guid As Guid = Guid.NewGuid
                Dim invokeId As String = guid.ToString

                ' The DTM itself is passed to Connect as the event sink that receives the connect
                ' response.
                Dim tmp As IFdtCommunicationEvents = Me
                ' The channel is registered before Connect is called, so a response that arrives
                ' during or right after the call already finds it.
                SyncLock mConnectingList
                    mConnectingList.Add(invokeId, mainChannel)
                End SyncLock

                mainChannel.EndianFlag = EndianFlag
                ' A Connect that throws is taken as refused, so the Else below releases the channel.
                Dim returned As Boolean = False
                Try
                    returned = mainChannel.Connect(tmp, invokeId, SystemTag)
                Catch ex As Exception
                    SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
                End Try
                If returned Then

                    ' The wait always lasts the full three seconds; there is no early exit once
                    ' the channel is online. DoEvents keeps the message loop running, so host
                    ' callbacks can be handled while waiting.
                    Dim timeout As DateTime = DateTime.Now.AddSeconds(3)

                    While (DateTime.Now.CompareTo(timeout) < 0)

                        Application.DoEvents()

                    End While

                    ' Online is read only once, after the wait. A channel that is not online by
                    ' then is treated as a failed connection.
                    If mainChannel.Online Then

                        result = True

                    Else

                        ' On failure the channel leaves mConnectingList and is disposed, so a late
                        ' response for this invoke id is ignored.
                        SyncLock mConnectingList
                            mConnectingList.Remove(invokeId)
                        End SyncLock
                        mainChannel.Dispose()

                        Dim connectErrorMsg As String
                        ' Only the first protocol id adds a protocol-specific hint to the error
                        ' text. The others format the message with an empty argument.
                        If mProtocolId.ToUpperInvariant.Equals("45680831-E2ED-4f7e-AC84-67C093307127".ToUpperInvariant) Then
                            connectErrorMsg = String.Format(My.Resources.Strings.ConnectError, My.Resources.Strings.ConnectErrorInverterOperatorCommGuid)
                        Else
                            connectErrorMsg = String.Format(My.Resources.Strings.ConnectError, "")
                        End If
                        ' The message box is system modal, so the call blocks until the user
                        ' closes it.
                        Dim dialogResult As MsgBoxResult = _
                            MsgBox(connectErrorMsg, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)

                        result = False

                    End If

                Else

                    ' Connect returned False or threw. The channel is unregistered and released
                    ' with no message shown.
                    SyncLock mConnectingList
                        mConnectingList.Remove(invokeId)
                    End SyncLock
                    mainChannel.Dispose()

                End If

            End If

        Catch ex As Exception

            ' Any exception leaves result at its last value and is only traced; it does not reach
            ' the host.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)

        End Try

        Return result

    End Function

    ''' <summary>
    ''' This interface is called by FDT host.
    ''' </summary>
    Public Function SetLanguage(ByVal languageId As Integer) As Boolean Implements IDtm.SetLanguage

        ' Only the language already in use is accepted. Any other id returns False and nothing is
        ' switched.
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::SetLanguage languageId:" & languageId.ToString)

        Dim result As Boolean = False

        If languageId = Me.LanguageId Then

            result = True

        End If

        Return result

    End Function


    Public Function ExitApplication(ByVal invokeId As String) As Boolean Implements IDtmApplication.ExitApplication

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmApplication::ExitApplication")

        ' The function tied to this invoke id is stopped. The host always gets True.
        mFunction.StopFunction(invokeId)

        Return True

    End Function

    Public Function StartApplication(ByVal invokeId As String, ByVal functionCall As String, ByVal windowTitle As String) As Boolean Implements IDtmApplication.StartApplication

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmApplication::StartApplication")

        Dim result As Boolean = False

        Try

            Dim schema As New DTMFunctionCallSchema
            ' The host's function-call XML is parsed, and only the first FDTFunctionCall of the
            ' first item is read.
            schema.Deserialize(functionCall)

            ' A call without a function id is refused. A document with no items throws, which the
            ' catch turns into False.
            If Not schema.Items(0).FDTFunctionCall(0).functionIdSpecified Then

                Return False

            End If

            Dim id As Integer = schema.Items(0).FDTFunctionCall(0).functionId
            ' mFunction decides whether the given function id can be started.
            result = mFunction.StartFunction(invokeId, id)

        Catch ex As Exception

            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            result = False

        End Try

        Return result

    End Function

    Public Function GetInformation() As String Implements IDtmInformation.GetInformation

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmInformation::GetInformation")

        Dim Temp As String = ""
        Dim information As String = ""
        Dim DeviceTypetmplate As String = ""
        Dim Result As String
        Dim FileName As String = ""

        Dim InvBusCategory As String = ""
        Dim busTemp As String

        Dim Len As Integer
        Dim Index As Integer = 0
        Dim BusIndex As Integer = 0
        Dim AddBusCategory As Integer
        Dim s As String

        Dim Load As Boolean = False

        Try
            ' The settings are read again on every call. If reading fails, the host gets an empty
            ' string.
            SetIniCls = New SettingIniClass(Me)
            Load = SetIniCls.Read
            If Load = False Then
                Return ""
            End If

            ' The outer document template gets its product name and version from the running
            ' assembly's attributes.
            Temp = DocTemplate.ReadXmlTextFile("InverterDTMInformation.xml")

            Dim version As System.Version = Assembly.GetExecutingAssembly.GetName.Version

            Dim companyAttribute As AssemblyCompanyAttribute = CType(Attribute.GetCustomAttribute _
                (Assembly.GetExecutingAssembly, GetType(AssemblyCompanyAttribute)), _
                AssemblyCompanyAttribute)

            Dim productName As String = CType(Attribute.GetCustomAttribute _
                (Assembly.GetExecutingAssembly, GetType(AssemblyProductAttribute)), _
                AssemblyProductAttribute).Product
            Temp = Temp.Replace("@productname@", productName)
            Temp = Temp.Replace("@version@", version.ToString)

            DeviceTypetmplate = DocTemplate.ReadXmlTextFile("InverterDTMInformation_DeviceType.xml")
            DeviceTypetmplate = DeviceTypetmplate.Replace("@version@", version.ToString)
            ' Each device type's icon points to Inverter.ico under the install folder's Data
            ' directory.
            DeviceTypetmplate = DeviceTypetmplate.Replace("@icon@", SharedResource.installPath & "Data\Inverter.ico")

            InvBusCategory = DocTemplate.ReadXmlTextFile("InverterDTMInformation_BusCategorieTemp.xml")

            'XMLドキュメントを作成し、DeviceTypeを要素として挿入する。
            For Index = 0 To SetIniCls.INVCount - 1
                ' A device type is listed only when its model file "<FileName>.isf" exists in
                ' Data. Models without one are skipped.
                FileName = SetIniCls.GetDevFileName(SetIniCls.SetInvInfo(Index).INVType)  '機種ファイル名を取得する。
                Result = SharedResource.installPath & "Data\" & FileName & ".isf"
                If File.Exists(Result) = True Then
                    information = DeviceTypetmplate.Replace("@id@", SetIniCls.SetInvInfo(Index).deviceTypeID)
                    ' An empty subDeviceType falls back to the inverter type name.
                    If SetIniCls.SetInvInfo(Index).subDeviceType <> "" Then
                        information = information.Replace("@sub@", SetIniCls.SetInvInfo(Index).subDeviceType)
                    Else
                        information = information.Replace("@sub@", SetIniCls.SetInvInfo(Index).INVType)
                    End If

                    information = information.Replace("@information@", SetIniCls.SetInvInfo(Index).Description)
                    information = information.Replace("@name@", SetIniCls.SetInvInfo(Index).INVType)

                    information = information.Replace("%name%", FileName)

                    'Busカテゴリーの挿入位置を検索する。
                    Len = CInt(information.LastIndexOf("</fdt:BusCategories>"))
                    ' If the tag is missing, LastIndexOf gives -1 and Substring throws. The error
                    ' reaches the catch below.
                    s = ""
                    ' One bus category block is built for each id of this inverter. All of them
                    ' are joined in s and inserted together.
                    For BusIndex = 0 To SetIniCls.SetInvInfo(Index).busCategoryIDs.Length() - 1
                        busTemp = InvBusCategory
                        ' Bus category ids are 1-based. For example, id "2" selects
                        ' busCategorys(1). An id of 0, or one larger than the list, throws, and
                        ' the catch below reports it.
                        AddBusCategory = CInt(SetIniCls.SetInvInfo(Index).busCategoryIDs(BusIndex).ToString)
                        busTemp = busTemp.Replace("@systemTag@", SetIniCls.busCategorys(AddBusCategory - 1).Tag)
                        busTemp = busTemp.Replace("@name@", SetIniCls.busCategorys(AddBusCategory - 1).Name)
                        s = s & busTemp
                    Next

                    'Busカテゴリーを挿入する。
                    information = information.Substring(0, Len) & s & _
                            information.Substring(CInt(Len), information.Length - Len)

                    'DeviceTypeの挿入箇所を算出
                    Len = CInt(Temp.LastIndexOf("</DtmDeviceTypes>"))
                    ' Each device type is inserted just before the last "</DtmDeviceTypes>". For
                    ' example, with Len = 40, characters 0–39 stay, then the new device type, then
                    ' the closing tag. Device types therefore keep the order of the INI file.
                    Temp = Temp.Substring(0, Len) & information & _
                            Temp.Substring(CInt(Len), Temp.Length - Len)
                End If
            Next
            Result = Temp

        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            ' The original error goes to the trace. The host only sees a generic
            ' ArgumentException.
            Throw New ArgumentException("It failed in making InverterDTMInformation.xml file.")
        End Try

        Return Result

    End Function

    Public Function Compare() As String Implements IDtmOnlineDiagnosis.Compare

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmOnlineDiagnosis::Compare")

        Dim result As String = ""

        ' The comparison is done entirely by mParameter.CompareWithDevice, and its text is passed
        ' on unchanged.
        result = mParameter.CompareWithDevice

        Return result

    End Function

    Public Function GetDeviceStatus() As String Implements IDtmOnlineDiagnosis.GetDeviceStatus

        Try
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmOnlineDiagnosis::GetDeviceStatus")

            Dim schema As String(,) = {{"fdt", "FDTDataTypesSchema.xml"}, {"", "DTMDeviceStatusSchema.xml"}}

            Dim deviceStatus As String = DocTemplate.ReadXmlTextFile("InverterDeviceStatus.xml")

            Dim temp As New XdrXmlDocument(schema, mSchemaPath)
            Dim Load As Boolean = temp.LoadXmlDoc(deviceStatus)
            If Not Load Then
                Throw New ArgumentException("It failed in Loading InverterDeviceStatus.xml file.")
            End If
            ' The status starts as "ok" and is stored in mDeviceStatus. With no online channels it
            ' stays "ok".
            mDeviceStatus = "ok"

            For Each ch As DtmCommunication In Me.OnlineList.Values
                ' Only channels tagged "Main" count. An alarm gives "error" and ends the scan,
                ' while a connection error on its own gives only "warning".
                If ch.Tag = "Main" Then

                    If Me.DeviceAlarm Then

                        mDeviceStatus = "error"
                        Exit For

                    Else

                        If ch.ConnectError Then

                            mDeviceStatus = "warning"

                        End If

                    End If

                End If
            Next

            ' The chosen flag is written into the template, and the whole document goes back as
            ' XML text.
            temp.SetXmlAttrValue("//DtmDeviceStatus/@fdt:statusFlag", mDeviceStatus)
            Dim result As String = (CType(temp.XmlObject, IXMLDOMDocument2)).xml

            Return result

        Catch ex As Exception

            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            Throw New ArgumentException("It failed in making InverterDeviceStatus.xml file.")

        End Try

    End Function

    Public Function CancelAction(ByVal invokeId As String) As Boolean Implements IDtmOnlineParameter.CancelAction

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmOnlineParameter::CancelAction")

        Dim result As Boolean = True


        ' When another device holds the connection, cancelling means stopping its parameter
        ' upload, and its result is returned.
        If mProtectedConnection Then
            result = mConnectedOtherDevice.StopUploadParameter
            Return result
        End If

        ' Otherwise cancellation only sets a flag on mParameter. True is returned at once, without
        ' waiting for any running transfer to stop.
        mParameter.CancelRequest = True

        Return result

    End Function

    Public Function GetParameters(ByVal parameterPath As String) As String Implements IDtmParameter.GetParameters

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmParameter::GetParameters")

        Dim ImagePath As String

        ' Only the file name of the first device icon is kept, and it is re-rooted under the
        ' install folder's Data directory. The parameter set must have at least one icon.
        ImagePath = System.IO.Path.GetFileName(mParameter.DeviceTypeInfo.DeviceIcon(0).path)
        mParameter.DeviceTypeInfo.DeviceIcon(0).path = SharedResource.installPath & "\\Data\\" & ImagePath

        ' The value list is refreshed before the parameter set is turned into the XML returned to
        ' the host.
        mParameter.ChangeValueList(mParameter)

        Dim result As String = mParameter.GetXmlDocument

        Return result

    End Function

    Public Function SetParameters(ByVal parameterPath As String, ByVal FdtXmlDocument As String) As Boolean Implements IDtmParameter.SetParameters

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmParameter::SetParameters")

        Dim result As Boolean = False

        Try

            ' Changes are applied only while the host's data-set lock is held. If the lock is
            ' refused, a warning is traced and False is returned.
            Dim dataSetLocked As Boolean = mIFdtContainer.LockDataSet(mSystemTag)
            If dataSetLocked Then

                Try
                    ' The new values are applied while the lock is held; if this throws, the
                    ' Finally below still runs.
                    Dim parameterSet As Boolean = mParameter.SetParameter(parameterPath, FdtXmlDocument)

                    If parameterSet Then

                        result = True

                        ' Only a successful set marks the DTM as needing a save.
                        RequiresSave = True

                    End If

                Finally
                    ' The unlock is in Finally, so the lock is released even if SetParameter
                    ' throws.
                    dataSetLocked = mIFdtContainer.UnlockDataSet(mSystemTag)
                End Try

            Else
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Now parameter is locked. SetParameters can not proceed.")
            End If

        Catch ex As Exception

            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & vbLf & ex.StackTrace)
            result = False

        End Try

        Return result

    End Function

    Public Sub OnAbort(ByVal communicationReference As String) Implements IFdtCommunicationEvents.OnAbort

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IFdtCommunicationEvents::OnAbort")

        ' A known channel is marked offline. The release preparation below runs even for an
        ' unknown reference.
        If mOnlineList.ContainsKey(communicationReference) Then

            Dim channel As DtmCommunication = mOnlineList.Item(communicationReference)
            channel.Online = False

        End If

        PrepareToReleaseCommunication()

    End Sub

    Public Sub OnConnectResponse(ByVal invokeId As String, ByVal response As String) Implements IFdtCommunicationEvents.OnConnectResponse

        Try
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IFdtCommunicationEvents::OnConnectResponse")
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, response)

            ' Responses with an invoke id not in mConnectingList are ignored. This includes
            ' responses to channels SetCommunication has already given up on.
            If mConnectingList.ContainsKey(invokeId) Then

                Dim result As CommunicationResult = Nothing
                Dim channel As DtmCommunication = mConnectingList.Item(invokeId)

                Dim success As Boolean = channel.DecodeConnectResponce(response, result)
                If success Then

                    ' An online channel is keyed by the host's communication reference, not by the
                    ' invoke id. Later abort and disconnect calls use that reference.
                    Dim ref As String = channel.CommunicationReference
                    SyncLock mOnlineList
                        mOnlineList.Add(ref, channel)
                    End SyncLock
                    ' The online functions (run status, EEPROM, reset ...) are offered now: the frame re-reads them.
                    mFunction.NotifyChanged()

                End If

                ' The channel leaves mConnectingList whether the connection succeeded or not.
                SyncLock mConnectingList
                    mConnectingList.Remove(invokeId)
                End SyncLock

                'The communication was established or not 
                If TypeOf mIFdtContainer Is IDtmEvents Then
                    Dim t As IDtmEvents = CType(mIFdtContainer, IDtmEvents)

                    SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "call OnOnlineStateChanged()")
                    ' The host learns the new online state only if its container implements
                    ' IDtmEvents. The local Connected or Disconnected event is raised inside the
                    ' same check.
                    t.OnOnlineStateChanged(mSystemTag, success)

                    Dim ev As LocalEventArgs = Nothing
                    If success Then
                        ev = New LocalEventArgs(LocalEventArgs.EventNames.Connected)
                    Else
                        ev = New LocalEventArgs(LocalEventArgs.EventNames.Disconnected)
                    End If
                    OnMyStateChanged(ev)
                End If

            End If

        Catch ex As Exception

            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & vbLf & ex.StackTrace)
            Throw New ArgumentException("It failed in making InverterUserMessage.xml file.")

        End Try

    End Sub

    Public Sub OnDisconnectResponse(ByVal invokeId As String, ByVal response As String) Implements IFdtCommunicationEvents.onDisconnectResponse

        Try
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IFdtCommunicationEvents::OnDisconnectResponse")
            SharedResource.trace.TraceEvent(TraceEventType.Verbose, 0, response)

            If mDisconnectingList.ContainsKey(invokeId) Then

                Dim result As CommunicationResult = Nothing
                Dim channel As DtmCommunication = mDisconnectingList.Item(invokeId)

                ' The decode result controls whether the channel is taken out of mOnlineList and
                ' disposed, and which state is reported to the host below.
                Dim success As Boolean = channel.DecodeDisconnectResponce(response, result)
                If Not success Then

                    Dim ref As String = channel.CommunicationReference
                    SyncLock mOnlineList
                        mOnlineList.Remove(ref)
                    End SyncLock

                    channel.Dispose()
                    mFunction.NotifyChanged()

                End If

                ' The pending disconnect entry is removed whatever the decode result was.
                SyncLock mDisconnectingList
                    mDisconnectingList.Remove(invokeId)
                End SyncLock

                NotifyIfEntry("OnDisconnectResponse")

                If TypeOf mIFdtContainer Is IDtmEvents Then
                    Dim t As IDtmEvents = CType(mIFdtContainer, IDtmEvents)

                    SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "call OnOnlineStateChanged()")
                    t.OnOnlineStateChanged(mSystemTag, success)

                    Dim ev As LocalEventArgs = Nothing
                    If success Then
                        ev = New LocalEventArgs(LocalEventArgs.EventNames.Connected)
                    Else
                        ev = New LocalEventArgs(LocalEventArgs.EventNames.Disconnected)
                    End If
                    OnMyStateChanged(ev)

                End If

                ' A user message is shown only when the decoded result exists, reports no success,
                ' and the container can show dialogs. The dialog's answer is not used.
                If Not result Is Nothing AndAlso Not result.Success AndAlso TypeOf mIFdtContainer Is IFdtDialog Then

                    Dim t As IFdtDialog = CType(mIFdtContainer, IFdtDialog)
                    Dim msg As String = DocTemplate.ReadXmlTextFile("InverterUserMessage.xml")
                    Dim confirm As String = t.UserDialog(mSystemTag, msg)

                End If

            End If

        Catch ex As Exception

            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & vbLf & ex.StackTrace)
            Throw New ArgumentException("It failed in making InverterUserMessage.xml file.")

        End Try

    End Sub

    Public Sub OnTransactionResponse(ByVal invokeId As String, ByVal response As String) Implements IFdtCommunicationEvents.OnTransactionResponse

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IFdtCommunicationEvents::OnTransactionResponse")

        ' The response goes to every online channel that is waiting on this invoke id. If none
        ' matches, it is dropped.
        For Each ch As DtmCommunication In mOnlineList.Values

            If ch.TransmittingInvokeId = invokeId Then

                ch.DecodeTransactionResponce(invokeId, response)

            End If
        Next

    End Sub

    Public Function CancelRequest(ByVal invokeId As String) As Boolean Implements IDtmSingleDeviceDataAccess.CancelRequest

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleDeviceDataAccess::CancelRequest")

        ' The thread manager handles the cancel, and the host always gets True.
        mThreadManager.Cancel(invokeId)

        Return True

    End Function

    Public Sub ItemListRequest(ByVal invokeId As String) Implements IDtmSingleDeviceDataAccess.ItemListRequest

        Try

            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleDeviceDataAccess::ItemListRequest")

            ' The item list is built from the online parameter description and returned through a
            ' callback, using the same invoke id.
            Dim result As String = OnlineParameter.OnlineParameterInfo.SerializeXdr

            ' If the container does not implement the events interface, the list is built but
            ' never delivered.
            If TypeOf mIFdtContainer Is IDtmSingleDeviceDataAccessEvents Then

                Dim s As IDtmSingleDeviceDataAccessEvents = CType(mIFdtContainer, IDtmSingleDeviceDataAccessEvents)
                s.OnItemListResponse(invokeId, result)

            End If

        Catch ex As Exception

            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & vbLf & ex.StackTrace)
            Throw New ArgumentException("It failed in making InverterItemListInfo.xml file.")

        End Try

    End Sub

    Public Sub OnChildParameterChanged(ByVal systemTag As String) Implements IFdtEvents.OnChildParameterChanged

        ' The notification is only traced; nothing in this DTM reacts to it.
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleDeviceDataAccess::OnChildParameterChanged")

    End Sub

End Class
