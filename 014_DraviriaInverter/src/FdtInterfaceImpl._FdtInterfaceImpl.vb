' Implements part of an FDT device type manager that talks to the frame application through COM.
' Config stores the user name from the user information XML. Environment stores the system tag and
' container, loads the settings once and creates the DtmFunction object. GetParentChannelInstance
' finds a communication channel on the direct parent DTM, and ReleaseParentChannelInstance gives
' that parent back. GetFunctions recomputes which of ten functions are enabled or hidden, then
' returns the function XML, so it relies on Environment having already created SetIniCls and
' mFunction.
Option Explicit On
Option Strict On
Imports System.Xml
Imports Draviria.MotorProgrammingCommon
Imports NationalInstruments
Imports NationalInstruments.Common
Imports Draviria.DeviceSchema
Imports Draviria.Inverter.DtmFunction
Imports Jigfdt.Fdt100
Imports Jigfdt.COMInterop
Imports System.Runtime.InteropServices

<ComClass("2BCF4FD5-FB7A-4fda-8552-724D1E958ECA", "1170E5B7-0504-46d2-A4F1-EA7503D61F8C", "ECE09D99-A6E9-43a6-B2D6-F3D818EA946D")>
Partial Public Class FdtInterfaceImpl
    Inherits UCOMIPersistStreamInit
    Implements IDtm, IDtmApplication, IDtmActiveXInformation, IDtmInformation, IDtmOnlineDiagnosis, IDtmParameter, IFdtCommunicationEvents, IDtmSingleDeviceDataAccess, IFdtEvents, IDtmOnlineParameter, IDtmSingleInstanceDataAccess, Global.Draviria.MotorProgrammingInfo.IMotorProgrammingInfo, Global.Draviria.DtmCustomInterface.IUserTemplate

