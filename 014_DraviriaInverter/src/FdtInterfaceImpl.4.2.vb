' Connects this DTM to the communication object supplied by the frame, and answers the frame's
' calls for information, parameters, diagnosis, applications and data access for an inverter
' device. SetCommunication picks a supported protocol, builds a DtmCommunication manager, files it
' in mConnectingList under a fresh invoke id and calls Connect. OnConnectResponse later moves that
' manager into mOnlineList, keyed by its communication reference, and OnDisconnectResponse,
' OnAbort and OnTransactionResponse look managers up there. Frame callbacks share both lists, so
' additions and removals are made under SyncLock on the list itself. Most results are XML strings
' built from template files by placeholder substitution, and failures are traced before being
' turned into False or an ArgumentException.
Option Strict On
Option Explicit On

Imports Jigfdt.COMInterop
Imports Jigfdt.Fdt100
Imports Draviria.MotorProgrammingInfo 'Acquire device information
Imports System.Configuration.Assemblies
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.ComponentModel

<ComClass("2BCF4FD5-FB7A-4fda-8552-724D1E958ECA", "1170E5B7-0504-46d2-A4F1-EA7503D61F8C", "ECE09D99-A6E9-43a6-B2D6-F3D818EA946D")> _
Partial Public Class FdtInterfaceImpl
	Inherits UCOMIPersistStreamInit
	Implements IDtm
	Implements IFdtEvents    'childParameterChanged
	Implements IFdtCommunicationEvents
	Implements IDtmOnlineDiagnosis
	Implements IDtmInformation
	Implements IDtmApplication
	Implements IDtmActiveXInformation

	Implements IDtmParameter
	Implements IDtmOnlineParameter
	Implements IDtmSingleInstanceDataAccess
	Implements IDtmSingleDeviceDataAccess
	Implements Draviria.DtmCustomInterface.IUserTemplate

	Implements IMotorProgrammingInfo

#Region "Implements DTM interface."

#Region "IDtm interface implementation"

	''' <exclude />
	Public Function SetCommunication(ByVal communication As IFdtCommunication) As Boolean _
	   Implements IDtm.SetCommunication
		trace.TraceEvent(TraceEventType.Information, 0, "IDtm::SetCommunication")

		' Any pending or established connection turns this call into a no-op that reports success,
		' so a second SetCommunication never creates a parallel manager.
		If mConnectingList.Count > 0 Or mOnlineList.Count > 0 Then
			Return True
		End If

		Dim stateMode As Boolean
		' stateMode starts False, so every early exit and every caught exception reports a refused
		' connection.
		stateMode = False

		Try
			Dim ids() As String

			'Get supported communication protocol
			'Note: You have to modify the Parameter according to the product.
			Dim mgr As DtmCommunication
			Dim prtcls As String
			Dim protocolsschema As String = "DTMProtocolsSchema.xml"
			Dim idc As XdrXmlDocument
			Dim chkret As Boolean
			Dim nmspc(,) As String = {
			{"fdt", "FDTDataTypesSchema.xml"},
			{"", "DTMProtocolsSchema.xml"}
			}
			' The frame's protocol list is loaded against the schema pair above. A document that
			' fails to load raises an exception, which the outer Catch turns into a False result.
			prtcls = communication.GetSupportedProtocols()
			idc = New XdrXmlDocument(nmspc, mSchemaPath)
			chkret = idc.LoadXmlDoc(prtcls)
			If (False = chkret) Then
				Throw New ArgumentException("It failed in loading " & protocolsschema & " file.")
			End If

			mProtocolId = String.Empty
			' Takes the first bus category whose id is in mProtocolList. The lookup lowercases the
			' id, so mProtocolList must hold lowercase entries. If nothing matches, mProtocolId
			' stays empty and the method returns False.
			ids = idc.GetAttributesValue("//fdt:BusCategory/@busCategory")
			' check busType id
			For Each id As String In ids
				If mProtocolList.Contains(id.ToLowerInvariant()) Then
					mProtocolId = id
					mProtocolIdFixed = True
					Exit For
				End If
			Next
			If (True = String.IsNullOrEmpty(mProtocolId)) Then
				Return False
			End If

			mgr = Nothing

			' Both sides are uppercased, so the GUID match ignores case. A protocol outside the
			' three cases only logs a warning, leaves mgr Nothing and yields False.
			Select Case mProtocolId.ToUpperInvariant
				Case "45680831-E2ED-4f7e-AC84-67C093307127".ToUpperInvariant
					mgr = New DtmCommunication(Me, communication, mProtocolId, Nothing)
					mgr.SchemaPath = mSchemaPath
					mgr.ConnectError = True
					mgr.Tag = "Main"
					mgr.EndianFlag = EndianFlag

				Case "59629a40-285f-11db-a98b-0800200c9a66".ToUpperInvariant
					' Parameter data is rebuilt and change notifications are sent before the
					' manager is created, because the address below is read from the refreshed
					' mParameter.
					Call InvInfoCls.InitModbus(mDeviceName)
					Call InvInfoCls.CreateHierarchy()
					Call InvInfoCls.ChangeValueAllParameter(False, False, False)
					Call mParameter.ChangeValueList(mParameter)

					Call mParameter.AllParameterStatusSet
					Call mParameter.NotifyChanged()

					Call mOnlineParameter.InitData
					Call mOnlineParameter.NotifyChanged()

					mgr = New DtmCommunication(Me, communication, mProtocolId, Nothing)
					mgr.SchemaPath = mSchemaPath
					mgr.ConnectError = True
					mgr.Tag = "Main"
					mgr.Address = CStr(mParameter.SlaveAddress)
					mgr.EndianFlag = EndianFlag

				Case "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2".ToUpperInvariant
					Call InvInfoCls.InitModbus(mDeviceName)
					Call InvInfoCls.CreateHierarchy()
					Call InvInfoCls.ChangeValueAllParameter(False, False, False)
					Call mParameter.ChangeValueList(mParameter)

					Call mParameter.AllParameterStatusSet
					Call mParameter.NotifyChanged()

					Call mOnlineParameter.InitData
					Call mOnlineParameter.NotifyChanged()

					mgr = New DtmCommunication(Me, communication, mProtocolId, Nothing)
					mgr.SchemaPath = mSchemaPath
					mgr.ConnectError = True
					mgr.Tag = "Main"
					' The address joins the slave id and the slave address with a slash; for
					' example, slaveId "3" and slaveAddress 10 give "3/10".
					mgr.Address = [String].Concat(mParameter.UserDefinedBus.slaveId, "/", mParameter.UserDefinedBus.slaveAddress.ToString())
					mgr.EndianFlag = EndianFlag

				Case Else
					trace.TraceEvent(TraceEventType.Warning, 0, mProtocolId & ",this protocol is not support.")
			End Select

			If Not mgr Is Nothing Then
				' A new GUID string serves as the invoke id, which lets OnConnectResponse find
				' this manager in mConnectingList when the asynchronous answer arrives.
				Dim myUuid As System.Guid = System.Guid.NewGuid()
				Dim dtmType As IFdtCommunicationEvents = Me
				Dim invokeId As String = myUuid.ToString
				SyncLock mConnectingList
					mConnectingList.Add(invokeId, mgr)
				End SyncLock
				mgr.EndianFlag = EndianFlag
				' A Connect that throws is taken as refused, so the Else below releases the connection.
				Try
					chkret = mgr.Connect(dtmType, invokeId, SystemTag)
				Catch ex As System.Exception
					trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
					chkret = False
				End Try
				If (True = chkret) Then
					' Waits three seconds while pumping the message loop, so the connect response
					' can be delivered during the wait. Online is then read to decide between
					' success and the error dialog.
					Dim dt As DateTime = DateTime.Now.AddSeconds(3)
					While (DateTime.Now.CompareTo(dt)) < 0
						Application.DoEvents()
					End While

					' On timeout the manager is removed from mConnectingList before disposal, so a
					' late OnConnectResponse with this invoke id finds no entry and returns early.
					If (False = mgr.Online) Then
						SyncLock mConnectingList
							mConnectingList.Remove(invokeId)
						End SyncLock
						mgr.Dispose()
						Dim ermsg As String
						' Only the first protocol adds an extra resource text to the connect
						' error; the others format the message with an empty argument.
						If mProtocolId.ToUpperInvariant.Equals("45680831-E2ED-4f7e-AC84-67C093307127".ToUpperInvariant) Then
							ermsg = String.Format(My.Resources.Strings.ConnectError, My.Resources.Strings.ConnectErrorInverterOperatorCommGuid)
						Else
							ermsg = String.Format(My.Resources.Strings.ConnectError, "")
						End If
						Dim res As MsgBoxResult
						res = MsgBox(ermsg, MsgBoxStyle.Critical Or MsgBoxStyle.SystemModal)
						stateMode = False
					Else
						stateMode = True
					End If
				Else
					SyncLock mConnectingList
						mConnectingList.Remove(invokeId)
					End SyncLock
					mgr.Dispose()
				End If
			End If
		Catch ex As System.Exception
			trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
		End Try
		Return stateMode
	End Function


	#End Region


#Region "IDtmCustomTemplate interface implementation"

	''' <exclude />
	Function SetLanguage(ByVal languageId As Integer) As Boolean _
	   Implements IDtm.SetLanguage
		trace.TraceEvent(TraceEventType.Information, 0, "IDtm::SetLanguage languageId:" & languageId.ToString())
		Dim isProcessed As Boolean
		isProcessed = False
		' Only the language already held in LanguageId is accepted. The id is never stored, so any
		' other value returns False and changes nothing.
		If languageId = Me.LanguageId Then
			isProcessed = True
		End If
		Return isProcessed
	End Function