#Region "FdtInterfaceImpl._FdtInterfaceImpl Implementation"

    ''' <summary>
    ''' Returns True whenever deserialization and indexing succeed; any failure raises an exception
    ''' to the caller rather than returning False.
    ''' </summary>
    Public Function [Config](ByVal userInfo As String) As Boolean Implements Jigfdt.Fdt100.IDtm.Config
        Dim rtnValue As Boolean

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::Config")
        ' Acquire the information of the user from user information character string
        ' Using FDT user Information Schema
        Dim fDTUserInfo As FDTUserInformationSchema
        Dim fDTUserInfoEntry As FDTUserInformationSchemaFDTUserInformation

        fDTUserInfo = New FDTUserInformationSchema
        fDTUserInfo.Deserialize(userInfo)

        ' Only the first user entry of the first item is used; an empty Items or
        ' FDTUserInformation list throws an index exception here.
        fDTUserInfoEntry = fDTUserInfo.Items(0).FDTUserInformation(0)
        mUserName = fDTUserInfoEntry.userName

        rtnValue = True

        Return rtnValue

    End Function

    Public Function [Environment](ByVal systemTag As String, ByVal container As Jigfdt.Fdt100.IFdtContainer) As Boolean Implements Jigfdt.Fdt100.IDtm.Environment

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::Environment")

        mSystemTag = systemTag
        mIFdtContainer = container
        ' The schema path comes from the container just stored, so the container must be set
        ' before this call; it is later used to resolve namespaces when parsing parent protocol
        ' XML.
        mSchemaPath = mIFdtContainer.GetXmlSchemaPath

        ' The settings file is read until a read succeeds; later calls reuse the loaded
        ' settings.
        If SetIniCls Is Nothing Then
            ' A failed read resets SetIniCls to Nothing so the next Environment call tries again,
            ' and returns False before mFunction is created.
            SetIniCls = New SettingIniClass(Me)
            If Not SetIniCls.Read() Then
                SetIniCls = Nothing
                Return False
            End If
        End If

        ' mFunction is created only once, so the close handlers are subscribed once, even if
        ' Environment is called repeatedly.
        If mFunction Is Nothing Then
            mFunction = New DtmFunction(Me)
            mFunction.Init()

            AddHandler RunStatus.ActiveXControlClosingHandler, AddressOf CSCtrlClosingHandler
            AddHandler RunStatus.ApplicationClosedHandler, AddressOf CSCtrlClosedHandler
            AddHandler DataConverter.ActiveXControlClosingHandler, AddressOf DataConverterCtrlClosingHandler
            AddHandler DataConverter.ApplicationClosedHandler, AddressOf DataConverterCtrlClosedHandler
        End If
        Return True

    End Function


    ''' <summary>
    ''' Returns True only when a parent channel with one of the accepted bus categories is found;
    ''' instance and protocol are set only in that case, otherwise the default False is returned.
    ''' </summary>
    Friend Function GetParentChannelInstance(ByRef instance As IFdtCommunication, ByRef protocol As String) As Boolean
        Try

            Dim channels As IFdtChannelCollection
            Dim firstDTM As IDtm

            Dim allParents As String
            Dim directNParent As String

            allParents = CType(Me.mIFdtContainer, IFdtTopology).GetParentNodes(Me.mSystemTag)

            Dim parentNodes As DTMSystemTagListSchema
            parentNodes = New DTMSystemTagListSchema
            parentNodes.Deserialize(allParents)

            ' The direct parent is taken as the first system tag of the first tag list in the
            ' first group; a missing element or failed cast throws and is handled by the Catch.
            directNParent = CType(CType(parentNodes.Items.GroupInDTMSystemTagListSchemaFDT, Object())(0), DTMSystemTagListSchemaDtmParentList).DtmSystemTagList(0).DtmSystemTag(0).systemTag

            firstDTM = CType(mIFdtContainer, Jigfdt.Fdt100.IFdtTopology).GetDtmForSystemTag(directNParent)
            ' If the container has no DTM for that tag, nothing is acquired and the function
            ' returns False.
            If IsNothing(firstDTM) Then
            Else

                ' Recorded before the channels are searched so ReleaseParentChannelInstance can
                ' release the parent even if no channel matches or an exception follows.
                mUsingParentInstance = directNParent

                channels = CType(firstDTM, IDtmChannel).GetChannels

                For Each channel As IFdtCommunication In channels
                    Dim rtnProtocols As String
                    Dim rtnMultiProtocols() As String
                    Dim dataTypesSchemaSupp(,) As String

                    rtnProtocols = channel.GetSupportedProtocols

                    ' Maps the "fdt" prefix to the data types schema and the default namespace to
                    ' the protocols schema, so the busCategory XPath below can resolve "fdt:".
                    dataTypesSchemaSupp = New String(,) { _
                        {"fdt", "FDTDataTypesSchema.xml"}, _
                        {"", "DTMProtocolsSchema.xml"}}
                    Dim nsManager As New XdrXmlDocument(dataTypesSchemaSupp, mSchemaPath)
                    Dim isSuccess As Boolean
                    isSuccess = nsManager.LoadXmlDoc(rtnProtocols)
                    ' A channel whose supported protocol XML cannot be loaded is skipped rather
                    ' than failing the whole search.
                    If Not isSuccess Then
                        Continue For
                    End If
                    rtnMultiProtocols = nsManager.GetAttributesValue("//fdt:BusCategory/@busCategory")
                    ' Exit For leaves only this inner loop; the outer loop keeps checking the
                    ' remaining channels, so if two channels match, the later one's instance and
                    ' protocol are the values returned.
                    For Each tmp As String In rtnMultiProtocols
                        If String.Compare(tmp, "45680831-E2ED-4f7e-AC84-67C093307127", StringComparison.InvariantCultureIgnoreCase) = 0 Or _
                            String.Compare(tmp, "59629a40-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0 Or _
                            String.Compare(tmp, "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2", StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            instance = channel
                            protocol = tmp
                            GetParentChannelInstance = True
                            Exit For
                        End If
                    Next

                Next

            End If

        Catch ex As Exception
            ' Any failure returns False and releases the parent acquired earlier in this call.
            GetParentChannelInstance = False
            ReleaseParentChannelInstance()
        End Try

    End Function

    ''' <summary>
    ''' Does nothing unless a parent tag was recorded; clearing it afterwards makes a second call
    ''' harmless.
    ''' </summary>
    Friend Sub ReleaseParentChannelInstance()
        If Not String.IsNullOrEmpty(mUsingParentInstance) Then
            CType(mIFdtContainer, Jigfdt.Fdt100.IFdtTopology).ReleaseDtmForSystemTag(mUsingParentInstance)
            mUsingParentInstance = Nothing
        End If
    End Sub

    Public Function [GetFunctions](ByVal operationState As String) As String Implements IDtm.GetFunctions

        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtm::GetFunctions")

        Dim fAttr As FunctionAttribute
        Dim ret As Boolean
        Dim Index As Integer
        Dim fName As String()
        Dim flagOnline As Boolean = False

        ' The fixed list of function names whose attributes are recalculated on every call.
        fName = New String(9) {"WizardModelSelection", "RunStatusControl", "UserParamSet", "DataConverter", "ModeChange", _
                                    "Eeprom", "Reset", "WizardBasic", "WizardPid", "WizardAutoTuning"}

        ' The device counts as online if any communication tagged "Main" is online.
        For Each dTmcomm As DtmCommunication In OnlineList.Values
            If dTmcomm.Tag = "Main" AndAlso dTmcomm.Online Then
                flagOnline = True
            End If
        Next
        For Index = 0 To fName.Length - 1
            fAttr = New FunctionAttribute
            ' Loads the stored attributes into fAttr; they are changed below and written back at
            ' the end of each pass.
            ret = FunctionInfo.GetFunctionAttribute(fName(Index), fAttr)
            ' Online: each dialog-based function is disabled while its flag is set, and
            ' RunStatusControl, ModeChange, Eeprom and Reset are also disabled on a protected
            ' connection.
            If flagOnline Then
                Select Case fName(Index)
                    Case "WizardModelSelection"
                        If mTypeSelDlgFlag Then
                            fAttr.Enabled = 0
                        Else
                            fAttr.Enabled = 1
                        End If
                    Case "RunStatusControl"
                        If mRunStatusFlag Or mProtectedConnection Then
                            fAttr.Enabled = 0
                        Else
                            fAttr.Enabled = 1
                        End If
                    Case "UserParamSet"
                        If mUserParamSetFlag Then
                            fAttr.Enabled = 0
                        Else
                            fAttr.Enabled = 1
                        End If
                    Case "DataConverter"
                        If mDataConverterFlag Then
                            fAttr.Enabled = 0
                        Else
                            fAttr.Enabled = 1
                        End If
                    Case "ModeChange"
                        If mModeChangeDlgFlag Or mProtectedConnection Then
                            fAttr.Enabled = 0
                        Else
                            fAttr.Enabled = 1
                        End If
                    Case "Eeprom"
                        ' IIf returns Object, so Option Strict requires the explicit conversion to
                        ' Integer.
                        fAttr.Enabled = CType(IIf(mProtectedConnection, 0, 1), Integer)

                    Case "Reset"
                        If mInvResettingFlag Or mProtectedConnection Then
                            fAttr.Enabled = 0
                        Else
                            fAttr.Enabled = 1
                        End If
                    Case "WizardBasic"
                        fAttr.EnabledBool = True
                    Case "WizardPid"
                        fAttr.EnabledBool = True
                    Case "WizardAutoTuning"
                        Dim paramInfoIndex As Integer
                        Dim paramInfo2 As INVInfoClass.ParamInfoTbl
                        ' Auto tuning is enabled only if parameter C198 exists, its read value is
                        ' 0 or 3 and the connection is not protected; for example, value 3
                        ' unprotected gives True, value 1 gives False, and a missing index of -1
                        ' leaves it False.
                        paramInfoIndex = InvInfoCls.GetParamInfoIndex("C198")
                        fAttr.EnabledBool = False
                        If paramInfoIndex >= 0 Then
                            paramInfo2 = InvInfoCls.INVInfo.ParamInfo(paramInfoIndex)
                            fAttr.EnabledBool = (paramInfo2.ReadValue = 0 Or _
                                       paramInfo2.ReadValue = 3) And Not mProtectedConnection
                        End If

                End Select

            Else
                ' Offline: functions that need the device link are disabled outright, while model
                ' selection, user parameter set and data converter still follow their dialog
                ' flags.
                Select Case fName(Index)
                    Case "WizardModelSelection"
                        If mTypeSelDlgFlag Then
                            fAttr.Enabled = 0
                        Else
                            fAttr.Enabled = 1
                        End If
                    Case "RunStatusControl"
                        fAttr.Enabled = 0
                    Case "UserParamSet"
                        If mUserParamSetFlag Then
                            fAttr.Enabled = 0
                        Else
                            fAttr.Enabled = 1
                        End If
                    Case "DataConverter"
                        If mDataConverterFlag Then
                            fAttr.Enabled = 0
                        Else
                            fAttr.Enabled = 1
                        End If
                    Case "ModeChange"
                        fAttr.Enabled = 0
                    Case "Eeprom"
                        fAttr.Enabled = 0

                    Case "Reset"
                        fAttr.Enabled = 0
                    Case "WizardBasic"
                        fAttr.EnabledBool = True
                    Case "WizardPid"
                        fAttr.EnabledBool = True
                    Case "WizardAutoTuning"
                        fAttr.EnabledBool = False
                End Select
            End If
            ' The wizard entries are hidden and disabled unless the settings for the current
            ' device list them, which overrides the enabled state set above; for example,
            ' WizardPid missing from Functions gives Hidden True and Enabled False even when
            ' online.
            If fName(Index) = "WizardBasic" OrElse fName(Index) = "WizardPid" OrElse fName(Index) = "WizardAutoTuning" Then
                If SetIniCls.GetInvInfo(mDeviceName).Functions.Contains(fName(Index)) = True Then
                    fAttr.HiddenBool = False
                Else
                    fAttr.HiddenBool = True
                    fAttr.EnabledBool = False
                End If
            End If

            ' Writes the attributes back so the XML returned below reflects this call's state.
            FunctionInfo.SetFunctionAttribute(fName(Index), fAttr)

        Next


        ' Returns the function XML built by the DtmFunction object created in Environment.
        Return mFunction.GetXmlDocument
    End Function
#End Region

End Class