#End Region

       ''' <exclude />
	Function ExitApplication(ByVal invokeId As String) As Boolean _
	  Implements IDtmApplication.ExitApplication
		trace.TraceEvent(TraceEventType.Information, 0, "IDtmApplication::ExitApplication")
		' Stops whatever function runs under this invoke id and reports True unconditionally.
		Call mFunction.StopFunction(invokeId)
		Return True    ' All windows are closed
	End Function

       ''' <exclude />
	Function StartApplication(ByVal invokeId As String, ByVal functionCall As String, ByVal windowTitle As String) As Boolean _
	  Implements IDtmApplication.StartApplication
		trace.TraceEvent(TraceEventType.Information, 0, "IDtmApplication::StartApplication")

		Dim result As Boolean = False
		Dim funcSchema As DeviceSchema.DTMFunctionCallSchema
		Dim fid As Integer

		Try
			'Deserialize
			funcSchema = New DeviceSchema.DTMFunctionCallSchema
			funcSchema.Deserialize(functionCall)

			' Only the first function call of the first item is read. A call without a function id
			' returns False, and an empty Items or FDTFunctionCall array throws and is caught,
			' which also gives False.
			If funcSchema.Items(0).FDTFunctionCall(0).functionIdSpecified = False Then
				Return False
			End If
			fid = funcSchema.Items(0).FDTFunctionCall(0).functionId
			result = mFunction.StartFunction(invokeId, fid)
		Catch ex As System.Exception
			trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
			result = False
		End Try

		Return result
	End Function

       ''' <exclude />
	Function GetInformation() As String _
	  Implements IDtmInformation.GetInformation
           trace.TraceEvent(TraceEventType.Information, 0, "IDtmInformation::GetInformation")
		Dim DtmInfoXmlPath As String
		Dim DevInfoXmlPath As String
		Dim DeviceTypeXmlPath As String
		Dim BusCategorieinfoXmlPath As String
		Dim iniret As Boolean = False
		Dim FileString As String = ""
		Dim FileStringtemp As String = ""
		Dim FileStringtemp2 As String = ""
		Dim FileStringtemp3 As String = ""
		Dim BusCatetemp As String = ""
		Dim BusCatetemp2 As String
		Dim busCateIndex As Integer
		Dim devfilename As String = ""
		Dim loopc As Integer
		Dim loopd As Integer
		Dim busc As Integer
		Dim snpbCategories As Integer

		Try
			' A fresh settings reader is created on every call. If Read fails, the empty
			' FileString is returned without any template being read.
			SetIniCls = New SettingIniClass(Me)
			iniret = SetIniCls.Read()
			If iniret = True Then
				DtmInfoXmlPath = "InverterDTMInformation.xml"
				DeviceTypeXmlPath = "InverterDTMInformation_DeviceType.xml"
				BusCategorieinfoXmlPath = "InverterDTMInformation_BusCategorieTemp.xml"

				' Read DtmInformation.xml file
				FileString = DocTemplate.ReadXmlTextFile(DtmInfoXmlPath)
				' Replace @productname@ to productname
				Dim attr1 As AssemblyCompanyAttribute = TryCast(Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly(), GetType(AssemblyCompanyAttribute)), AssemblyCompanyAttribute)
				Dim attr2 As AssemblyProductAttribute = TryCast(Attribute.GetCustomAttribute(Assembly.GetExecutingAssembly(), GetType(AssemblyProductAttribute)), AssemblyProductAttribute)
				' The product name and the assembly version are substituted into the main
				' template; the device-type template receives only the version.
				FileString = FileString.Replace("@productname@", attr2.Product)
				' Replace @version@ to version of this assembly
				FileString = FileString.Replace("@version@", Assembly.GetExecutingAssembly().GetName().Version.ToString())

				FileStringtemp = DocTemplate.ReadXmlTextFile(DeviceTypeXmlPath)
				FileStringtemp = FileStringtemp.Replace("@version@", Assembly.GetExecutingAssembly().GetName().Version.ToString())

				BusCatetemp = DocTemplate.ReadXmlTextFile(BusCategorieinfoXmlPath)

				' Builds one device-type fragment per configured inverter, skipping types whose
				' .isf file does not exist in the Data folder under the install path.
				For loopc = 0 To MyBase.SetIniCls.INVCount - 1

					devfilename = MyBase.SetIniCls.GetDevFileName(MyBase.SetIniCls.SetInvInfo(loopc).INVType)
					DevInfoXmlPath = SharedResource.installPath & "Data\" & devfilename & ".isf"

					If System.IO.File.Exists(DevInfoXmlPath) = True Then

						FileStringtemp2 = FileStringtemp.Replace("@id@", MyBase.SetIniCls.SetInvInfo(loopc).deviceTypeID)
						' An empty subDeviceType falls back to the inverter type name, so @sub@
						' receives INVType instead.
						If MyBase.SetIniCls.SetInvInfo(loopc).subDeviceType <> "" Then
							FileStringtemp2 = FileStringtemp2.Replace("@sub@", MyBase.SetIniCls.SetInvInfo(loopc).subDeviceType)
						Else
							FileStringtemp2 = FileStringtemp2.Replace("@sub@", MyBase.SetIniCls.SetInvInfo(loopc).INVType)
						End If

						FileStringtemp2 = FileStringtemp2.Replace("@information@", MyBase.SetIniCls.SetInvInfo(loopc).Description)
						FileStringtemp2 = FileStringtemp2.Replace("@name@", MyBase.SetIniCls.SetInvInfo(loopc).INVType)
						FileStringtemp2 = FileStringtemp2.Replace("%name%", devfilename)

						' If the marker is absent, LastIndexOf gives -1 and Substring throws;
						' the caller then gets the ArgumentException below.
						snpbCategories = CType(FileStringtemp2.LastIndexOf("</fdt:BusCategories>"), Integer)
						FileStringtemp3 = ""
						' Bus category ids are one-based: an id of 2 selects busCategorys(1),
						' whose Tag and Name fill one copy of the bus-category template. The
						' copies are concatenated in id order.
						For loopd = 0 To MyBase.SetIniCls.SetInvInfo(loopc).busCategoryIDs.Length - 1
							BusCatetemp2 = BusCatetemp
							busCateIndex = CType(MyBase.SetIniCls.SetInvInfo(loopc).busCategoryIDs(loopd).ToString, Integer)
							BusCatetemp2 = BusCatetemp2.Replace("@systemTag@", CType(MyBase.SetIniCls.busCategorys(busCateIndex - 1).Tag, String))
							BusCatetemp2 = BusCatetemp2.Replace("@name@", CType(MyBase.SetIniCls.busCategorys(busCateIndex - 1).Name, String))
							FileStringtemp3 = FileStringtemp3 + BusCatetemp2
						Next

						' Splices the concatenated categories in front of the last closing
						' BusCategories tag. For "<x></fdt:BusCategories>" the index is 3, giving
						' "<x>" + categories + "</fdt:BusCategories>".
						FileStringtemp2 = FileStringtemp2.Substring(0, snpbCategories) + FileStringtemp3 + FileStringtemp2.Substring(snpbCategories, FileStringtemp2.Length - snpbCategories)

						' Each device-type fragment is inserted before the last closing
						' DtmDeviceTypes tag of the main document, so the fragments appear in
						' inverter order.
						busc = CType(FileString.LastIndexOf("</DtmDeviceTypes>"), Integer)
						FileString = FileString.Substring(0, busc) + FileStringtemp2 + FileString.Substring(busc, FileString.Length - busc)
					End If
				Next

			End If

			Return FileString
		Catch ex As System.Exception
			trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
			' Every failure, including a missing marker or a bad category index, reaches the frame
			' as this one ArgumentException; the details exist only in the trace.
			Throw New ArgumentException("It failed in making InverterDTMInformation.xml file.")
		End Try
	End Function


       ''' <exclude />
	Function Compare() As String _
	  Implements IDtmOnlineDiagnosis.Compare
           trace.TraceEvent(TraceEventType.Information, 0, "IDtmOnlineDiagnosis::Compare")
		Compare = ""
		Compare = mParameter.CompareWithDevice()
	End Function

       ''' <exclude />
	Function GetDeviceStatus() As String _
	  Implements IDtmOnlineDiagnosis.GetDeviceStatus
		Try
               trace.TraceEvent(TraceEventType.Information, 0, "IDtmOnlineDiagnosis::GetDeviceStatus")

               'Get status information about the device
               Dim dvcstsfile As String = "InverterDeviceStatus.xml"
			Dim namespaces(,) As String = {
				{"fdt", "FDTDataTypesSchema.xml"},
				{"", "DTMDeviceStatusSchema.xml"}
			}
               Dim doc As String
               Dim statxmldoc As XdrXmlDocument
               Dim res As Boolean
               Dim FileString As String
               doc = DocTemplate.ReadXmlTextFile(dvcstsfile)
               statxmldoc = New XdrXmlDocument(namespaces, mSchemaPath)
               res = statxmldoc.LoadXmlDoc(doc)
               If (False = res) Then
                   Throw New ArgumentException("It failed in Loading " & dvcstsfile & " file.")
               End If

               'If all devices are online and returning ok status in the network,
               'only then status can be returned as "ok". 
               'Note : The OnlineList contains the list of connected gateways.
               mDeviceStatus = "ok"

               ' Check if Gateway is online
               For Each commref As DtmCommunication In OnlineList.Values
                   ' Only managers tagged "Main" count. A device alarm sets "error" and stops the
                   ' scan, while a connect error only sets "warning" and the scan continues, so a
                   ' later alarm still wins. With no online manager the status stays "ok".
                   If (commref.Tag = "Main") Then
                       If (DeviceAlarm = True) Then
                           mDeviceStatus = "error"
                           Exit For
                       End If
                       If (True = commref.ConnectError) Then
                           mDeviceStatus = "warning"
                       End If
                   End If
               Next

               ' The computed flag is written into the status template, and the whole DOM is
               ' serialized back to text.
               statxmldoc.SetXmlAttrValue("//DtmDeviceStatus/@fdt:statusFlag", mDeviceStatus)
			FileString = CType(statxmldoc.XmlObject, MSXML2.IXMLDOMDocument2).xml
               Return FileString
           Catch ex As System.Exception
               trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
               Throw New ArgumentException("It failed in making InverterDeviceStatus.xml file.")
           End Try

       End Function


#Region "IDtmOnlineParameter interface implementation"

       ''' <exclude />
	Function CancelAction(ByVal invokeId As String) As Boolean _
	  Implements IDtmOnlineParameter.CancelAction
		trace.TraceEvent(TraceEventType.Information, 0, "IDtmOnlineParameter::CancelAction")
		Dim suc As Boolean = True
		' With a protected connection, the upload on the other device is stopped and its result is
		' returned. Otherwise only the CancelRequest flag on mParameter is set, for the running
		' parameter work to observe, and True is returned.
		If mProtectedConnection Then
			' Upload from ParameterWriter
			suc = mConnectedOtherDevice.StopUploadParameter()
			Return suc     ' ParameterWriter
		Else
			mParameter.CancelRequest = True
		End If

		Return suc
	End Function

#End Region

#Region "IDtmParameter interface implementation"

       ''' <exclude />
	Function GetParameters(ByVal parameterPath As String) As String _
	  Implements IDtmParameter.GetParameters

		trace.TraceEvent(TraceEventType.Information, 0, "IDtmParameter::GetParameters")
		' The value list is refreshed before serialization, so the returned document reflects the
		' current values.
		Call mParameter.ChangeValueList(mParameter)
		GetParameters = mParameter.GetXmlDocument()
	End Function

       ''' <exclude />
	Function SetParameters(ByVal parameterPath As String, ByVal FdtXmlDocument As String) As Boolean _
	  Implements IDtmParameter.SetParameters
		trace.TraceEvent(TraceEventType.Information, 0, "IDtmParameter::SetParameters")
		SetParameters = False
		Try
			Dim flg As Boolean
			' The data set is locked in the frame under this DTM's system tag. If the lock is
			' refused, the method returns False without applying anything.
			flg = mIFdtContainer.LockDataSet(mSystemTag)
			If (True = flg) Then
				Try
					flg = mParameter.SetParameter(parameterPath, FdtXmlDocument)
					If (True = flg) Then
						SetParameters = True
						' RequiresSave is set only after a successful apply, which marks the
						' persisted data as changed.
						RequiresSave = True
					End If
				Finally
					' The Finally releases the lock even when SetParameter throws, so the frame's
					' data set is not left locked.
					flg = mIFdtContainer.UnlockDataSet(mSystemTag)
				End Try
			Else
				trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Now parameter is locked. SetParameters can not proceed.")
			End If
		Catch ex As System.Exception
			trace.TraceEvent(TraceEventType.Error, 0, ex.Message + vbLf + ex.StackTrace)
			SetParameters = False
		End Try

	End Function

#End Region

#Region "IFdtCommunicationEvents interface implementation"

       ''' <exclude/>
	Sub OnAbort(ByVal communicationReference As String) _
	  Implements IFdtCommunicationEvents.OnAbort
		trace.TraceEvent(TraceEventType.Information, 0, "IFdtCommunicationEvents::OnAbort")
		' An unknown reference leaves every Online flag untouched, but the release preparation
		' below always runs.
		If mOnlineList.ContainsKey(communicationReference) Then
			Dim commref As DtmCommunication
			commref = mOnlineList.Item(communicationReference)
			commref.Online = False
           End If
           ' 20022014 This release is related to the close of gateway that the device is connected via gateway.
           ' Connection will not be reconnected when the Communication Object is released in the following process.
           PrepareToReleaseCommunication()
	End Sub

       ''' <exclude/>
	Sub OnConnectResponse(ByVal invokeId As String, ByVal response As String) _
	  Implements IFdtCommunicationEvents.OnConnectResponse
		'
		' As response is asynchronous, you only know the thread that calls Connect();
		' in case of additional calls of Transaction() but now you should use invokeId
		' to identify the invoker of communication object
		'
		Try
			trace.TraceEvent(TraceEventType.Information, 0, "IFdtCommunicationEvents::OnConnectResponse")

			trace.TraceEvent(TraceEventType.Information, 0, response)

			' Responses whose invoke id is not pending are dropped, for instance after
			' SetCommunication timed out and removed the entry.
			If mConnectingList.ContainsKey(invokeId) = False Then
				Return
			End If

			Dim commref As DtmCommunication
			Dim isError As CommunicationResult
			isError = Nothing
			commref = mConnectingList.Item(invokeId)

			Dim connectresult As Boolean
			' The decode call may fill isError, but only its Boolean result is used here.
			connectresult = commref.DecodeConnectResponce(response, isError)

			If (connectresult = True) Then
				Dim commrefcode As String
				commrefcode = commref.CommunicationReference
				SyncLock mOnlineList
					' The online list is keyed by the communication reference, not the invoke id;
					' OnAbort and OnDisconnectResponse look managers up by that key.
					mOnlineList.Add(commrefcode, commref)
				End SyncLock
			End If

			SyncLock mConnectingList
				' The pending entry is removed whether the connect succeeded or failed.
				mConnectingList.Remove(invokeId)
			End SyncLock

			' The frame and the local listeners hear about the new state only when the container
			' implements IDtmEvents; otherwise no state event is raised.
			If TypeOf (mIFdtContainer) Is IDtmEvents Then
				Dim dtmEvents As IDtmEvents
				dtmEvents = CType(mIFdtContainer, IDtmEvents)
				trace.TraceEvent(TraceEventType.Information, 0, "call OnOnlineStateChanged()")
				dtmEvents.OnOnlineStateChanged(mSystemTag, connectresult)

				Dim e As LocalEventArgs
				e = Nothing
				If connectresult Then
					e = New LocalEventArgs(LocalEventArgs.EventNames.Connected)
				Else
					e = New LocalEventArgs(LocalEventArgs.EventNames.Disconnected)
				End If
				OnMyStateChanged(e)
			End If

		Catch ex As System.Exception
			trace.TraceEvent(TraceEventType.Error, 0, ex.Message + vbLf + ex.StackTrace)
			Throw New ArgumentException("It failed in making InverterUserMessage.xml file.")
		End Try

	End Sub

       ''' <exclude/>
	Sub OnDisconnectResponse(ByVal invokeId As String, ByVal response As String) _
	  Implements IFdtCommunicationEvents.OnDisconnectResponse
		'
		' As response is asynchronous, you only know the thread that calls Disconnect();
		' in case of additional calls of Transaction() but now you should use invokeId
		' to identify the invoker of communication object
		'
		Try
			trace.TraceEvent(TraceEventType.Information, 0, "IFdtCommunicationEvents::OnDisconnectResponse")

			trace.TraceEvent(TraceEventType.Verbose, 0, response)

			If mDisconnectingList.ContainsKey(invokeId) = False Then
				Return
			End If

			Dim disccommref As DtmCommunication
			Dim isError As CommunicationResult
			isError = Nothing
			disccommref = mDisconnectingList.Item(invokeId)

			Dim disconnectresult As Boolean
			disconnectresult = disccommref.DecodeDisconnectResponce(response, isError)

			'	True - connected
			'	False - not online or something is wrong
			If disconnectresult = False Then
				Dim commreftemp As String
				commreftemp = disccommref.CommunicationReference
				SyncLock mOnlineList
					mOnlineList.Remove(commreftemp)
				End SyncLock
				' Release all
				disccommref.Dispose()
				' Restart functions, if need to
				mFunction.NotifyChanged()
			End If

			SyncLock mDisconnectingList
				mDisconnectingList.Remove(invokeId)
			End SyncLock

			NotifyIfEntry("OnDisconnectResponse")
			If TypeOf (mIFdtContainer) Is IDtmEvents Then
				Dim dtmEvents As IDtmEvents
				dtmEvents = CType(mIFdtContainer, IDtmEvents)
				trace.TraceEvent(TraceEventType.Information, 0, "call OnOnlineStateChanged()")
				dtmEvents.OnOnlineStateChanged(mSystemTag, disconnectresult)

				Dim e As LocalEventArgs
				e = Nothing
				If disconnectresult Then
					e = New LocalEventArgs(LocalEventArgs.EventNames.Connected)
				Else
					e = New LocalEventArgs(LocalEventArgs.EventNames.Disconnected)
				End If
				OnMyStateChanged(e)
			End If

			' A decoded failure shows InverterUserMessage.xml through the frame's dialog when the
			' container supports IFdtDialog. The dialog's reply is not used.
			If Not isError Is Nothing Then
				If Not isError.Success Then
					If TypeOf (mIFdtContainer) Is IFdtDialog Then
						Dim dlg As IFdtDialog
						dlg = CType(mIFdtContainer, IFdtDialog)

						Dim reqStr As String
						Dim resStr As String
						reqStr = DocTemplate.ReadXmlTextFile("InverterUserMessage.xml")
						resStr = dlg.UserDialog(mSystemTag, reqStr)
					End If
				End If
			End If

		Catch ex As System.Exception
			trace.TraceEvent(TraceEventType.Error, 0, ex.Message + vbLf + ex.StackTrace)
			Throw New ArgumentException("It failed in making InverterUserMessage.xml file.")
		End Try
	End Sub

       ''' <exclude/>
	Sub OnTransactionResponse(ByVal invokeId As String, ByVal response As String) _
	  Implements IFdtCommunicationEvents.OnTransactionResponse
		trace.TraceEvent(TraceEventType.Information, 0, "IFdtCommunicationEvents::OnTransactionResponse")
		' A response goes to each online manager whose TransmittingInvokeId matches; if none
		' matches, it is dropped silently.
		For Each mgr As DtmCommunication In mOnlineList.Values
			If mgr.TransmittingInvokeId = invokeId Then
				mgr.DecodeTransactionResponce(invokeId, response)
			End If
		Next
	End Sub

#End Region

#Region "IDtmSingleDeviceDataAccess interface implementation"

       ''' <exclude />
	Function CancelRequest(ByVal invokeId As String) As Boolean Implements IDtmSingleDeviceDataAccess.CancelRequest
		trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleDeviceDataAccess::CancelRequest")
		' The cancel is handed to mThreadManager, and True is returned whether or not the id was
		' known.
		mThreadManager.Cancel(invokeId)
		Return True
	End Function

       ''' <summary>Returns a list of all parameters and the behavior of enabled or disabled state
       ''' as an XML document that complies with the OnlineParameterInfoSchema.xsd XML schema.
       '''</summary>
       ''' <exclude />
	Sub ItemListRequest(ByVal invokeId As String) Implements IDtmSingleDeviceDataAccess.ItemListRequest
		Try
			trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleDeviceDataAccess::ItemListRequest")
			Dim strRes As String

			' The item list is sent back through the container's OnItemListResponse callback
			' rather than returned; a container without that events interface receives nothing.
			strRes = OnlineParameter.OnlineParameterInfo.SerializeXdr()

			If TypeOf mIFdtContainer Is IDtmSingleDeviceDataAccessEvents Then
				Dim isiddae As IDtmSingleDeviceDataAccessEvents
				isiddae = CType(mIFdtContainer, IDtmSingleDeviceDataAccessEvents)
				isiddae.OnItemListResponse(invokeId, strRes)
			End If
		Catch ex As System.Exception
			trace.TraceEvent(TraceEventType.Error, 0, ex.Message + vbLf + ex.StackTrace)
			Throw New ArgumentException("It failed in making InverterItemListInfo.xml file.")
		End Try

	End Sub

       ''' <summary>It informs the master that a parameter of a child namespace has changed.
       ''' </summary>
       ''' <exclude />
       Sub OnChildParameterChanged(ByVal systemTag As String) _
         Implements IFdtEvents.OnChildParameterChanged
           trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleDeviceDataAccess::OnChildParameterChanged")
           ' Logic is implemented in the DTM Framework.
       End Sub


#End Region

#End Region

End Class
