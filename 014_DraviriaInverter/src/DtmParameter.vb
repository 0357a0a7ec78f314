Imports System.Configuration
Imports Draviria.InvSafetyParameter
Imports System.IO
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Jigfdt

<Serializable()> _
<Runtime.InteropServices.ComVisible(False)> _
Partial Public Class DtmParameter
    ''' <summary>
    ''' The whole parameter tree. Several members treat Items(0) as the FDT element: SetDeviceType
    ''' checks this, while VariableReNew and SetParameter cast it directly, so the first item must
    ''' stay the DTMParameterSchemaFDT node.
    ''' </summary>
    Dim mParameter As DeviceSchema.DTMParameterSchema
    ''' <summary>
    ''' Flat index from variable name to its node in mParameter, filled by MakeList. The values are
    ''' the tree's own node objects, so edits through this index change what SerializeXdr later
    ''' emits. Item on an unknown name throws KeyNotFoundException rather than returning Nothing.
    ''' </summary>
    Dim mVariableList As IDictionary(Of String, DeviceSchema.Fdt_DtmVariable)
    ''' <summary>
    ''' Subset of mVariableList: only names whose value group holds an Fdt_Variant. The variants are
    ''' the same objects held in the tree, which is why SetValue on an entry here, or on an entry
    ''' copied out by MakeSpecifiedList2, changes the stored data set.
    ''' </summary>
    Dim mVariantList As IDictionary(Of String, DeviceSchema.Fdt_Variant)

    'Exported variables include such property value. 
    'so, this property infact it have enable value while variable exists in Exported Variables.
    Dim mSupportOnlineCompare As Boolean = True
    ''' <summary>
    ''' Enables the bulk-image path: Upload uses ReadAllEeprom once 20 or more parameters are
    ''' selected, Download2 once 50 or more are, and both fall back to per-parameter transfers when
    ''' this is False or the image read fails.
    ''' </summary>
    Dim mParamFastAccessEnable As Boolean = False

    ''' <summary>
    ''' Polled at the top of each loop pass in Upload and Download2 to stop early, and it also
    ''' suppresses Upload's finish callbacks. Only the CancelRequest setter changes it.
    ''' </summary>
    <NonSerialized()> _
    Dim mCancelRequest As Boolean = False

    ''' <summary>
    ''' Signalled by ReceiveTransactionResponse right after commResponse is stored.
    ''' </summary>
    <NonSerialized()> _
    Dim mResetEvent As New Threading.AutoResetEvent(False)

    ' 유저 파라메타 편집 다이어로그에 있는 파라메타 리스트. 
    ' 쓰기 후에 파라메타 값의 복구에 사용 된다.
    <NonSerialized()> _
    Dim mUserParam As New List(Of userparamInfo)
    ''' <summary>
    ''' The list object is exposed directly, so callers share and mutate the same instance the class
    ''' holds.
    ''' </summary>
    Public Property UserParam() As List(Of userparamInfo)
        Get
            Return mUserParam
        End Get
        Set(ByVal value As List(Of userparamInfo))
            mUserParam = value
        End Set
    End Property

    ''' <summary>
    ''' Most methods dereference the stored interface (InvInfoCls, FdtContainer, SystemTag), so this
    ''' must be assigned before Init2, SetParameter, Upload, Download2 or any attribute call.
    ''' </summary>
    Public WriteOnly Property FdtInterface() As FdtInterfaceImpl
        Set(ByVal value As FdtInterfaceImpl)
            mFdtInterfaceImpl = value
        End Set
    End Property
    ''' <summary>
    ''' Set whenever Download2 changes a device value or the bulk image. It decides whether the save
    ''' command is sent at the end of Download2, and is cleared there on cancel, on bulk failure or
    ''' when the user declines saving.
    ''' </summary>
    <NonSerialized()> _
    Dim mIsParamDirty = False

    ''' <summary>Get the device type information.</summary>
    ''' <return>The type of information.</return>
    Friend ReadOnly Property DeviceTypeInfo() As DeviceSchema.Fdt_DtmDeviceType
        Get
            ' Reads the tree's CurrentDeviceType as it is, so SetDeviceType is the way to keep it
            ' aligned with the FDT element.
            Return mParameter.CurrentDeviceType
        End Get
    End Property

    ''' <summary>
    ''' Returns the live dictionary; callers that add or remove entries change the index the rest of
    ''' the class relies on.
    ''' </summary>
    Public ReadOnly Property VariableList() As IDictionary(Of String, DeviceSchema.Fdt_DtmVariable)
        Get
            Return mVariableList
        End Get
    End Property
    ''' <summary>
    ''' Live dictionary of variants. Setting a value through an entry updates the tree that
    ''' NotifyChanged and GetXmlDocument serialize.
    ''' </summary>
    Public ReadOnly Property VariantList() As IDictionary(Of String, DeviceSchema.Fdt_Variant)
        Get
            Return mVariantList
        End Get
    End Property
    ''' <summary>
    ''' Plain flag read by CompareWithDevice before any device access.
    ''' </summary>
    Public Property SupportOnlineCompare() As Boolean
        Get
            Return Me.mSupportOnlineCompare
        End Get
        Set(ByVal value As Boolean)
            Me.mSupportOnlineCompare = value
        End Set
    End Property

    ''' <summary>
    ''' Checked by Upload and Download2 only when the selection reaches their bulk thresholds (20
    ''' and 50 parameters).
    ''' </summary>
    Public Property ParamFastAccessEnable() As Boolean
        Get
            Return mParamFastAccessEnable
        End Get
        Set(ByVal value As Boolean)
            mParamFastAccessEnable = value
        End Set
    End Property


    ''' <summary>
    ''' Write-only cancel switch; nothing in the class sets it back to False.
    ''' </summary>
    Public WriteOnly Property CancelRequest() As Boolean
        Set(ByVal value As Boolean)
            mCancelRequest = value
        End Set
    End Property

    ''### 主向(SET/GET)
    '/// <summary>获取或设置'機器No.'</summary
    Friend Property SlaveAddress() As UInteger
        Get
            ' Starts at 0 so that a tree with no specified SlaveAddress entry reads as address 0.
            Dim address As UInteger = 0
            ' Visits every FDT item and every bus-information block. Each specified SlaveAddress
            ' found overwrites the previous one, so the last one in document order wins.
            For Each o In mParameter.Items
                If TypeOf (o) Is DeviceSchema.DTMParameterSchemaFDT Then
                    For Each b In DirectCast(o, DeviceSchema.DTMParameterSchemaFDT).DtmDevice.BusInformation
                        For Each a In b.GroupInBusInformation
                            If TypeOf (a) Is DeviceSchema.DTMParameterSchemaSlaveAddress Then
                                With DirectCast(a, DeviceSchema.DTMParameterSchemaSlaveAddress)
                                    If .slaveAddressSpecified Then
                                        ' Only entries whose slaveAddressSpecified flag is set
                                        ' count; an unspecified entry leaves the running result
                                        ' untouched.
                                        address = .slaveAddress
                                    End If
                                End With
                            End If
                        Next
                    Next
                End If
            Next
            Return address
        End Get
        Set(ByVal value As UInteger)
            ' Writes the value into every SlaveAddress entry already marked specified. If none is
            ' marked, nothing changes and the getter keeps returning 0.
            For Each o In mParameter.Items
                If TypeOf (o) Is DeviceSchema.DTMParameterSchemaFDT Then
                    For Each b In DirectCast(o, DeviceSchema.DTMParameterSchemaFDT).DtmDevice.BusInformation
                        For Each a In b.GroupInBusInformation
                            If TypeOf (a) Is DeviceSchema.DTMParameterSchemaSlaveAddress Then
                                With DirectCast(a, DeviceSchema.DTMParameterSchemaSlaveAddress)
                                    If .slaveAddressSpecified Then
                                        .slaveAddress = value
                                    End If
                                End With
                            End If
                        Next
                    Next
                End If
            Next
        End Set
    End Property

    Friend Property UserDefinedBus() As DeviceSchema.HITModbusAddressSchemaModbusUSB
        Get
            ' Returns the live USB group object, not a copy made here, so SetParameter can change
            ' its fields in place. Nothing means no UserDefinedBus entry carries a USB group; with
            ' several, the last one wins.
            Dim slaveAddress As DeviceSchema.HITModbusAddressSchemaModbusUSB = Nothing
            For Each o In mParameter.Items
                If TypeOf (o) Is DeviceSchema.DTMParameterSchemaFDT Then
                    For Each b In DirectCast(o, DeviceSchema.DTMParameterSchemaFDT).DtmDevice.BusInformation
                        For Each a In b.GroupInBusInformation
                            If TypeOf (a) Is DeviceSchema.DTMParameterSchemaUserDefinedBus Then
                                ' A UserDefinedBus entry may carry either a USB or a TCP group;
                                ' the type test picks the USB form and leaves TCP groups to
                                ' UserDefinedBusTCP.
                                Dim u As Object = DirectCast(a, DeviceSchema.DTMParameterSchemaUserDefinedBus).GroupInUserDefinedBus
                                If TypeOf (u) Is DeviceSchema.HITModbusAddressSchemaModbusUSB Then
                                    slaveAddress = DirectCast(u, DeviceSchema.HITModbusAddressSchemaModbusUSB)
                                End If
                            End If
                        Next
                    Next
                End If
            Next
            Return slaveAddress
        End Get
        Set(ByVal value As DeviceSchema.HITModbusAddressSchemaModbusUSB)
            ' For each bus-information block, remembers its SlaveAddress entry and swaps every USB
            ' group for value, then mirrors the new group's address into that entry. For example,
            ' value.slaveAddress = 5 with slaveAddressSpecified True leaves the block's
            ' SlaveAddress entry at 5 and specified.
            For Each o In mParameter.Items
                If TypeOf (o) Is DeviceSchema.DTMParameterSchemaFDT Then
                    For Each b In DirectCast(o, DeviceSchema.DTMParameterSchemaFDT).DtmDevice.BusInformation
                        Dim slaveAddress As DeviceSchema.DTMParameterSchemaSlaveAddress = Nothing
                        Dim modbusUSB As DeviceSchema.HITModbusAddressSchemaModbusUSB = Nothing
                        For Each a In b.GroupInBusInformation
                            If TypeOf (a) Is DeviceSchema.DTMParameterSchemaSlaveAddress Then
                                slaveAddress = CType(a, DeviceSchema.DTMParameterSchemaSlaveAddress)
                            End If
                            If TypeOf (a) Is DeviceSchema.DTMParameterSchemaUserDefinedBus Then
                                Dim u As Object = DirectCast(a, DeviceSchema.DTMParameterSchemaUserDefinedBus).GroupInUserDefinedBus
                                If TypeOf (u) Is DeviceSchema.HITModbusAddressSchemaModbusUSB Then
                                    modbusUSB = DirectCast(u, DeviceSchema.HITModbusAddressSchemaModbusUSB)
                                    ' The swap happens inside the scan, so the getter call below
                                    ' re-walks the tree and already sees value. Only blocks that
                                    ' held a USB group get one; a block without one gains nothing.
                                    DirectCast(a, DeviceSchema.DTMParameterSchemaUserDefinedBus).GroupInUserDefinedBus = value
                                End If
                            End If
                        Next
                        ' When value is Nothing, the getter finds no USB group (unless another
                        ' block still holds one), so the mirror step is skipped.
                        If (slaveAddress IsNot Nothing) AndAlso (Me.UserDefinedBus IsNot Nothing) Then
                            slaveAddress.slaveAddress = Me.UserDefinedBus.slaveAddress
                            slaveAddress.slaveAddressSpecified = Me.UserDefinedBus.slaveAddressSpecified
                        End If
                    Next
                End If
            Next

        End Set
    End Property

    Friend Property UserDefinedBusTCP() As DeviceSchema.HITModbusAddressSchemaModbusTCP
        Get
            ' Same walk as UserDefinedBus but selects the TCP form of the user-defined bus group;
            ' the last match wins and Nothing means none was found.
            Dim modbusTCP As DeviceSchema.HITModbusAddressSchemaModbusTCP = Nothing
            For Each o In mParameter.Items
                If TypeOf (o) Is DeviceSchema.DTMParameterSchemaFDT Then
                    For Each b In DirectCast(o, DeviceSchema.DTMParameterSchemaFDT).DtmDevice.BusInformation
                        For Each a In b.GroupInBusInformation
                            If TypeOf (a) Is DeviceSchema.DTMParameterSchemaUserDefinedBus Then
                                Dim u As Object = DirectCast(a, DeviceSchema.DTMParameterSchemaUserDefinedBus).GroupInUserDefinedBus
                                If TypeOf (u) Is DeviceSchema.HITModbusAddressSchemaModbusTCP Then
                                    modbusTCP = DirectCast(u, DeviceSchema.HITModbusAddressSchemaModbusTCP)
                                End If
                            End If
                        Next
                    Next
                End If
            Next
            Return modbusTCP
        End Get
        Set(ByVal value As DeviceSchema.HITModbusAddressSchemaModbusTCP)
            ' Replaces the TCP group; for a drive under Modbus-TCP its slave address is also
            ' mirrored into the plain SlaveAddress entry, which the frame reads.
            For Each o In mParameter.Items
                If TypeOf (o) Is DeviceSchema.DTMParameterSchemaFDT Then
                    For Each b In DirectCast(o, DeviceSchema.DTMParameterSchemaFDT).DtmDevice.BusInformation
                        Dim slaveAddress As DeviceSchema.DTMParameterSchemaSlaveAddress = Nothing
                        Dim modbusTCP As DeviceSchema.HITModbusAddressSchemaModbusTCP = Nothing
                        For Each a In b.GroupInBusInformation
                            If TypeOf (a) Is DeviceSchema.DTMParameterSchemaSlaveAddress Then
                                slaveAddress = CType(a, DeviceSchema.DTMParameterSchemaSlaveAddress)
                            End If
                            If TypeOf (a) Is DeviceSchema.DTMParameterSchemaUserDefinedBus Then
                                Dim u As Object = DirectCast(a, DeviceSchema.DTMParameterSchemaUserDefinedBus).GroupInUserDefinedBus
                                If TypeOf (u) Is DeviceSchema.HITModbusAddressSchemaModbusTCP Then
                                    modbusTCP = DirectCast(u, DeviceSchema.HITModbusAddressSchemaModbusTCP)
                                    ' Only UserDefinedBus entries that currently hold a TCP group
                                    ' are replaced; USB entries in the same block are left as they
                                    ' are.
                                    DirectCast(a, DeviceSchema.DTMParameterSchemaUserDefinedBus).GroupInUserDefinedBus = value
                                End If
                            End If
                        Next
                        ' The protocol identifier is compared case-insensitively against one fixed
                        ' string; for any other protocol the TCP group is still replaced but the
                        ' plain SlaveAddress entry is not touched.
                        If (slaveAddress IsNot Nothing) AndAlso (Me.UserDefinedBusTCP IsNot Nothing) _
                            AndAlso String.Compare(mFdtInterfaceImpl.ProtocolId, "59629a41-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0 Then
                            slaveAddress.slaveAddress = Me.UserDefinedBusTCP.slaveAddress
                            slaveAddress.slaveAddressSpecified = Me.UserDefinedBusTCP.slaveAddressSpecified
                        End If
                    Next
                End If
            Next

        End Set
    End Property

    ''### 变更DeviceType属性
    '/// <summary>改变'Tag Name'属性值</summary
    Friend Property DeviceTypeInformation() As String
        Get
            ' Returns the stored text including any suffix the setter appended, so reading and
            ' then writing it back appends a second suffix.
            Return mParameter.CurrentDeviceType.deviceTypeInformation
        End Get
        Set(ByVal value As String)
            ' HelpForUse is used as a resource key. When it is empty, the value is stored
            ' unchanged; otherwise ";" plus the looked-up text is appended, e.g. value "Dev" with
            ' a key resolving to "Info" stores "Dev;Info".
            Dim lang = mFdtInterfaceImpl.InvInfoCls.INVInfo.HelpForUse
            Dim suffix As String = String.Empty
            If Not String.IsNullOrEmpty(lang) Then
                ' ResourceManager.GetString returns Nothing for a missing key, which leaves the
                ' suffix as a bare ";".
                suffix = ";" & My.Resources.Strings.ResourceManager.GetString(lang, My.Application.UICulture)
            End If
            mParameter.CurrentDeviceType.deviceTypeInformation = value & suffix
        End Set
    End Property

    ''' <summary>
    ''' The instance holds no tree until Init or Init2 runs; property and lookup calls before that
    ''' dereference a Nothing mParameter.
    ''' </summary>
    Public Sub New()
    End Sub

    ''## 变更DeviceType
    '/// <summary>把Parameter的DeviceType改成Hardware CCB的DeviceType</summary
    Friend Sub SetDeviceType(ByVal devType As DeviceSchema.Fdt_DtmDeviceType)
        ' Only acts when the first item is the FDT element; otherwise neither that element nor
        ' CurrentDeviceType changes, so the two are updated together or not at all.
        If mParameter.Items.Length >= 1 AndAlso TypeOf (mParameter.Items(0)) Is DeviceSchema.DTMParameterSchemaFDT Then
            Dim fdt As DeviceSchema.DTMParameterSchemaFDT = DirectCast(mParameter.Items(0), DeviceSchema.DTMParameterSchemaFDT)
            fdt.DtmDeviceType = devType
            mParameter.CurrentDeviceType = devType
        End If
    End Sub
    ''' <summary>
    ''' Flattens the variable tree recursively; groups are descended into but not listed themselves.
    ''' Every variable goes into vabList, and into vatList as well when its value holds a variant.
    ''' Names must be unique across all groups, since Add throws ArgumentException on a repeated
    ''' key.
    ''' </summary>
    Private Sub MakeList(ByVal dtmVariables As Object(), ByVal vabList As IDictionary(Of String, DeviceSchema.Fdt_DtmVariable), ByVal vatList As IDictionary(Of String, DeviceSchema.Fdt_Variant))

        For Each o In dtmVariables
            If TypeOf (o) Is DeviceSchema.Fdt_DtmVariable Then
                Dim v As DeviceSchema.Fdt_DtmVariable = CType(o, DeviceSchema.Fdt_DtmVariable)
                ' Keys are bare variable names, and group names are never keys, so two variables
                ' with the same name in different groups collide here.
                vabList.Add(v.name, v)
                ' Variables without a Value, or whose Value group is not a variant (for example a
                ' plain number), appear only in vabList, so GetValue and SetValue reject them.
                If v.Value IsNot Nothing AndAlso TypeOf (v.Value.GroupInValue) Is DeviceSchema.Fdt_Variant Then
                    Dim vt As DeviceSchema.Fdt_Variant = DirectCast(v.Value.GroupInValue, DeviceSchema.Fdt_Variant)
                    vatList.Add(v.name, vt)
                End If
            End If
            If TypeOf (o) Is DeviceSchema.Fdt_DtmVariables Then
                Dim v As DeviceSchema.Fdt_DtmVariables = CType(o, DeviceSchema.Fdt_DtmVariables)
                ' Recursion depth follows the nesting of DtmVariables groups in the document.
                MakeList(v.GroupInDtmVariables, vabList, vatList)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Resolves a full XPath-like string to the variants below the node it names. Each quoted name
    ''' from a DtmVariables or DtmVariable step descends one level through GetNamedObject, and the
    ''' node reached is flattened with MakeList. Returns Nothing when any named step is missing, and
    ''' the whole tree when the path names no step at all.
    ''' </summary>
    Private Function MakeSpecifiedList(ByVal xpath As String, ByVal dtmVariables As Object()) As IDictionary(Of String, DeviceSchema.Fdt_Variant)
        Dim vabList As IDictionary(Of String, DeviceSchema.Fdt_DtmVariable) = Nothing
        Dim vatList As IDictionary(Of String, DeviceSchema.Fdt_Variant) = Nothing
        Dim nameList As IList(Of String) = New List(Of String)
        ' Splitting on "/" keeps each step whole as long as the quoted names contain no slash.
        Dim vars() As String = xpath.Split(New Char() {"/"c})
        For Each vn As String In vars
            ' The test for "fdt:DtmVariables[@name=" does not match a DtmVariable step, and the
            ' next test does not match a DtmVariables step, because of the "s" before "[", so each
            ' step lands in at most one branch.
            If vn.Contains("fdt:DtmVariables[@name=") Then
                ' Takes the text between the first and the last single quote. For
                ' "fdt:DtmVariable[@name='F507']" the first quote is at 22 and the last at 27,
                ' giving left 23, length 4 and "F507". A step without quotes gives left 0 and
                ' right -1 and is skipped.
                Dim left = vn.IndexOf("'") + 1
                Dim right = vn.LastIndexOf("'")
                If left >= 0 And right >= 0 And left < right Then
                    nameList.Add(vn.Substring(left, right - left))
                End If
            End If
            If vn.Contains("fdt:DtmVariable[@name=") Then
                Dim left = vn.IndexOf("'") + 1
                Dim right = vn.LastIndexOf("'")
                If left >= 0 And right >= 0 And left < right Then
                    nameList.Add(vn.Substring(left, right - left))
                End If
            End If
        Next
        ' e stays True only if every collected name is found, level by level.
        Dim e As Boolean = True
        Dim obj = dtmVariables

        For Each name As String In nameList
            ' obj becomes the children of the matched group, or a small array holding just the
            ' matched variable. The empty second slot of that array is ignored by MakeList,
            ' because a TypeOf test on Nothing is False.
            obj = GetNamedObject(name, obj)
            If obj Is Nothing Then
                e = False
                Exit For
            End If
        Next

        If e Then
            vabList = New Dictionary(Of String, DeviceSchema.Fdt_DtmVariable)
            vatList = New Dictionary(Of String, DeviceSchema.Fdt_Variant)
            MakeList(obj, vabList, vatList)
        End If
        ' Nothing is the signal SetParameter turns into an "Incorrect name" failure.
        Return vatList

    End Function
    ''' <summary>
    ''' Selection used by Upload and Download2. The three root-level paths select every variable.
    ''' Any path containing "fdt:DtmVariable" (which also matches DtmVariables steps) is split on
    ''' "|" into alternatives and then on "/", and every quoted name present in both current indexes
    ''' is taken from them. Group names are not in the indexes, so a path naming only a group yields
    ''' an empty result, and any other path also yields an empty dictionary, never Nothing.
    ''' </summary>
    Private Function MakeSpecifiedList2(ByVal xpath As String, ByVal dtmVariables As Object()) As IDictionary(Of String, DeviceSchema.Fdt_Variant)
        Dim vabList As IDictionary(Of String, DeviceSchema.Fdt_DtmVariable) = New Dictionary(Of String, DeviceSchema.Fdt_DtmVariable)
        Dim vatList As IDictionary(Of String, DeviceSchema.Fdt_Variant) = New Dictionary(Of String, DeviceSchema.Fdt_Variant)
        If xpath = "FDT" Or xpath = "FDT/DtmDevice" Or xpath = "FDT/DtmDevice/ExportedVariables" Then
            MakeList(dtmVariables, vabList, vatList)
        End If
        If xpath.Contains("fdt:DtmVariable") Then
            Dim vars() As String = xpath.Split(New Char() {"|"c})
            For Each v As String In vars
                Dim vs() As String = v.Split(New Char() {"/"c})
                For Each vn As String In vs
                    ' Same quote extraction as MakeSpecifiedList: the text between the first and
                    ' last single quote of the step.
                    Dim left = vn.IndexOf("'") + 1
                    Dim right = vn.LastIndexOf("'")
                    If vn.Contains("@name=") AndAlso (left >= 0 And right >= 0 And left < right) Then
                        Dim name = vn.Substring(left, right - left)

                        ' The returned variants are the objects held in mVariantList, so writing
                        ' through the result changes the current data set. A name repeated across
                        ' alternatives makes Add throw ArgumentException.
                        If Me.mVariableList.ContainsKey(name) AndAlso Me.mVariantList.ContainsKey(name) Then

                            vabList.Add(name, Me.mVariableList.Item(name))
                            vatList.Add(name, Me.mVariantList.Item(name))
                        End If
                    End If
                Next
            Next
        End If
        Return vatList

    End Function

    ''' <summary>
    ''' Looks through one level of siblings for the first element with the given name. A matching
    ''' group returns its children and a matching variable returns a two-slot array holding it; no
    ''' match returns Nothing.
    ''' </summary>
    Private Function GetNamedObject(ByVal name As String, ByVal dtmVariables As Object) As Object()

        Dim result As Object() = Nothing
        ' dtmVariables arrives typed as Object, so the loop relies on it being an enumerable array
        ' at run time.
        For Each o In CType(dtmVariables, Object)
            If TypeOf (o) Is DeviceSchema.Fdt_DtmVariables Then
                Dim v As DeviceSchema.Fdt_DtmVariables = CType(o, DeviceSchema.Fdt_DtmVariables)
                If v.name = name Then
                    result = CType(v.GroupInDtmVariables, Object())
                    Exit For
                End If
            End If
            If TypeOf (o) Is DeviceSchema.Fdt_DtmVariable Then
                Dim v As DeviceSchema.Fdt_DtmVariable = CType(o, DeviceSchema.Fdt_DtmVariable)
                If v.name = name Then
                    result = New Object(1) {}
                    result(0) = o
                    Exit For
                End If
            End If
        Next

        Return result
    End Function

    <NonSerialized()> _
    Dim commResponse As CommunicationResult = Nothing

    ''### 刷新Variant类型的值
    '/// <summary>把Device固有的Variable改变体现到Parameter</summary
    Friend Sub VariableReNew()

        Try
            Dim list As IList(Of String) = New List(Of String)
            ' Items(0) is cast directly to the FDT element; any other first item throws and is
            ' reported as the ArgumentException below.
            CType(mParameter.Items(0), DeviceSchema.DTMParameterSchemaFDT).DtmDevice.ExportedVariables = GenerateExportedVariable(Me.mFdtInterfaceImpl.InvInfoCls, list)
            ' Reflesh runs between replacing the exported variables and reading
            ' mParameter.Variables below; keep this order so the indexes are built from the
            ' regenerated data.
            mParameter.Reflesh()
            mVariableList = New Dictionary(Of String, DeviceSchema.Fdt_DtmVariable)
            mVariantList = New Dictionary(Of String, DeviceSchema.Fdt_Variant)

            MakeList((mParameter.Variables.GroupInDtmVariables), mVariableList, mVariantList)

        Catch ex As Exception
            ' The original exception survives only in the trace; callers receive a new
            ' ArgumentException with a fixed message.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)

            Throw New ArgumentException("It failed in making parameter data at VariableReNew().")
        End Try


    End Sub

    Public Sub Init(ByVal xmlText As String)
        ' Replaces the tree wholesale; indexes from the previous tree are discarded just below.
        mParameter = New DeviceSchema.DTMParameterSchema
        mParameter.Deserialize(xmlText)
        mVariableList = New Dictionary(Of String, DeviceSchema.Fdt_DtmVariable)
        mVariantList = New Dictionary(Of String, DeviceSchema.Fdt_Variant)
        ' A duplicate variable name in the incoming XML makes MakeList throw, leaving mParameter
        ' replaced but the indexes only partly filled.
        MakeList((mParameter.Variables.GroupInDtmVariables), mVariableList, mVariantList)

    End Sub

    Public Sub NotifyChanged()
        ' When the container does not implement IDtmEvents the change is not reported at all and
        ' no error is raised.
        If TypeOf mFdtInterfaceImpl.FdtContainer Is Fdt100.IDtmEvents Then
            ' The whole data set is serialized on every notification, not only the changed part.
            Dim xmlText As String = mParameter.SerializeXdr()

            Dim dtmEvents As Fdt100.IDtmEvents = mFdtInterfaceImpl.FdtContainer
            dtmEvents.OnParameterChanged(mFdtInterfaceImpl.SystemTag, xmlText)

        End If
    End Sub

    Public Function GetValue(ByVal name As String) As Object
        ' Item throws for a name that is unknown or has no variant value, so callers must check
        ' VariantList first.
        Dim v As DeviceSchema.Fdt_Variant = mVariantList.Item(name)
        Dim result = v.ToValue()
        Return result
    End Function
    Public Function SetValue(ByVal name As String, ByVal value As Object) As Boolean
        Dim v As DeviceSchema.Fdt_Variant = mVariantList.Item(name)
        ' Conversion and validation are left to the variant's SetValue; a False result also pops a
        ' modal message box from this call before returning.
        Dim result = (v.SetValue(value))
        If result = False Then
            MsgBox(name & " The parameter setting failed.", MsgBoxStyle.Exclamation, name)
        End If
        Return result
    End Function
    ''' <summary>
    ''' Builds a fresh ParameterAttribute snapshot from the variable node and the INVInfo entry of
    ''' the same name. Changing the snapshot affects nothing until SetParameterAttribute writes it
    ''' back. Any failure, including an unknown name (which throws from Item) or a name missing from
    ''' INVInfo, is traced, reported through OnErrorMessage and returns Nothing, so callers must
    ''' test for Nothing.
    ''' </summary>
    Public Function GetParameterAttribute(ByVal name As String) As ParameterAttribute
        Dim result As ParameterAttribute
        Try
            Dim index As Integer
            Dim fdtVariable As DeviceSchema.Fdt_DtmVariable = mVariableList.Item(name)
            If fdtVariable Is Nothing Then Return Nothing
            result = New ParameterAttribute
            result.Name = fdtVariable.name
            result.Descriptor = fdtVariable.descriptor
            result.Status = fdtVariable.statusFlag
            ' GetParamInfoIndex gives the table position used for Visible and AccessType below; -1
            ' for an unknown name makes ParamInfo(index) throw into the Catch.
            index = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(name)
            If Not mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Visible Then
            Else
                result.Status = fdtVariable.statusFlag
            End If
            ' Any AccessType other than the exact string "ReadWrite" is treated as read-only.
            ' These flags are provisional: when the node has a Value, its own read and write
            ' access override them further down.
            If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).AccessType = "ReadWrite" Then
                result.Read = 1
                result.Write = 1
            Else
                result.Read = 1
                result.Write = 0
            End If

            ' A new list is created for each Ranges element, so when a node has several, only the
            ' last one's ranges end up in result.Ranges. With one Ranges element holding [-1,-1]
            ' and [0,100], Ranges gets two entries in that order.
            For Each r In fdtVariable.Ranges
                Dim rangeList As New List(Of ParameterAttribute.RangeTbl)
                result.Ranges = rangeList
                For Each f In r.Range
                    Dim range As ParameterAttribute.RangeTbl
                    range = New ParameterAttribute.RangeTbl
                    ' Only numeric bounds are taken; a bound of another type leaves that side of
                    ' the entry at its default.
                    For Each o In f.LowerRange.GroupInLowerRange
                        If TypeOf (o) Is DeviceSchema.Fdt_NumberData Then
                            Dim n As DeviceSchema.Fdt_NumberData = CType(o, DeviceSchema.Fdt_NumberData)
                            range.Lower = n.number
                        End If
                    Next
                    For Each o In f.UpperRange.GroupInUpperRange
                        If TypeOf (o) Is DeviceSchema.Fdt_NumberData Then
                            Dim n As DeviceSchema.Fdt_NumberData = CType(o, DeviceSchema.Fdt_NumberData)
                            range.Upper = n.number
                        End If
                    Next
                    rangeList.Add(range)
                Next
            Next
            ' The unit is modelled as an enumerator: Unit is the selected entry's name and
            ' UnitList maps every entry's name to its index.
            For Each u In fdtVariable.Unit
                For Each o In u.GroupInUnit
                    If TypeOf (o) Is DeviceSchema.Fdt_EnumeratorVariable Then
                        Dim v As DeviceSchema.Fdt_EnumeratorVariable = CType(o, DeviceSchema.Fdt_EnumeratorVariable)
                        result.Unit = v.Variable.EnumeratorEntry.name
                        For Each e In v.EnumeratorEntries
                            For Each ee In e.EnumeratorEntry
                                result.UnitList.Add(ee.name, ee.index)
                            Next
                        Next
                    End If
                Next
            Next
            ' The Value node's access flags replace the AccessType-based Read and Write set above.
            If fdtVariable.Value IsNot Nothing Then
                result.Read = fdtVariable.Value.readAccess
                result.Write = fdtVariable.Value.writeAccess

                If mVariantList.ContainsKey(name) Then

                    Dim v = mVariantList.Item(name)
                    result.IsVariant = True
                    result.ValueType = v.dataType
                    result.ByteLength = v.byteLength
                    result.DisplayFormat = v.displayFormat
                    ' For enumerator variants, UserValue is the selected entry's index and
                    ' ValueList maps each entry name to its index.
                    If TypeOf (v.GroupInVariant) Is DeviceSchema.Fdt_EnumeratorVariable Then
                        Dim v1 = CType(v.GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable)
                        result.UserValue = v1.Variable.EnumeratorEntry.index
                        For Each e In v1.EnumeratorEntries
                            For Each ee In e.EnumeratorEntry
                                result.ValueList.Add(ee.name, ee.index)
                            Next
                        Next
                    End If
                End If
            End If

            Return result
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: GetParameterAttribute error. name:" & name)

            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            ' The report assumes the container implements IDtmEvents; if it does not, the cast
            ' throws out of this Catch.
            DirectCast(Me.mFdtInterfaceImpl.FdtContainer, Fdt100.IDtmEvents).OnErrorMessage(Me.mFdtInterfaceImpl.SystemTag, "GetParameterAttribute error. name:" & name)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Writes a ParameterAttribute back into the variable node and its variant. Returns False only
    ''' when the stored node is Nothing; an unknown name throws from Item and is not caught here.
    ''' For enumerator variants, the list of selectable entries is rebuilt from the INVInfo table
    ''' filtered by attr.Ranges, so attr.Ranges drives both the numeric bounds and the menu.
    ''' </summary>
    Public Function SetParameterAttribute(ByVal name As String, ByVal attr As ParameterAttribute) As Boolean
        Dim fdtVariable As DeviceSchema.Fdt_DtmVariable = mVariableList.Item(name)
        If fdtVariable Is Nothing Then Return False
        fdtVariable.descriptor = attr.Descriptor
        fdtVariable.statusFlag = attr.Status
        Dim index As Integer
        index = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(name)

        ' Positions pair up: the i-th Range of a Ranges element takes attr.Ranges(i). The node's
        ' range count never changes here, so if the node has two ranges and attr one, only the
        ' first is updated; extra attr entries are ignored.
        For Each r In fdtVariable.Ranges
            Dim i As Integer = 0
            For Each f In r.Range
                For Each o In f.LowerRange.GroupInLowerRange
                    If TypeOf o Is DeviceSchema.Fdt_NumberData And Not IsNothing(attr.Ranges) And (i < attr.Ranges.Count) Then
                        Dim n As DeviceSchema.Fdt_NumberData = CType(o, DeviceSchema.Fdt_NumberData)
                        n.number = attr.Ranges.Item(i).Lower
                    End If
                Next
                For Each o In f.UpperRange.GroupInUpperRange
                    If TypeOf o Is DeviceSchema.Fdt_NumberData And Not IsNothing(attr.Ranges) And (i < attr.Ranges.Count) Then
                        Dim n As DeviceSchema.Fdt_NumberData = CType(o, DeviceSchema.Fdt_NumberData)
                        n.number = attr.Ranges.Item(i).Upper
                    End If
                Next
                ' i restarts at 0 for each Ranges element, matching how GetParameterAttribute
                ' rebuilds its list per element.
                i += 1
            Next
        Next
        For Each u In fdtVariable.Unit
            For Each o In u.GroupInUnit
                If TypeOf (o) Is DeviceSchema.Fdt_EnumeratorVariable Then
                    Dim v As DeviceSchema.Fdt_EnumeratorVariable = CType(o, DeviceSchema.Fdt_EnumeratorVariable)
                    ' The unit name is always overwritten, but its index changes only when the
                    ' name is a key of attr.UnitList, so an unknown unit name keeps the old index.
                    v.Variable.EnumeratorEntry.name = attr.Unit
                    If attr.UnitList.ContainsKey(attr.Unit) Then
                        v.Variable.EnumeratorEntry.index = attr.UnitList.Item(attr.Unit)
                    End If
                End If
            Next
        Next
        If fdtVariable.Value IsNot Nothing Then
            fdtVariable.Value.readAccess = attr.Read
            fdtVariable.Value.writeAccess = attr.Write
            ' Variant fields are copied back only for names that have a variant; plain variables
            ' get just the descriptor, status, ranges, unit and access updates above.
            If mVariantList.ContainsKey(name) Then

                Dim v = mVariantList.Item(name)
                v.dataType = attr.ValueType
                v.byteLength = attr.ByteLength
                v.displayFormat = attr.DisplayFormat
                If TypeOf v.GroupInVariant Is DeviceSchema.Fdt_EnumeratorVariable Then
                    Dim v1 = CType(v.GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable)
                    ' The entry list starts over as one empty EnumeratorEntries. If no value
                    ' passes the filter below, its EnumeratorEntry array stays Nothing, which
                    ' SetParameter, Upload and ChangeValueList each test for.
                    v1.EnumeratorEntries = New DeviceSchema.Fdt_EnumeratorEntries() {New DeviceSchema.Fdt_EnumeratorEntries()}

                    ' Two passes over the table's values: the first counts the entries that pass
                    ' the filter (ii), the second allocates exactly that many and fills them. The
                    ' two filters must stay identical, or the fill pass leaves empty slots or runs
                    ' past the array.
                    If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings.Length > 0 Then
                        Dim ii = 0

                        For i1 As Integer = 0 To mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings.Length - 1
                            Dim str1 As String = ""
                            ' Menu parameters take their labels from ValueStrings, all others from
                            ' Strings, at the same position as Values.
                            If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).DisplayKind = "Menu" Then
                                str1 = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings(i1)
                            Else
                                str1 = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Strings(i1)
                            End If
                            Dim n1 As Integer = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i1)
                            For Each a As ParameterAttribute.RangeTbl In attr.Ranges
                                Dim r1 As Decimal = a.Lower
                                Dim r2 As Decimal = a.Upper
                                ' And binds tighter than Or, so a value is kept when it lies
                                ' inside this range or equals the table's current UserValue. With
                                ' range [0,10] and UserValue 15, the value 15 is kept and 12 is
                                ' not.
                                If r1 <= n1 And n1 <= r2 Or n1 = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).UserValue Then
                                    Dim found As Boolean = False

                                    ' The relation check is skipped for the current user value and
                                    ' for parameters without ListRelationID, so those values are
                                    ' never dropped here.
                                    If (n1 <> mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).UserValue) _
                                            And (Not IsNothing(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ListRelationID)) Then

                                        ' For SJP1 or WJC1 types the value 0 skips the relation
                                        ' check, and for all other types the value 255 does, so
                                        ' those values are never excluded by a related parameter.
                                        If (Not mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) _
                                                    And Not (n1 = 255)) _
                                                Or (mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) _
                                                    And Not (n1 = 0)) Then

                                            For j As Integer = 0 To mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ListRelationID.Length - 1
                                                Dim n2 = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ListRelationID(j))
                                                ' A value currently held by any related parameter is
                                                ' excluded. With ListRelationID {"A","B"} and B's
                                                ' UserValue 3, the value 3 is dropped from this
                                                ' parameter's menu.
                                                If n1 = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(n2).UserValue Then
                                                    found = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                    ' An excluded value leaves the range scan without being
                                    ' counted.
                                    If found Then
                                        Exit For
                                    End If
                                    ii = ii + 1
                                    ' A kept value is counted once and the jump abandons the
                                    ' remaining ranges, so a value inside two ranges still yields
                                    ' a single entry.
                                    GoTo nextcount
                                End If
                            Next
nextcount:
                        Next

                        ' When ii is 0 the entry array stays Nothing and the selected entry is not
                        ' updated by this pass.
                        If 0 < ii Then
                            Dim efn(ii - 1) As DeviceSchema.Fdt_EnumeratorEntry
                            v1.EnumeratorEntries(0).EnumeratorEntry = efn
                            Dim i2 = 0
                            For i1 As Integer = 0 To mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings.Length - 1
                                Dim str1 As String = ""
                                If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).DisplayKind = "Menu" Then
                                    str1 = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings(i1)
                                Else
                                    str1 = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Strings(i1)
                                End If
                                Dim n1 As Integer = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i1)
                                ' The selected entry follows attr.UserValue whether or not that
                                ' value passed the range filter.
                                If n1 = attr.UserValue Then
                                    v1.Variable.EnumeratorEntry.name = str1
                                    ' attr.UserValue must be non-negative here, since
                                    ' Convert.ToUInt32 throws OverflowException for negative
                                    ' values.
                                    v1.Variable.EnumeratorEntry.index = Convert.ToUInt32(attr.UserValue)
                                    v1.Variable.EnumeratorEntry.indexSpecified = True
                                End If

                                For Each a As ParameterAttribute.RangeTbl In attr.Ranges
                                    Dim r1 As Decimal = a.Lower
                                    Dim r2 As Decimal = a.Upper
                                    If r1 <= n1 And n1 <= r2 Or n1 = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).UserValue Then
                                        Dim found As Boolean = False
                                        If (n1 <> mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).UserValue) _
                                                And (Not IsNothing(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ListRelationID)) Then

                                            If (Not mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) _
                                                    And Not (n1 = 255)) _
                                                Or (mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) _
                                                    And Not (n1 = 0)) Then

                                                For j As Integer = 0 To mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ListRelationID.Length - 1
                                                    Dim n2 = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ListRelationID(j))
                                                    If n1 = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(n2).UserValue Then
                                                        found = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End If
                                        If found Then
                                            Exit For
                                        End If
                                        Dim efn1 As New DeviceSchema.Fdt_EnumeratorEntry

                                        efn1.name = str1
                                        efn1.index = n1
                                        efn1.indexSpecified = True
                                        ' i2 counts exactly as ii did in the first pass, which
                                        ' keeps the fill inside the array allocated above.
                                        efn(i2) = efn1
                                        i2 = i2 + 1
                                        GoTo nextobj
                                    End If
                                Next
nextobj:
                            Next
                        End If
                    End If

                End If
            End If
        End If

        ' Reaching this point means every write succeeded; no field is checked against its schema.
        Return True
    End Function
    Public Function GetXmlDocument() As String
        ' Serializes the whole current tree, the same text NotifyChanged sends.
        Return mParameter.SerializeXdr()
    End Function
    ''' <summary>
    ''' see FDT spec 1.2.1 page 417
    ''' ROOT Path		"FDT"
    ''' DeviceType Path		"FDT/DtmDeviceType"
    ''' ChannelReferences Path		"FDT/DtmDeviceType/ChannelReferences"
    '''COMM DTM Parameters Path		"FDT/DtmDevice"
    ''' Slave address Path		"FDT/DtmDevice/BusInformation/fdt:SlaveAddress"
    ''' Variable name Path		"FDT/DtmDevice/ExportedVariables/fdt:DtmVariables[@name='Inverter']/fdt:DtmVariable[@name='F507']"
    ''' </summary>
    Public Function SetParameter(ByVal xpath As String, ByVal xmlText As String) As Boolean
        ' Set when a label or value differs from the current set; it enables the confirmation
        ' dialogs and the final NotifyChanged.
        Dim fileVersionChanged As Boolean = False
        Dim result As Boolean = True
        ' The incoming document is parsed into a separate instance so its variables can be
        ' compared against the current ones. It shares this object's interface so its attribute
        ' lookups read the same INVInfo table.
        Dim id As DtmParameter = New DtmParameter()
        id.FdtInterface = Me.mFdtInterfaceImpl
        'for W type of paramter load file,versionFDTSW is added in device parameter.
        'xpath mismatch version FDTSW(ex. version A09UP change to X23).
        'So, change booleanType data to enumertion data following xpath.
        'If bool value is not 1 or 0, it serialized false value.
        xmlText = xmlText.Replace("<fdt:EnumeratorEntry name=", "<fdt:EnumeratorEntry index="""" name=")
        id.Init(xmlText)
        Dim varsel = False
        Dim intoptrel = False
        Dim b As Boolean = False
        Dim d As Boolean = False

        ' The path steps set three flags: intoptrel (a device-type, channel, topology or
        ' exported-variables step) blocks the bus copy, b copies the slave address and d copies
        ' the USB and TCP groups. Later steps override earlier ones, so
        ' "FDT/DtmDevice/BusInformation/UserDefinedBus" ends with b False and d True. Steps must
        ' match exactly, so "fdt:SlaveAddress" sets nothing and leaves what BusInformation set.
        Dim s() As String = xpath.Split(New Char() {"/"c})

        For Each v As String In s

            If v = "fdt:DtmDeviceType" Or v = "fdt:ChannelReferences" Or v = "InternalTopology" Or v = "ExportedVariables" Then
                intoptrel = True
            End If
            If v = "FDT" Or v = "DtmDevice" Or v = "BusInformation" Then
                varsel = True
                b = True
                d = True
            End If
            If v = "SlaveAddress" Then
                varsel = True
                b = True
                d = False
            End If
            If v = "UserDefinedBus" Then
                varsel = True
                b = False
                d = True
            End If
        Next
        If Not intoptrel And varsel Then
            If b Then
                Me.SlaveAddress = id.SlaveAddress
            End If
            If d Then
                ' Fields are copied into the live USB group of this tree, and only when both
                ' documents carry one; a missing group on either side skips the copy without
                ' error.
                If Not IsNothing(Me.UserDefinedBus) AndAlso Not IsNothing(id.UserDefinedBus) Then
                    Me.UserDefinedBus.slaveAddress = id.UserDefinedBus.slaveAddress
                    Me.UserDefinedBus.slaveAddressSpecified = id.UserDefinedBus.slaveAddressSpecified
                    Me.UserDefinedBus.slaveId = id.UserDefinedBus.slaveId
                    Me.UserDefinedBus.usbHeader = id.UserDefinedBus.usbHeader
                End If
            End If
            If d Then
                ' For TCP only address, port and slave address are copied; the two specified flags
                ' keep their current values.
                If Not IsNothing(Me.UserDefinedBusTCP) AndAlso Not IsNothing(id.UserDefinedBusTCP) Then
                    Me.UserDefinedBusTCP.tcpAddress = id.UserDefinedBusTCP.tcpAddress
                    Me.UserDefinedBusTCP.tcpPort = id.UserDefinedBusTCP.tcpPort
                    Me.UserDefinedBusTCP.slaveAddress = id.UserDefinedBusTCP.slaveAddress

                End If
            End If
        End If
        ' Names are resolved against the incoming document, so the keys are what the file supplies
        ' under the given path.
        Dim xpathVariables As IDictionary(Of String, DeviceSchema.Fdt_Variant) = MakeSpecifiedList(xpath, id.mParameter.Variables.GroupInDtmVariables)
        Dim messageList As IDictionary(Of String, String) = New Dictionary(Of String, String)
        ' A path that fails to resolve is reported but processing continues with an empty set, so
        ' the bus copy above still stands.
        If xpathVariables Is Nothing Then
            result = False
            messageList.Add(xpath, "Incorrect name")
            xpathVariables = New Dictionary(Of String, DeviceSchema.Fdt_Variant)
        End If
        ' xpathVariables all inverter parameters.
        Dim sorted As INVInfoClass.ParamInfoTbl() = Me.mFdtInterfaceImpl.InvInfoCls.SortOrderByPriority(xpathVariables.Keys)
        ' Parameters are applied in priority order so that dependent parameters see their
        ' prerequisites' new values.
        Dim tCount As Integer = sorted.Length

        For tIndex As Integer = 0 To tCount - 1 Step +1

            Dim param As INVInfoClass.ParamInfoTbl = sorted(tIndex)
            Dim tVar_ID As String = param.Identifier
            Dim tIndex_ID As Integer = Me.mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(sorted(tIndex).Identifier)
            ' Names the INVInfo table does not know are skipped without a message.
            If tIndex_ID >= 0 Then

                If Not id.mVariantList.ContainsKey(tVar_ID) Then
                    Continue For
                End If
                ' A parameter present in the file but absent from the current data set counts as a
                ' failure and is listed as "Incorrect name".
                If Not Me.mVariantList.ContainsKey(tVar_ID) Then
                    result = False
                    messageList.Add(tVar_ID, "Incorrect name")
                    Continue For
                End If
                Dim tString As String
                ' The label is copied from the file's variable to the current one, even for
                ' parameters whose value is later skipped.
                If (id.mParameter.VariableList.Item(tVar_ID).label = Nothing) Then
                    tString = ""
                Else
                    tString = CType(id.mParameter.VariableList.Item(tVar_ID).label, String)
                End If
                If tString IsNot Me.mVariableList.Item(tVar_ID).label Then
                    fileVersionChanged = True
                End If
                Me.mVariableList.Item(tVar_ID).SetValue(tString)

                Dim pa As ParameterAttribute = GetParameterAttribute(tVar_ID)
                Dim [variant] = Me.mVariantList.Item(tVar_ID)
                If pa IsNot Nothing Then
                    ' Read-only and invalid parameters keep their current value without counting
                    ' as failures.
                    If pa.Write = 0 Then Continue For
                    If pa.Status = "invalid" Then Continue For
                    Dim pa1 As ParameterAttribute = id.GetParameterAttribute(tVar_ID)
                    Dim variant1 = id.VariantList.Item(tVar_ID)
                    Dim value = variant1.ToValue()
                    ' The CLR type of the file's value must match the current one. Names starting
                    ' with "U" bypass this check and go on to conversion.
                    If value Is Nothing OrElse Not value.GetType().Equals([variant].ToValue().GetType()) Then
                        If (Not tVar_ID.StartsWith("U")) Then
                            result = False
                            messageList.Add(tVar_ID, "Value type mismatch")
                            Continue For
                        End If
                    End If

                    ' Only values that differ from the current variant are converted, validated
                    ' and written; equal values change nothing.
                    If Not [variant].ValueEquals(value) Then
                        Dim savedValue = value
                        ' Enumerator values arrive as entry names and must become indexes. The
                        ' file's own entries are tried first, then the table's Strings and
                        ' ValueStrings; if neither matches, the parameter fails and falls back to
                        ' its current user value. With file entries {("Off",0),("On",1)} and value
                        ' "On", value becomes 1 and savedValue stays "On".
                        If variant1.dataType = "enumerator" Then
                            If TypeOf variant1.GroupInVariant Is DeviceSchema.Fdt_EnumeratorVariable Then
                                Dim e As DeviceSchema.Fdt_EnumeratorVariable = CType(variant1.GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable)
                                ' A file variant with no entry list cannot be mapped; the
                                ' parameter is marked failed and processing goes on with the
                                ' unmapped value.
                                If IsNothing(e.EnumeratorEntries(0).EnumeratorEntry) Then
                                    result = False

                                Else
                                    Dim found = False
                                    For i As Integer = 0 To e.EnumeratorEntries(0).EnumeratorEntry.Length - 1
                                        If e.EnumeratorEntries(0).EnumeratorEntry(i).name = value Then
                                            'variable set
                                            value = e.EnumeratorEntries(0).EnumeratorEntry(i).index
                                            found = True
                                            Exit For
                                        End If
                                    Next
                                    If Not found Then
                                        ' Strings(i) is tried before ValueStrings(i) at each
                                        ' position, and a match updates the table's UserValue at
                                        ' once and refreshes param from it.
                                        For i As Integer = 0 To param.Strings.Length - 1
                                            If param.Strings(i) = value Then
                                                value = param.Values(i)
                                                found = True

                                                Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(tIndex_ID).UserValue = value
                                                param = Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(tIndex_ID)
                                                Exit For
                                            Else
                                                If param.ValueStrings(i) = value Then
                                                    value = param.Values(i)
                                                    found = True
                                                    Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(tIndex_ID).UserValue = value
                                                    param = Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(tIndex_ID)
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                    If Not found Then
                                        result = False
                                        value = param.UserValue
                                        ' Fallback: savedValue becomes the name of the file entry
                                        ' whose index equals the current user value, so the
                                        ' variant keeps showing the old choice.
                                        For i As Integer = 0 To e.EnumeratorEntries(0).EnumeratorEntry.Length - 1
                                            If e.EnumeratorEntries(0).EnumeratorEntry(i).index = value Then
                                                'variable set
                                                savedValue = e.EnumeratorEntries(0).EnumeratorEntry(i).name
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If
                            End If


                        Else
                            ' Numeric values make a round trip: the file value is converted back
                            ' to device form using the file's attribute (pa1), then forward again
                            ' using the current attribute (pa), and the display string of the
                            ' result is what gets stored. A Nothing result from the reverse
                            ' conversion keeps the raw value.
                            Dim editValue1() As Object = Me.mFdtInterfaceImpl.InvInfoCls.ReverseExchangingDataFilter(pa1, value, param.EditValueConvertion)
                            If editValue1 Is Nothing Then
                                editValue1 = {value}
                            End If
                            value = CType(editValue1(0), Double)
                            Dim editValue() As Object = Me.mFdtInterfaceImpl.InvInfoCls.ExchangingDataFilter(pa, value, param.EditValueConvertion)
                            savedValue = Me.mFdtInterfaceImpl.InvInfoCls.ValueToDisplayString(editValue(0), pa)
                            ' A third element of the conversion result, when it is a
                            ' ParameterAttribute, supplies display format, unit, descriptor and
                            ' ranges that replace the current ones.
                            If editValue.Length() > 2 Then
                                If TypeOf (editValue(2)) Is ParameterAttribute Then
                                    pa.DisplayFormat = CType(editValue(2), ParameterAttribute).DisplayFormat
                                    pa.Unit = CType(editValue(2), ParameterAttribute).Unit
                                    pa.Descriptor = CType(editValue(2), ParameterAttribute).Descriptor
                                    pa.Ranges = CType(editValue(2), ParameterAttribute).Ranges
                                End If
                            End If
                        End If

                        ' A value outside the table's limits is still applied, only flagged
                        ' "warning"; it is listed with an under or over text, or an empty text
                        ' when it lies within Min and Max but fails validation. Warnings do not
                        ' make the call return False.
                        If param.ValidateValue(value) Then
                            pa.Status = "ok"
                        Else
                            pa.Status = "warning"

                            Dim readMessage = ""
                            If value < param.MinValue Then
                                readMessage = "Under the limit value"

                            ElseIf param.MaxValue < value Then
                                readMessage = "Over the limit value"

                            End If
                            ' Only the first message per parameter is kept.
                            If Not messageList.ContainsKey(tVar_ID) Then
                                messageList.Add(tVar_ID, readMessage)
                            End If
                        End If

                        fileVersionChanged = True
                        ' The table's UserValue is updated before related parameters are
                        ' recomputed, so ChangeValueRelationID sees the new value.
                        Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(tIndex_ID).UserValue = value

                        Dim relationList = param.RelationID
                        If Not IsNothing(relationList) Then
                            Me.mFdtInterfaceImpl.InvInfoCls.ChangeValueRelationID(Me, relationList, False, False)
                        End If
                        ' The attribute is written before the variant, so the enumerator menu
                        ' rebuilt in SetParameterAttribute already reflects the new ranges when
                        ' SetValue looks up savedValue.
                        Me.SetParameterAttribute(tVar_ID, pa)
                        Dim bool = Me.mVariantList.Item(tVar_ID).SetValue(savedValue)
                        If Not bool Then
                            result = False
                            If Not messageList.ContainsKey(tVar_ID) Then
                                messageList.Add(tVar_ID, "Failed when value is written. ")
                            End If
                            Continue For
                        End If
                    End If
                End If
            End If
        Next
        ' When the file supplied more than one variable, the selectable-value lists are rebuilt on
        ' the temporary instance's attributes, reading the shared table.
        If (xpathVariables.Count > 1) Then
            id.ChangeValueList(id)
        End If

        ' Failures are reported one message per parameter through OnErrorMessage when the
        ' container supports it, plus one trace entry with all messages and the raw XML at Verbose
        ' level.
        If Not result Then
            Dim dtmEvents As Fdt100.IDtmEvents = TryCast(Me.mFdtInterfaceImpl.FdtContainer, Fdt100.IDtmEvents)
            Dim strInfo As String = "Parameter setting is failed." + vbCr + vbCr
            If dtmEvents IsNot Nothing Then dtmEvents.OnErrorMessage(Me.mFdtInterfaceImpl.SystemTag, "Parameter setting is failed.")
            For Each key In messageList.Keys
                strInfo = strInfo + key + " : " + messageList.Item(key) + vbCr
                If dtmEvents IsNot Nothing Then dtmEvents.OnErrorMessage(Me.mFdtInterfaceImpl.SystemTag, key + " : " + messageList.Item(key))
            Next
            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, strInfo)
            SharedResource.trace.TraceEvent(TraceEventType.Verbose, 0, xmlText)
        End If

        If fileVersionChanged Then
            ' The first exported group's descriptor is expected as ";"-separated FileVersion=,
            ' DeviceType= and Retry= fields in that order. When present it needs at least three
            ' segments, since positions 1 and 2 are read directly. For
            ' "FileVersion=X;DeviceType=Y;Retry=true" the result is ver "X", devtype "Y" and
            ' appRetry True.
            Dim desc = CType(id.mParameter.Items(0), DeviceSchema.DTMParameterSchemaFDT).DtmDevice.ExportedVariables(0).DtmVariables.descriptor
            Dim ver As String = String.Empty
            Dim devtype As String = String.Empty
            Dim appRetry As Boolean = False
            If desc IsNot Nothing Then
                Dim ss() As String = desc.Split(New Char() {";"c})
                If ss(0) IsNot Nothing AndAlso ss(0).StartsWith("FileVersion=") Then
                    ' 12 is the length of "FileVersion=", as 11 and 6 are the lengths of
                    ' "DeviceType=" and "Retry=".
                    ver = ss(0).Substring(12)
                End If
                If ss(1) IsNot Nothing AndAlso ss(1).StartsWith("DeviceType=") Then
                    devtype = ss(1).Substring(11)
                End If
                If ss(2) IsNot Nothing AndAlso ss(2).StartsWith("Retry=") Then
                    Boolean.TryParse(ss(2).Substring(6), appRetry)
                End If
            End If
            ' Each confirmation form decides from the file version, device type and names whether
            ' to show. On OK, every parameter in its CHK_PARAM_ID list is pushed from the table
            ' into the variant and attribute; appRetry True suppresses both dialogs.
            If Not appRetry AndAlso (ConfirmNES1ParameterForm.IsConfirmAtParameter(ver, devtype, xpathVariables.Keys)) Then
                Dim cfnv1 As ConfirmNES1ParameterForm = New ConfirmNES1ParameterForm(Me.mFdtInterfaceImpl.InvInfoCls, xpathVariables.Keys, False)
                Dim dlgResult = cfnv1.ShowDialog()
                If dlgResult = DialogResult.OK Then
                    For Each p In ConfirmNES1ParameterForm.CHK_PARAM_ID
                        UpdateUIParameterValueAndAttribute(p)
                    Next
                End If
            End If
            If Not appRetry AndAlso (ConfirmWJ200ParameterForm.IsConfirmAtParameter(ver, devtype, xpathVariables.Keys, id.VariantList)) Then
                Dim cfnv2 As ConfirmWJ200ParameterForm = New ConfirmWJ200ParameterForm(Me.mFdtInterfaceImpl.InvInfoCls, xpathVariables.Keys, False)
                Dim dlgResult = cfnv2.ShowDialog()
                If dlgResult = DialogResult.OK Then
                    For Each p In ConfirmWJ200ParameterForm.CHK_PARAM_ID
                        UpdateUIParameterValueAndAttribute(p)
                    Next
                End If
            End If
            ' The frame is told about the merged data only when something changed.
            NotifyChanged()
        End If
        Return result
    End Function
    Public Sub ReceiveTransactionResponse(ByVal message As CommunicationResult)
        ' The response is stored before the event is signalled, so a thread released by the event
        ' always sees it.
        commResponse = message
        mResetEvent.Set()
    End Sub
    ''' <summary>
    ''' Produces an online-compare result document: noComparableData when comparison is off or the
    ''' connection is protected, a noConnection error without a "Main" connection, otherwise equal
    ''' or notEqual with one entry per differing parameter. It reads values only and changes nothing
    ''' in the data set or the table.
    ''' </summary>
    Public Function CompareWithDevice() As String

        Dim xmlDoc As XdrXmlDocument
        ' Two namespace pairs for the document: the "fdt" prefix bound to the data-types schema
        ' and the empty prefix to the online-compare schema.
        Dim xnmspath(1, 1) As String
        xnmspath(0, 0) = "fdt"
        xnmspath(0, 1) = "FDTDataTypesSchema.xml"
        xnmspath(1, 0) = ""
        xnmspath(1, 1) = "DTMOnlineCompareSchema.xml"
        xmlDoc = New XdrXmlDocument(xnmspath, mFdtInterfaceImpl.SchemaPath)
        Dim mCurrentXmlTag As IDictionary(Of String, String) = New Dictionary(Of String, String)
        If Not Me.mSupportOnlineCompare Or mFdtInterfaceImpl.ProtectedConnection Then
            If (mFdtInterfaceImpl.ProtectedConnection) Then
                MessageBox.Show( _
                               My.Resources.Strings.FunctionNotSupported, _
                               mFdtInterfaceImpl.DeviceName & My.Resources.Strings.ProtectedDeviceSuffix, _
                               MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            mCurrentXmlTag.Clear()
            xmlDoc.AppendChildElement(Nothing, "FDT", mCurrentXmlTag)
            mCurrentXmlTag.Add("statusFlag", "noComparableData")
            xmlDoc.AppendChildElement("FDT", "CompareResult", mCurrentXmlTag)
            Return CType(xmlDoc.XmlObject, MSXML2.IXMLDOMDocument2).xml
        End If
        Dim mainComm As DtmCommunication = Nothing
        ' If several connections carry the tag "Main", the last one enumerated is used.
        For Each comm As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
            If comm.Tag = "Main" Then
                mainComm = comm
            End If
        Next
        If IsNothing(mainComm) Then
            mCurrentXmlTag.Clear()
            xmlDoc.AppendChildElement(Nothing, "FDT", mCurrentXmlTag)
            mCurrentXmlTag.Add("tag", "Main")
            mCurrentXmlTag.Add("communicationError", "noConnection")
            xmlDoc.AppendChildElement("FDT", "fdt:CommunicationError", mCurrentXmlTag)
            Return CType(xmlDoc.XmlObject, MSXML2.IXMLDOMDocument2).xml
        End If

        Dim oldTimeout As Integer = Environment.TickCount
        Dim dtmEvent As Fdt100.IDtmEvents = CType(Me.mFdtInterfaceImpl.FdtContainer, Fdt100.IDtmEvents)
        dtmEvent.OnProgress(mFdtInterfaceImpl.SystemTag, "Online comparing", 0, True)
        ' Stays False only when no parameter is read at all, for example when none is visible;
        ' then the result reports a timeout instead of equal.
        Dim dataExchangeSuccess As Boolean = False

        Dim targetCounter As Integer = mVariableList.Count
        Dim currentChecking As UInteger = 0UI
        Dim warningMessage As String = ""
        Dim changedList As IList(Of DeviceSchema.Fdt_EnumeratorEntry) = New List(Of DeviceSchema.Fdt_EnumeratorEntry)
        For Each pn As String In mVariableList.Keys
            Dim pn1 As Short = Me.mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(pn)
            ' Names missing from the INVInfo table are counted for progress but never read.
            If pn1 >= 0 Then
                ''## 不是设定值等必须返回真实值
                If Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(pn1).Visible AndAlso Not Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(pn1).InverterProperty Then
                    Dim userValue As Double
                    Me.mFdtInterfaceImpl.InvInfoCls.GetIDToUserVal(pn, userValue)
                    Dim value As Double
                    Dim j1 As Integer = 1
                    ' Up to two reads: after a first failure j1 becomes 2 and the loop retries,
                    ' after a second it becomes 3 and stops.
                    Do
                        dataExchangeSuccess = mainComm.CommandRun(BasicCommunication.Commands.GetData, pn, value)
                        If dataExchangeSuccess Then Exit Do
                        j1 += 1
                        If (j1 > 2) Then Exit Do
                    Loop
                    If Not dataExchangeSuccess Then
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter Upload failed. " & pn)
                        warningMessage += "Warning: Parameter Upload failed. " + pn + vbCr + vbLf
                        ' A failed read is only warned about and left out of the comparison;
                        ' setting the flag back to True keeps it from turning into a timeout
                        ' result.
                        dataExchangeSuccess = True
                    Else
                        Dim info = Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(pn1)

                        'Convert Unit
                        Dim pa As ParameterAttribute = GetParameterAttribute(pn)
                        ' The raw device value is converted with InvValueConvertion before
                        ' comparing, so it is in the same units as the stored user value; the edit
                        ' conversion below is used only for the display text.
                        Dim exvalue() As Object = Me.mFdtInterfaceImpl.InvInfoCls.ExchangingDataFilter(pa, value, info.InvValueConvertion)
                        value = CType(exvalue(0), Double)
                        If value <> userValue Then
                            Dim editValue() As Object = Me.mFdtInterfaceImpl.InvInfoCls.ExchangingDataFilter(pa, value, info.EditValueConvertion)
                            Dim d = CType(editValue(0), Double)
                            Dim unit As String = pa.Unit
                            If editValue.Length() > 2 Then
                                If TypeOf (editValue(2)) Is ParameterAttribute Then
                                    unit = CType(editValue(2), ParameterAttribute).Unit
                                End If
                            End If
                            Dim status As New DeviceSchema.Fdt_EnumeratorEntry()
                            ' This index is overwritten in the output, where each entry gets its
                            ' position in changedList instead.
                            status.index = currentChecking
                            status.indexSpecified = True
                            status.name = pn
                            ' The descriptor shows the device's value in display form with
                            ' "(Real)". Enumerators use the entry name whose index equals the
                            ' device value (value 2 with entry ("On",2) gives "On(Real)"); numbers
                            ' use the edit-converted value and unit, e.g. "12.5 Hz(Real)".
                            If mVariantList.Item(pn).dataType = "enumerator" Then
                                If TypeOf mVariantList.Item(pn).GroupInVariant Is DeviceSchema.Fdt_EnumeratorVariable Then
                                    Dim e As DeviceSchema.Fdt_EnumeratorVariable = DirectCast(mVariantList.Item(pn).GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable)
                                    If IsNothing(e.EnumeratorEntries(0).EnumeratorEntry) Then
                                        status.descriptor = Convert.ToString(value) & "(Real)"
                                    Else
                                        Dim found = False
                                        For i As Integer = 0 To e.EnumeratorEntries(0).EnumeratorEntry.Length - 1
                                            If e.EnumeratorEntries(0).EnumeratorEntry(i).index = Convert.ToString(value) Then
                                                status.descriptor = e.EnumeratorEntries(0).EnumeratorEntry(i).name & "(Real)"
                                                found = True
                                                Exit For
                                            End If
                                        Next
                                        If Not found Then
                                            status.descriptor = Convert.ToString(d) & "(Real)"
                                        End If
                                    End If
                                Else
                                    status.descriptor = Convert.ToString(d) & "(Real)"
                                End If
                            Else
                                status.descriptor = Convert.ToString(d) & " " & unit & "(Real)"
                            End If

                            changedList.Add(status)
                        End If
                    End If
                End If
            End If
            currentChecking += 1UI
            Dim newTimeout As Integer = Environment.TickCount
            ' Progress is reported at most about every two seconds, not per parameter.
            If newTimeout - oldTimeout > 2000 Then
                ' Percent of variables visited, e.g. 30 of 120 gives 25.
                Dim progress As Int16 = CShort(currentChecking * 100L / targetCounter)
                dtmEvent.OnProgress(mFdtInterfaceImpl.SystemTag, "Online comparing", progress, True)
                oldTimeout = newTimeout
            End If
        Next
        If (warningMessage <> "") Then
            ' All read failures are collected into one message box after the loop instead of one
            ' box each.
            MessageBox.Show(warningMessage)
        End If
        mCurrentXmlTag.Clear()
        xmlDoc.AppendChildElement(Nothing, "FDT", mCurrentXmlTag)

        If Not dataExchangeSuccess Then
            mCurrentXmlTag.Add("tag", "Main")
            mCurrentXmlTag.Add("communicationError", "timeout")
            xmlDoc.AppendChildElement("FDT", "fdt:CommunicationError", mCurrentXmlTag)
        ElseIf (changedList.Count() = 0) Then
            mCurrentXmlTag.Add("statusFlag", "equal")
            xmlDoc.AppendChildElement("FDT", "CompareResult", mCurrentXmlTag)
        Else
            mCurrentXmlTag.Add("statusFlag", "notEqual")
            xmlDoc.AppendChildElement("FDT", "CompareResult", mCurrentXmlTag)
            mCurrentXmlTag.Clear()
            ' Entries are appended under the first CompareResult element found by the XPath, so
            ' the document holds only one.
            xmlDoc.AppendChildElement("//CompareResult", "fdt:StatusInformation", mCurrentXmlTag)
            For i1 As Int32 = 0 To changedList.Count() - 1
                mCurrentXmlTag.Clear()
                mCurrentXmlTag.Add("index", i1.ToString())
                mCurrentXmlTag.Add("name", changedList.Item(i1).name)
                mCurrentXmlTag.Add("descriptor", changedList.Item(i1).descriptor)
                xmlDoc.AppendChildElement("//fdt:StatusInformation", "fdt:EnumeratorEntry", mCurrentXmlTag)
            Next
        End If

        Dim serializedData As String = CType(xmlDoc.XmlObject, MSXML2.IXMLDOMDocument2).xml
        changedList.Clear()
        dtmEvent.OnProgress(mFdtInterfaceImpl.SystemTag, "Online comparing", 0, False)
        Return serializedData
    End Function
    ''' <summary>
    ''' Reads the selected parameters from the device into the table and the stored variants. The
    ''' selection is widened by the parameters that affect viewing values, and an item failing with
    ''' Modbus exception code 2 is skipped, while any other read failure stops the loop. When the
    ''' container does not implement IDtmEvents, it returns without any callback.
    ''' </summary>
    Public Sub Upload(ByVal invokeId As String, ByVal xpath As Object)
        Dim localEvent As Fdt100.IDtmEvents = TryCast(Me.mFdtInterfaceImpl.FdtContainer, Fdt100.IDtmEvents)
        If localEvent Is Nothing Then
            Return
        End If

        Dim myInvInfo = Me.mFdtInterfaceImpl.InvInfoCls
        Dim oldTimeout As Integer = Environment.TickCount
        Dim dtmEvent As Fdt100.IDtmEvents = CType(Me.mFdtInterfaceImpl.FdtContainer, Fdt100.IDtmEvents)
        dtmEvent.OnProgress(mFdtInterfaceImpl.SystemTag, "Uploading", 0, True)
        Dim dataExchangeSuccess As Boolean = True
        Dim xpathVariables As IDictionary(Of String, DeviceSchema.Fdt_Variant) = Nothing
        SyncLock Me

            ' The returned variants are the objects held in mVariantList, so SetValue on them
            ' below updates the stored data set.
            xpathVariables = MakeSpecifiedList2(xpath, mParameter.Variables.GroupInDtmVariables)
            ' Snapshot of the names the caller asked for, taken before the affected parameters are
            ' added, so automatic changes to the added ones can be reported separately.
            Dim inputList As List(Of String) = New List(Of String)(xpathVariables.Keys())

            'change valuelist and value 
            Dim affectedPn As IList(Of String) = myInvInfo.ParametersAffectViewingValue(xpathVariables.Keys())
            For Each pn In affectedPn
                If Not xpathVariables.ContainsKey(pn) Then
                    ' Each added name must have a variant; a missing one throws out of Upload,
                    ' since this part is not inside a Try.
                    xpathVariables.Add(pn, mVariantList(pn))
                End If
            Next


            ' Sorting happens after the additions so the affected parameters are read in priority
            ' order too.
            Dim sorted As INVInfoClass.ParamInfoTbl() = Me.mFdtInterfaceImpl.InvInfoCls.SortOrderByPriority(xpathVariables.Keys)


            Dim tCount As Integer = sorted.Length
            Dim isFastAccess As Boolean = False
            Dim isUploadFailed As Boolean = False

            'Upload In-volatile memory (EEPROM) range
            Dim paramCount As Integer = CInt(((myInvInfo.INVInfo.ParamAddrMax2 - myInvInfo.INVInfo.ParamAddrMin2) / &HFD + 1) * &HFD)
            Dim allParamBytes As Byte() = Nothing
            Try
                Dim mainComm As DtmCommunication = Nothing
                For Each comm As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
                    If comm.Tag = "Main" Then
                        mainComm = comm
                    End If
                Next
                Try
                    ' The bulk image is only attempted for 20 or more parameters with fast access
                    ' enabled.
                    If (tCount >= 20) Then
                        isFastAccess = Me.mParamFastAccessEnable
                        If isFastAccess Then
                            allParamBytes = mainComm.ReadAllEeprom()
                            ' A failed bulk read is reported through the frame dialog and marks
                            ' the upload failed, so the per-parameter loop below stops before its
                            ' first item.
                            If allParamBytes Is Nothing Then
                                isFastAccess = False
                                Me.UserMessageByFrameApp2( _
                                My.Resources.Strings.ParamHSAccessFailMessage, _
                                My.Resources.Strings.WindowTitleConfirmation + My.Resources.Strings.FuncMenuInvSave, _
                                DtmParameter.MsgType.messageExclamation, DtmParameter.ButtonsType.buttonsOk, DtmParameter.ButtonDefault.buttonOk)
                                isUploadFailed = True
                                dataExchangeSuccess = False
                                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter Upload failed. (Non-volatile memory read failed.)")
                                localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, "Error : Non-volatile memory Read failed.")
                            End If
                        End If

                    End If
                Catch ex As InvalidOperationException
                    isFastAccess = False
                    ' An InvalidOperationException with the message "TransactionExecute" just
                    ' falls back to per-parameter reads. Any other one marks the upload failed and
                    ' is rethrown to the outer Catch, which only logs and reports it.
                    If ex.Message = "TransactionExecute" Then

                    Else
                        isUploadFailed = True
                        dataExchangeSuccess = False
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter Upload failed. (Non-volatile memory read failed.)")
                        localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, "Error : Non-volatile memory Read failed.")
                        Throw ex
                    End If

                End Try

            Catch ex As Exception
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
                localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, "Upload Error.")

            End Try

            Dim currentUploaded As UInteger = 0UI
            Try
                Dim mainComm As DtmCommunication = Nothing
                For Each comm As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
                    If comm.Tag = "Main" Then
                        mainComm = comm
                    End If
                Next

                For Each param As INVInfoClass.ParamInfoTbl In sorted

                    Dim FdtId As String = param.Identifier
                    ' Checked before each parameter, so cancellation takes effect between reads,
                    ' not during one.
                    If mCancelRequest Or isUploadFailed Then
                        Exit For
                    End If

                    Dim paramIndex As Integer = myInvInfo.GetParamInfoIndex(FdtId)
                    ' The entry is re-read from the table by index so that values changed by
                    ' relation handling earlier in this loop are seen.
                    param = myInvInfo.INVInfo.ParamInfo(paramIndex)
                    ' Invisible and inverter-property parameters are not read but still count
                    ' toward progress.
                    If Not param.Visible Or param.InverterProperty Then
                    Else
                        Dim resMessage As CommunicationResult = Nothing
                        Dim vald As Double

                        If allParamBytes IsNot Nothing AndAlso isFastAccess Then
                            ' The address must fall inside [ParamAddrMin2, ParamAddrMin2 + image
                            ' length); the offset into the image is the difference. With
                            ' ParamAddrMin2 = 100 and Address 104, bytes are taken from index 4.
                            If param.Address >= myInvInfo.INVInfo.ParamAddrMin2 AndAlso param.Address < myInvInfo.INVInfo.ParamAddrMin2 + allParamBytes.Length Then
                                Dim data_index As Integer = CInt(param.Address - myInvInfo.INVInfo.ParamAddrMin2)
                                Dim pow10 As Double = System.Math.Pow(10, param.DecimalPlaces)

                                ' Decoded by size, signed when MinValue is negative (and for 2 and
                                ' 4 bytes also when ChangePointValue is non-zero), then divided by
                                ' 10^DecimalPlaces. A 2-byte unsigned raw 1234 with 2 decimals
                                ' gives 12.34. Another size leaves vald at 0 while still counting
                                ' as a success.
                                Select Case (param.Size)
                                    Case 1
                                        If (param.MinValue < 0) Then
                                            vald = GlobalModule.ByteToInt8(allParamBytes, data_index) / pow10
                                        Else
                                            vald = GlobalModule.ByteToUInt8(allParamBytes, data_index) / pow10
                                        End If

                                    Case 2
                                        If (param.MinValue < 0) Or (param.ChangePointValue <> 0) Then
                                            vald = GlobalModule.ByteToInt16(allParamBytes, data_index, myInvInfo.INVInfo.EndianFlag, param.ChangePointValue) / pow10
                                        Else
                                            vald = GlobalModule.ByteToUInt16(allParamBytes, data_index, myInvInfo.INVInfo.EndianFlag, param.ChangePointValue) / pow10
                                        End If
                                    Case 4
                                        If (param.MinValue < 0) Or (param.ChangePointValue <> 0) Then
                                            vald = GlobalModule.ByteToInt32(allParamBytes, data_index, myInvInfo.INVInfo.EndianFlag, param.ChangePointValue) / pow10
                                        Else
                                            vald = GlobalModule.ByteToUInt32(allParamBytes, data_index, myInvInfo.INVInfo.EndianFlag, param.ChangePointValue) / pow10
                                        End If
                                End Select

                                ' A synthetic success lets image-based values follow the same path
                                ' as values read over the wire.
                                resMessage = New CommunicationResult
                                resMessage.Success = True
                            End If
                        End If

                        ' Parameters outside the image, or any parameter when there is no image,
                        ' are read individually with up to two attempts.
                        If resMessage Is Nothing Then
                            Dim i1 As Integer = 1
                            Do
                                resMessage = mainComm.ReadParamForUpload(FdtId, vald, False)

                                If (Not resMessage Is Nothing) AndAlso resMessage.Success Then Exit Do
                                i1 += 1
                                If (i1 > 2) Then Exit Do
                            Loop
                        End If

                        Dim pa As ParameterAttribute = Me.GetParameterAttribute(FdtId)
                        ' Modbus exception code 2 only skips this parameter; every other failure,
                        ' including no response, marks the upload failed and ends the loop for all
                        ' remaining parameters.
                        If (Not resMessage Is Nothing) AndAlso (resMessage.Descriptor = "ModbusException") AndAlso (resMessage.ErrorCode = 2) Then
                            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter Upload failed. " & FdtId)
                            Dim body As String = String.Format(My.Resources.Strings.UploadFailed, FdtId)
                            localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, body)
                            Continue For
                        ElseIf (resMessage Is Nothing) OrElse (Not resMessage.Success) Then
                            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter Upload failed. " & FdtId)
                            Dim body As String = String.Format(My.Resources.Strings.UploadFailed, FdtId)
                            localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, body)
                            dataExchangeSuccess = False
                            Exit For
                        End If

                        ' InvValueConvertion turns the device's raw value into the user value
                        ' stored in the table.
                        Dim editValue() As Object = Me.mFdtInterfaceImpl.InvInfoCls.ExchangingDataFilter(pa, CType(vald, Object), param.InvValueConvertion)
                        vald = CType(editValue(0), Double)
                        ' Parameters pulled in only because they affect viewing values raise a
                        ' notice when the device value differs from the stored user value.
                        If Not inputList.Contains(FdtId) Then
                            If myInvInfo.INVInfo.ParamInfo(paramIndex).UserValue <> vald Then
                                localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, _
                                                          String.Format(My.Resources.Strings.ParameterValueAutoChanged, FdtId))
                            End If
                        End If
                        ' ReadValue and UserValue both take the device value, so the table matches
                        ' the device afterwards.
                        myInvInfo.INVInfo.ParamInfo(paramIndex).ReadValue = vald
                        myInvInfo.INVInfo.ParamInfo(paramIndex).UserValue = vald


                        ' The five-argument check also flags values with more decimal digits than
                        ' DecimalPlaces as "warning".
                        If Not ErrorCheck(vald, param.MinValue, param.MaxValue, param.PermValue, param.DecimalPlaces) Then
                            pa.Status = "warning"
                        Else
                            pa.Status = "ok"
                        End If
                        SetParameterAttribute(FdtId, pa)

                        Dim list = param.RelationID
                        If (Not IsNothing(list)) Then

                            ' Related parameters are recomputed. Those outside this upload but
                            ' present in the data set get their user value reset and their variant
                            ' updated, and the UI entry of every related name is refreshed.
                            For Each s1 As String In list
                                myInvInfo.ReComputeValueWithCondition(s1)
                                If Not xpathVariables.ContainsKey(s1) AndAlso mVariableList.ContainsKey(s1) Then
                                    Dim user = myInvInfo.ResetUserValue(s1)
                                    mVariantList(s1).SetValue(user)
                                End If
                                UpdateUIParameterValueAndAttribute(s1)
                            Next
                        End If


                        ' The edit conversion gives the display value. A third element, when it is
                        ' a ParameterAttribute, replaces the display attributes and is written
                        ' back at once.
                        editValue = Me.mFdtInterfaceImpl.InvInfoCls.ExchangingDataFilter(pa, vald, param.EditValueConvertion)
                        Dim ttVal = editValue(0)
                        If editValue.Length() > 2 Then
                            If TypeOf (editValue(2)) Is ParameterAttribute Then
                                pa.DisplayFormat = CType(editValue(2), ParameterAttribute).DisplayFormat
                                pa.Unit = CType(editValue(2), ParameterAttribute).Unit
                                pa.Descriptor = CType(editValue(2), ParameterAttribute).Descriptor
                                pa.Ranges = CType(editValue(2), ParameterAttribute).Ranges
                                SetParameterAttribute(FdtId, pa)
                            End If
                        End If

                        ' For enumerators the stored value is the name of the entry whose index
                        ' equals the read value; with no match the numeric value is passed on
                        ' unchanged. A missing entry list marks failure but the value is still set
                        ' below.
                        If Me.mVariantList.Item(FdtId).dataType = "enumerator" Then
                            If TypeOf Me.mVariantList.Item(FdtId).GroupInVariant Is DeviceSchema.Fdt_EnumeratorVariable Then
                                Dim e As DeviceSchema.Fdt_EnumeratorVariable = DirectCast(Me.mVariantList.Item(FdtId).GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable)
                                If IsNothing(e.EnumeratorEntries(0).EnumeratorEntry) Then
                                    dataExchangeSuccess = False
                                Else

                                    For i As Integer = 0 To e.EnumeratorEntries(0).EnumeratorEntry.Length - 1
                                        If e.EnumeratorEntries(0).EnumeratorEntry(i).index = vald Then
                                            'variable set
                                            ttVal = e.EnumeratorEntries(0).EnumeratorEntry(i).name
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' A False result marks the upload failed but the loop continues with the
                        ' next parameter.
                        Dim res As Boolean = xpathVariables.Item(FdtId).SetValue(ttVal)
                        If Not res Then
                            dataExchangeSuccess = False
                            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter read value is incorrect. " & FdtId)
                            localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, "Warning: Parameter read value is incorrect. " & FdtId)
                        End If
                    End If

                    currentUploaded = currentUploaded + 1UI
                    Dim newTimeout As Integer = Environment.TickCount
                    If newTimeout - oldTimeout > 2000 Then
                        ' Percent of the sorted list processed, e.g. 15 of 60 gives 25.
                        Dim progress As Int16 = CShort(currentUploaded * 100L / tCount)
                        localEvent.OnProgress(mFdtInterfaceImpl.SystemTag, "Uploading", progress, True)
                        oldTimeout = newTimeout
                    End If
                Next

            Catch ex As Exception
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
                localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, "Upload Error.")
            End Try
        End SyncLock

        ' Runs after the lock is released and even when the upload failed, so the frame sees
        ' whatever values were stored.
        NotifyChanged()
        localEvent.OnProgress(mFdtInterfaceImpl.SystemTag, "Uploading", 0, False)
        ' A cancelled upload skips both the finish callback and the Uploaded event.
        If Not mCancelRequest Then
            localEvent.OnUploadFinished(invokeId, dataExchangeSuccess)
            If Not IsNothing(xpathVariables) Then
                Dim args = New LocalEventArgs(LocalEventArgs.EventNames.Uploaded)
                Dim pnList As String() = New String(xpathVariables.Count - 1) {}
                xpathVariables.Keys.CopyTo(pnList, 0)
                args.params = pnList
                mFdtInterfaceImpl.OnMyStateChanged(args)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Writes the selected parameters' table user values to the device, either by patching a bulk
    ''' memory image or one parameter at a time. "b031" and, for SJP1 or WJC1 types, the
    ''' SoftLockParams are deferred until after the loop and may need user confirmation.
    ''' xpathVariables starts as a copy of the selection and loses each name once written; the
    ''' Finally block reports the names left over. Unlike Upload, the finish callback is also sent
    ''' after a cancel or an exception.
    ''' </summary>
    Public Sub Download2(ByVal invokeId As String, ByVal xpath As Object)
        ' Without IDtmEvents support it returns before any callback, including OnDownloadFinished.
        If Not TypeOf mFdtInterfaceImpl.FdtContainer Is Fdt100.IDtmEvents Then
            Return
        End If
        Dim abortDownload As Boolean = False
        Dim softLockWarning As Boolean = False
        Dim dataExchangeSuccess As Boolean = True
        Dim b031pn As New INVInfoClass.ParamInfoTbl()
        Dim warningList As IDictionary(Of String, INVInfoClass.ParamInfoTbl) = New Dictionary(Of String, INVInfoClass.ParamInfoTbl)
        Dim reTryChk As IDictionary(Of String, String) = New Dictionary(Of String, String)
        Dim oldTimeout As Integer = Environment.TickCount
        Dim localEvent As Fdt100.IDtmEvents = CType(Me.mFdtInterfaceImpl.FdtContainer, Fdt100.IDtmEvents)
        Dim xpathVariablesOrigin As IDictionary(Of String, DeviceSchema.Fdt_Variant) = Nothing
        Dim xpathVariables As IDictionary(Of String, DeviceSchema.Fdt_Variant) = New Dictionary(Of String, DeviceSchema.Fdt_Variant)
        ' Set to True when the bulk image read or write fails; it stops the loop and skips the
        ' post-loop writes.
        Dim dataExchangeBoolean As Object = False
        Try
            localEvent.OnProgress(mFdtInterfaceImpl.SystemTag, "Downloading", 0, True)
            SyncLock Me
                Dim mainComm As DtmCommunication = Nothing
                For Each comm As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
                    If comm.Tag = "Main" Then
                        mainComm = comm
                    End If
                Next
                xpathVariablesOrigin = MakeSpecifiedList2(CType(xpath, String), Me.mParameter.Variables.GroupInDtmVariables)
                ' A separate copy so that removing written names never disturbs the original
                ' selection, which the Finally block still reports in full.
                xpathVariables = New Dictionary(Of String, DeviceSchema.Fdt_Variant)(xpathVariablesOrigin)
                Dim sorted As INVInfoClass.ParamInfoTbl() = Me.mFdtInterfaceImpl.InvInfoCls.SortOrderByPriority(xpathVariablesOrigin.Keys)
                Dim tCount As Integer = sorted.Length
                Dim isFastAccess As Boolean = False
                Dim allParamBytes As Byte() = Nothing
                Dim myInvInfo = mFdtInterfaceImpl.InvInfoCls
                ' The bulk path needs 50 or more selected parameters, a higher threshold than
                ' Upload's 20.
                If tCount >= 50 Then
                    isFastAccess = Me.mParamFastAccessEnable
                    Dim paramCount As Integer = CInt(((myInvInfo.INVInfo.ParamAddrMax2 - myInvInfo.INVInfo.ParamAddrMin2) / &HFD + 1) * &HFD)
                    Try

                        If isFastAccess Then
                            allParamBytes = mainComm.ReadAllEeprom()
                            If allParamBytes Is Nothing Then
                                isFastAccess = False
                                Me.UserMessageByFrameApp2( _
                                My.Resources.Strings.ParamHSAccessFailMessage, _
                                My.Resources.Strings.WindowTitleConfirmation + My.Resources.Strings.FuncMenuInvSave, _
                                DtmParameter.MsgType.messageExclamation, DtmParameter.ButtonsType.buttonsOk, DtmParameter.ButtonDefault.buttonOk)
                                dataExchangeBoolean = True
                                dataExchangeSuccess = False
                                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter Download failed. (Non-volatile memory read failed.)")
                                localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, "Error : Non-volatile memory Read failed.")

                            End If

                        End If
                    Catch ex As InvalidOperationException
                        isFastAccess = False
                        If ex.Message = "TransactionExecute" Then
                            'do nothing 
                            isFastAccess = False
                        Else
                            dataExchangeBoolean = True
                            dataExchangeSuccess = False
                            ' Rethrown to the outer Catch, so the loop never runs; Finally then
                            ' reports every selected name as not written.
                            Throw ex
                        End If
                    End Try
                End If
                For tIndex = 0 To tCount - 1 Step +1
                    ' On cancel or bulk failure the loop stops. With the bulk image in use,
                    ' nothing written so far has reached the device yet, so the remaining list is
                    ' reset to the full selection.
                    If mCancelRequest Or dataExchangeBoolean Then
                        If Not isFastAccess Then
                            Exit For
                        Else
                            xpathVariables = New Dictionary(Of String, DeviceSchema.Fdt_Variant)(xpathVariablesOrigin)
                            Exit For
                        End If
                    End If
                    ' Integer percent per iteration, e.g. item 10 of 40 gives 25.
                    Dim progress As Int16 = CShort(tIndex * 100 / tCount)
                    localEvent.OnProgress(mFdtInterfaceImpl.SystemTag, "Downloading", progress, True)
                    Dim dataReaded As Boolean = True
                    Dim pn As String = sorted(tIndex).Identifier
                    ' The value written is the user value from the sorted snapshot taken before
                    ' the loop.
                    Dim user As Double = sorted(tIndex).UserValue
                    'Software lock release does not go
                    If pn = "b031" Then
                        b031pn = sorted(tIndex)
                        Continue For
                    End If

                    If Me.mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
                        Dim dRet As Boolean = False
                        ' For SJP1 or WJC1 types every soft-lock parameter is deferred to
                        ' warningList and written after the loop.
                        For Each softLockParamId As String In mFdtInterfaceImpl.InvInfoCls.INVInfo.SoftLockParams
                            If pn = softLockParamId Then
                                warningList.Add(pn, sorted(tIndex))
                                dRet = True
                                Exit For
                            End If
                        Next
                        If dRet Then Continue For
                    End If

                    'UploadFailed param isn't download
                    If Not sorted(tIndex).Visible Then Continue For
                    'Invertor proparty param isn't donwload 
                    If sorted(tIndex).InverterProperty Then Continue For

                    ' Read-only parameters are traced and skipped without counting as failures;
                    ' the short sleep yields the thread between items.
                    If Not (sorted(tIndex).Write) Then
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter read only. " & pn)
                        Thread.Sleep(1)
                        Continue For
                    End If

                    Try
                        ' The four-argument check tests only range and permitted values, not
                        ' decimal digits. An out-of-range value is reported and skipped, and the
                        ' loop continues with the next parameter.
                        Dim seccessFlag As Boolean = Me.ErrorCheck(user, sorted(tIndex).MinValue, sorted(tIndex).MaxValue, sorted(tIndex).PermissionValue)
                        If Not seccessFlag Then

                            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter range error. " & pn)

                            Dim body As String = String.Format(My.Resources.Strings.DownloadFailed, pn)

                            localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, body)
                            abortDownload = True
                            Thread.Sleep(1)
                            Continue For
                        End If
                        Dim softlock As Boolean
                        Dim softlockReason As Integer
                        myInvInfo.GetsoftlockCheck(pn, softlock, softlockReason)
                        ' Skipped when softlock is False or a reason is returned; only a non-zero
                        ' reason is reported, so False with reason 0 skips silently.
                        If Not softlock Or softlockReason <> 0 Then
                            If softlockReason <> 0 Then
                                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter soft lock. " & pn)
                                Dim body As String = String.Format(My.Resources.Strings.DownloadFailed, pn)
                                localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, body)
                                softLockWarning = True
                            End If
                            Thread.Sleep(1)
                            Continue For
                        End If
                        If allParamBytes IsNot Nothing AndAlso isFastAccess Then
                            If sorted(tIndex).Address >= myInvInfo.INVInfo.ParamAddrMin2 AndAlso sorted(tIndex).Address < myInvInfo.INVInfo.ParamAddrMin2 + allParamBytes.Length Then
                                Dim data_index As Integer = CInt(sorted(tIndex).Address - myInvInfo.INVInfo.ParamAddrMin2)
                                ' The user value is scaled to the device's integer form, e.g.
                                ' 12.34 with 2 decimals gives 1234.
                                Dim buffer As Double = Round(sorted(tIndex).UserValue * Math.Pow(10, sorted(tIndex).DecimalPlaces), sorted(tIndex).DecimalPlaces)
                                Select Case (sorted(tIndex).Size)
                                    Case 1
                                        If (sorted(tIndex).MinValue < 0) Then
                                            ' A signed byte is stored as its two's-complement bit
                                            ' pattern: Hex of CSByte(-5) is "FB", and
                                            ' CByte("&HFB") gives 251.
                                            allParamBytes(data_index) = CByte("&H" & Hex(CSByte(buffer)))
                                            mIsParamDirty = True
                                        Else
                                            allParamBytes(data_index) = CByte("&H" & Hex(CByte(buffer)))
                                            mIsParamDirty = True
                                        End If

                                        ' The parameter now lives in the image, so it is no longer
                                        ' listed as unwritten; it reaches the device only when the
                                        ' image is written back after the loop.
                                        xpathVariables.Remove(sorted(tIndex).Identifier)
                                    Case 2
                                        Dim alldata As Byte() = New Byte(2) {}
                                        If (sorted(tIndex).MinValue < 0) Or (sorted(tIndex).ChangePointValue <> 0) Then
                                            GlobalModule.Int16ToByte(CShort(buffer), alldata, myInvInfo.INVInfo.EndianFlag, sorted(tIndex).ChangePointValue)
                                        Else
                                            GlobalModule.UInt16ToByte(CUShort(buffer), alldata, myInvInfo.INVInfo.EndianFlag, sorted(tIndex).ChangePointValue)
                                        End If
                                        ' Only the first two (or four, below) bytes produced by
                                        ' the converter are copied to the parameter's offset.
                                        Array.Copy(alldata, 0, allParamBytes, data_index, 2)
                                        mIsParamDirty = True
                                        xpathVariables.Remove(sorted(tIndex).Identifier)
                                    Case 4

                                        Dim alldata As Byte() = New Byte(4) {}
                                        If (sorted(tIndex).MinValue < 0) Or (sorted(tIndex).ChangePointValue <> 0) Then
                                            GlobalModule.Int32ToByte(CInt(buffer), alldata, myInvInfo.INVInfo.EndianFlag, sorted(tIndex).ChangePointValue)
                                        Else
                                            GlobalModule.UInt32ToByte(CUInt(buffer), alldata, myInvInfo.INVInfo.EndianFlag, sorted(tIndex).ChangePointValue)
                                        End If
                                        Array.Copy(alldata, 0, allParamBytes, data_index, 4)
                                        mIsParamDirty = True
                                        xpathVariables.Remove(sorted(tIndex).Identifier)
                                End Select
                                Dim fastPa As ParameterAttribute = GetParameterAttribute(pn)
                                fastPa.Status = "ok"
                                SetParameterAttribute(pn, fastPa)
                                ' Image-patched parameters skip the per-parameter write.
                                Continue For
                            End If
                        End If
                        Dim result As CommunicationResult = Nothing

                        Dim i1 As Integer = 1
                        ' Up to two write attempts; success marks the set dirty and removes the
                        ' name from the unwritten list.
                        Do

                            result = mainComm.WriteParamForDownload(pn, user, False)
                            If Not result Is Nothing And result.Success Then
                                mIsParamDirty = True
                                xpathVariables.Remove(pn)
                                Exit Do
                            End If

                            i1 += 1
                            If (i1 > 2) Then Exit Do
                        Loop
                        Dim pa As ParameterAttribute = GetParameterAttribute(pn)
                        pa.Status = "ok"

                        ' Modbus exception 33 marks the parameter "error" and is traced as out of
                        ' range. For relation-loop parameters, the first failure of a name is only
                        ' recorded in reTryChk and a failure of a name already recorded is
                        ' reported and cleared. Other parameters are reported unless the code is
                        ' 2.
                        If Not result Is Nothing And result.Descriptor = "ModbusException" Then
                            Dim str1 As String = "Warning: Parameter Download failed. "
                            Select Case result.ErrorCode
                                Case 33
                                    pa.Status = "error"
                                    str1 = "Warning: Out of range. "
                            End Select
                            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, str1 + pn + " error=" & result.ErrorCode.ToString())
                            If Me.mFdtInterfaceImpl.InvInfoCls.IsRelationLoop(pn) Then
                                If reTryChk.Keys.Contains(pn) Then
                                    Dim body As String = String.Format(My.Resources.Strings.DownloadFailed, pn)

                                    localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, body)
                                    reTryChk.Remove(pn)
                                Else
                                    reTryChk.Add(pn, str1)
                                End If
                            Else

                                If result.ErrorCode <> 2 Then
                                    Dim body As String = String.Format(My.Resources.Strings.DownloadFailed, pn)

                                    localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, body)
                                End If
                            End If
                        End If
                        ' The attribute is written back even after a failed write, carrying "ok"
                        ' unless error code 33 changed it.
                        SetParameterAttribute(pn, pa)

                    Catch ex As Exception
                        SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
                        ' An exception for one parameter marks the whole download failed and
                        ' reports that name, but the loop goes on.
                        dataReaded = False
                    End Try


                    If Not dataReaded Then
                        dataExchangeSuccess = False
                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter Download failed. " & pn)
                        Dim body As String = String.Format(My.Resources.Strings.DownloadFailed, pn)

                        localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, body)
                    End If

                Next

                ' The deferred writes, save and image write-back run only when the download was
                ' neither cancelled nor stopped by a bulk failure.
                If Not mCancelRequest And Not dataExchangeBoolean Then
                    'Invertor software lock Neutralization
                    If b031pn.Identifier = "b031" Then
                        Dim softLockCancelUserValue As Double = b031pn.UserValue
                        ' b031 is written when its value is 2 or differs from the interface's
                        ' SoftLock value. If b037 is known and reads non-zero from the device, the
                        ' user must confirm first; an unknown b037 or a failed read counts as 0
                        ' and needs no confirmation.
                        If (softLockCancelUserValue = 2) Or (softLockCancelUserValue <> Me.mFdtInterfaceImpl.SoftLock) Then
                            Dim d037value As Double = 0.0
                            Dim d037pn = "b037"
                            Dim d037pn1 As Integer = Me.mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(d037pn)
                            If d037pn1 < 0 Then
                                d037value = 0
                            Else
                                Dim readValue As Double
                                If mainComm.CommandRun(BasicCommunication.Commands.GetData, d037pn, readValue) Then
                                    d037value = readValue
                                End If
                            End If

                            Dim sllock As MsgBoxResult = MsgBoxResult.Ok
                            If d037value <> 0 Then
                                Dim message = String.Format(My.Resources.Strings.SoftLockWriteCheck, "b031", "b037", "b031")
                                sllock = MsgBox(message, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal)
                            End If

                            If sllock = MsgBoxResult.Ok Then
                                Dim j1 As Integer = 1
                                Do
                                    ' Up to two SetData attempts; success marks the set dirty and
                                    ' removes b031 from the unwritten list.
                                    If mainComm.CommandRun(BasicCommunication.Commands.SetData, "b031", softLockCancelUserValue) Then
                                        mIsParamDirty = True
                                        xpathVariables.Remove("b031")
                                        Exit Do
                                    End If
                                    j1 += 1
                                    If (j1 > 2) Then Exit Do
                                Loop
                            End If
                        End If
                    End If


                    If Me.mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
                        Dim sllock As MsgBoxResult = MsgBoxResult.Ok
                        Dim defaultpn = "UA-10"
                        Dim softLockDoubleParameterList As List(Of String) = New List(Of String)
                        For Each softLockParamId As String In mFdtInterfaceImpl.InvInfoCls.INVInfo.SoftLockParams
                            softLockDoubleParameterList.Add(softLockParamId)
                        Next
                        ' SoftLockParams must hold at least two names for these types; the first
                        ' two are used as the pair.
                        Dim pnfirst As String = softLockDoubleParameterList(0)
                        Dim pnsecond As String = softLockDoubleParameterList(1)
                        ' If either deferred name was selected, UA-10 is read from the device, and
                        ' a non-zero value asks the user to confirm; Cancel blocks both writes
                        ' below.
                        If warningList.Keys.Contains(pnfirst) Or warningList.Keys.Contains(pnsecond) Then
                            Dim d037value As Double = 0.0
                            Dim d037pn As Integer = Me.mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(defaultpn)
                            If d037pn < 0 Then
                                d037value = 0
                            Else
                                Dim readValue As Double
                                If mainComm.CommandRun(BasicCommunication.Commands.GetData, defaultpn, readValue) Then
                                    d037value = readValue
                                End If
                            End If


                            If d037value <> 0 Then
                                Dim message = String.Format(My.Resources.Strings.SoftLockWriteCheck, pnfirst + "," + pnsecond, defaultpn, pnfirst + "," + pnsecond)
                                sllock = MsgBox(message, MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.SystemModal)
                            End If
                        End If

                        ' The second name is written before the first. It is refused with a
                        ' message when the interface's SoftLock equals 1, while the first name
                        ' below is written regardless of SoftLock. Each gets a single attempt.
                        If warningList.Keys.Contains(pnsecond) Then
                            If Me.mFdtInterfaceImpl.SoftLock = 1 Then
                                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter soft lock. " & pnsecond)
                                Dim body As String = String.Format(My.Resources.Strings.DownloadFailed, pnsecond)

                                localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, body)
                            Else
                                If sllock = MsgBoxResult.Ok Then
                                    Dim j1 As Integer = 1
                                    If mainComm.CommandRun(BasicCommunication.Commands.SetData, pnsecond, warningList(pnsecond).UserValue) Then
                                        mIsParamDirty = True
                                        xpathVariables.Remove(pnsecond)
                                    Else
                                        SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter Download failed. " & pnsecond)
                                        Dim body As String = String.Format(My.Resources.Strings.DownloadFailed, pnsecond)

                                        localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, body)
                                    End If
                                End If
                            End If

                        End If

                        If warningList.Keys.Contains(pnfirst) Then
                            If sllock = MsgBoxResult.Ok Then
                                Dim j1 As Integer = 1
                                If mainComm.CommandRun(BasicCommunication.Commands.SetData, pnfirst, warningList(pnfirst).UserValue) Then
                                    mIsParamDirty = True
                                    xpathVariables.Remove(pnfirst)
                                Else
                                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter Download failed. " & pnfirst)
                                    Dim body As String = String.Format(My.Resources.Strings.DownloadFailed, pnfirst)

                                    localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, body)
                                End If
                            End If
                        End If

                        ' When Ub-05 was part of this download, its table value is forced to 0,
                        ' its status set "ok" and, for enumerators, its stored variant set to the
                        ' entry whose index is 0, since value is a fresh Double.
                        Dim unitParam = "Ub-05"
                        For Each param As INVInfoClass.ParamInfoTbl In sorted
                            If param.Identifier = unitParam Then
                                Dim index = Me.mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(unitParam)
                                Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).UserValue = 0
                                Dim pa As ParameterAttribute = GetParameterAttribute(unitParam)
                                pa.Status = "ok"
                                SetParameterAttribute(unitParam, pa)
                                Dim oldvalue
                                oldvalue = 0
                                If mVariantList(unitParam).dataType <> "enumerator" Then
                                    Exit For

                                Else
                                    Dim value As Double
                                    If TypeOf mVariantList(unitParam).GroupInVariant Is DeviceSchema.Fdt_EnumeratorVariable Then
                                        Dim e As DeviceSchema.Fdt_EnumeratorVariable = DirectCast(mVariantList(unitParam).GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable)

                                        For i As Integer = 0 To e.EnumeratorEntries(0).EnumeratorEntry.Length - 1
                                            If e.EnumeratorEntries(0).EnumeratorEntry(i).index = value Then
                                                oldvalue = e.EnumeratorEntries(0).EnumeratorEntry(i).name
                                                ' Set through the original selection, whose variants
                                                ' are the stored ones, so the data set shows the
                                                ' forced value.
                                                Dim bool = xpathVariablesOrigin(unitParam).SetValue(oldvalue)
                                                If Not bool Then
                                                    dataExchangeSuccess = False
                                                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter read value is incorrect. " & unitParam)
                                                    localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, "Warning: Parameter read value is incorrect. " & unitParam)
                                                End If
                                                Exit For
                                            End If
                                        Next

                                    End If
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ' With the bulk image, CommandRun(4) is sent without asking, up to three
                    ' attempts, before the image itself is written back below. Otherwise the frame
                    ' asks Yes/No: Yes with an overall success sends it, No with success clears
                    ' the dirty flag, and after any failure the flag stays set.
                    If mIsParamDirty Then
                        Dim saveResult As String
                        If allParamBytes IsNot Nothing AndAlso isFastAccess Then

                            Dim i1 As Integer = 0
                            Do
                                If mainComm.CommandRun(4) Then Exit Do
                                i1 += 1
                                If (i1 > 2) Then Exit Do
                            Loop

                        Else
                            saveResult = Me.UserMessageByFrameApp(My.Resources.Strings.SaveCheck, My.Resources.Strings.WindowTitleConfirmation + My.Resources.Strings.FuncMenuInvSave)
                            If (dataExchangeSuccess) And (saveResult = "buttonYes") Then
                                Dim j1 As Integer = 0
                                Do
                                    If mainComm.CommandRun(4) Then Exit Do
                                    j1 += 1
                                    If (j1 > 2) Then Exit Do
                                Loop
                                'save
                            ElseIf (dataExchangeSuccess) And (saveResult = "buttonNo") Then
                                mIsParamDirty = False
                            End If
                        End If
                    End If

                    If allParamBytes IsNot Nothing AndAlso isFastAccess Then
                        ' The write-back must report the image's full length; any other count is
                        ' treated as failure and every selected name is reported as unwritten.
                        Dim r = mainComm.WriteAllEeprom(allParamBytes)
                        If r <> allParamBytes.Length Then
                            Me.UserMessageByFrameApp2( _
                            My.Resources.Strings.ParamHSAccessFailMessage, _
                            My.Resources.Strings.WindowTitleConfirmation + My.Resources.Strings.FuncMenuInvSave, _
                            DtmParameter.MsgType.messageExclamation, DtmParameter.ButtonsType.buttonsOk, DtmParameter.ButtonDefault.buttonOk)
                            dataExchangeBoolean = True
                            dataExchangeSuccess = False
                            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Warning: Parameter Download failed. (Non-volatile memory write failed.)")
                            localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, "Error : Non-volatile memory Write failed.")
                            xpathVariables = New Dictionary(Of String, DeviceSchema.Fdt_Variant)(xpathVariablesOrigin)

                        End If
                    End If
                    'finished
                Else
                    ' On cancel or bulk failure the pending changes are not saved.
                    mIsParamDirty = False
                End If
            End SyncLock

            ' Only a completed download notifies the frame; Return still passes through Finally.
            NotifyChanged()
            Return
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + vbCrLf + ex.StackTrace)
            dataExchangeSuccess = False
        Finally
            ' Always runs: sends a config line, then the names still unwritten in batches of 100,
            ' e.g. 250 names go out after the 100th, 200th and 250th. It then sends the finish
            ' callback with the overall result and raises the Dowinloaded event with every
            ' selected name.
            Dim tmpLogMsg = "{{{HideText"
            Dim total As Integer = xpathVariables.Count()
            Dim track As Integer = 0
            localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, "{{{HideText,LogicDLParamsS=Negative,LogicDLParamsF=Negative}}}control : Parameter Download config info.")
            For Each DLVarName As String In xpathVariables.Keys()
                track = track + 1
                tmpLogMsg = tmpLogMsg + ",DLParam=" + DLVarName
                If ((track Mod 100 = 0) Or (track = total)) Then
                    tmpLogMsg = tmpLogMsg + "}}}control : Parameter Download result info."
                    localEvent.OnErrorMessage(mFdtInterfaceImpl.SystemTag, tmpLogMsg)
                    tmpLogMsg = "{{{HideText"
                End If
            Next
            localEvent.OnDownloadFinished(invokeId, dataExchangeSuccess)
            localEvent.OnProgress(mFdtInterfaceImpl.SystemTag, "Downloading", 0, False)

            If Not IsNothing(xpathVariablesOrigin) Then
                Dim args = New LocalEventArgs(LocalEventArgs.EventNames.Dowinloaded)
                Dim pnList As String() = New String(xpathVariablesOrigin.Count - 1) {}
                xpathVariablesOrigin.Keys.CopyTo(pnList, 0)
                args.params = pnList
                mFdtInterfaceImpl.OnMyStateChanged(args)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' Both templates are filled by plain text replacement. Only double quotes in the message are
    ''' changed to single quotes, so the title must not contain a double quote or the markup breaks.
    ''' </summary>
    Dim usermsgTemplate As String = "<FDT xmlns=""x-schema:FDTUserMessageSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><FDTUserMessage messageType=""messageQuestion"" messageButtons=""buttonsYesNo"" messageDefault=""buttonNo"" title=""@title@""><TextLine fdt:string=""@message@""/></FDTUserMessage></FDT>"
    Dim usermsgTemplate2 As String = "<FDT xmlns=""x-schema:FDTUserMessageSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><FDTUserMessage messageType=""@type@"" messageButtons=""@buttons@"" messageDefault=""@button_default@"" title=""@title@""><TextLine fdt:string=""@message@""/></FDTUserMessage></FDT>"
    ''' <summary>
    ''' Shows a Yes/No question (default No) through the frame's IFdtDialog and returns the
    ''' resultMessage attribute of the reply, such as "buttonYes" or "buttonNo", which Download2
    ''' compares against. It returns an empty string when the reply has no such attribute.
    ''' </summary>
    Public Function UserMessageByFrameApp(ByVal message As String, ByVal title As String) As String
        Dim resultMessage As String = String.Empty


        message = message.Replace("""", "'")
        Dim xmlText As Object = usermsgTemplate.Replace("@title@", title)
        xmlText = xmlText.Replace("@message@", message)
        Dim resultText = CType(mFdtInterfaceImpl.FdtContainer, Fdt100.IFdtDialog).UserDialog(mFdtInterfaceImpl.SystemTag, CStr(xmlText))
        Dim reg As Regex = New Regex("resultMessage=""([^""]*)""", RegexOptions.CultureInvariant)
        Dim match As Match = reg.Match(resultText)
        If (match.Success And match.Groups.Count >= 2) Then
            resultMessage = match.Groups(1).Value
        End If
        Return resultMessage
    End Function


    ''' <summary>
    ''' Member names are put into the dialog markup with ToString, so they must match the schema's
    ''' attribute values exactly; renaming a member changes the dialog request.
    ''' </summary>
    Public Enum MsgType
        messageExclamation
        messageInformation
        messageQuestion
        messageStop
    End Enum

    Public Enum ButtonsType
        buttonsAbortRetryIgnore
        buttonsOk
        buttonsOkCancel
        buttonsRetryCancel
        buttonsYesNo
        buttonsYesNoCancel
    End Enum

    Public Enum ButtonDefault
        buttonAbort
        buttonRetry
        buttonIgnore
        buttonOk
        buttonCancel
        buttonYes
        buttonNo
    End Enum

    ''' <summary>
    ''' Same dialog round trip as UserMessageByFrameApp, with message type, buttons and default
    ''' button taken from the enum names.
    ''' </summary>
    Public Function UserMessageByFrameApp2(ByVal message As String, ByVal title As String, ByVal msgType As DtmParameter.MsgType, ByVal btns As ButtonsType, ByVal btnDflt As ButtonDefault) As String
        Dim resultMessage As String = String.Empty


        message = message.Replace("""", "'")
        Dim xmlText As Object = usermsgTemplate2.Replace("@title@", title)
        xmlText = xmlText.Replace("@type@", msgType.ToString())
        xmlText = xmlText.Replace("@message@", message)
        xmlText = xmlText.Replace("@buttons@", btns.ToString())
        xmlText = xmlText.Replace("@button_default@", btnDflt.ToString())
        Dim resultText = CType(mFdtInterfaceImpl.FdtContainer, Fdt100.IFdtDialog).UserDialog(mFdtInterfaceImpl.SystemTag, CStr(xmlText))
        Dim reg As Regex = New Regex("resultMessage=""([^""]*)""", RegexOptions.CultureInvariant)
        Dim match As Match = reg.Match(resultText)
        If (match.Success And match.Groups.Count >= 2) Then
            resultMessage = match.Groups(1).Value
        End If
        Return resultMessage
    End Function
    ''' <summary>
    ''' Rebuilds the selectable-value list of each enumerator variant in the given instance and
    ''' writes the attributes to this instance. The current value comes from the given instance
    ''' (entry name mapped to index, DefValue when no name matches) and is passed to CheckComboList.
    ''' A table value is dropped when CheckComboList returns True, or when it lies outside Min and
    ''' Max without being a permitted value. Errors are reported per name and the loop continues.
    ''' </summary>
    Public Sub ChangeValueList(ByVal mParameter As DtmParameter)

        For Each pn As String In mParameter.mVariantList.Keys
            Try
                Dim ret As Boolean
                Dim index = Me.mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(pn)
                Dim pa As ParameterAttribute = GetParameterAttribute(pn)
                ' The parameter named mParameter is a DtmParameter and hides the tree field of the
                ' same name inside this method.
                Dim value = mParameter.mVariantList(pn).ToValue()
                If mParameter.mVariantList(pn).dataType = "enumerator" Then
                    If TypeOf mParameter.mVariantList(pn).GroupInVariant Is DeviceSchema.Fdt_EnumeratorVariable Then
                        Dim e As DeviceSchema.Fdt_EnumeratorVariable = DirectCast(mParameter.mVariantList(pn).GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable)

                        ' Variants without an entry list have nothing to rebuild and are skipped.
                        If IsNothing(e.EnumeratorEntries(0).EnumeratorEntry) Then
                            Continue For
                        End If
                        Dim keepValue = value
                        value = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).DefValue
                        For i As Integer = 0 To e.EnumeratorEntries(0).EnumeratorEntry.Length - 1
                            If e.EnumeratorEntries(0).EnumeratorEntry(i).name = keepValue Then
                                value = e.EnumeratorEntries(0).EnumeratorEntry(i).index
                                Exit For
                            End If
                        Next

                    End If

                    ' Only parameters with a ListRelationID get a rebuilt list; the others are
                    ' written back with their existing values.
                    If (Not IsNothing(Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ListRelationID)) Then
                        pa.ValueList.Clear()
                        For i As Integer = 0 To Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values.Length - 1
                            ret = Me.mFdtInterfaceImpl.InvInfoCls.CheckComboList(pn, Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i), value)
                            If ret Then
                                Continue For
                            End If
                            If Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i) < Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).MinValue Or Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).MaxValue < Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i) Then
                                Dim writable As Boolean
                                writable = False
                                If Not IsNothing(Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).PermissionValue) Then
                                    For pp As Integer = 0 To Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).PermissionValue.Length - 1
                                        If Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).PermissionValue(pp) = Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i) Then
                                            writable = True
                                        End If

                                    Next
                                End If
                                If Not writable Then
                                    Continue For
                                End If
                            End If
                            If Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).DisplayKind = "Menu" Then
                                ' Menu labels starting with "&H" lose that prefix, so "&H1A" is
                                ' listed as "1A".
                                If Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings(i).StartsWith("&H") Then
                                    pa.ValueList.Add(Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings(i).Substring(2), Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i))
                                Else
                                    pa.ValueList.Add(Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings(i), Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i))
                                End If
                            Else
                                pa.ValueList.Add(Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Strings(i), Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i))
                            End If


                        Next

                    End If
                    ' Non-enumerator variants are never written back by this method.
                    ret = SetParameterAttribute(pn, pa)

                End If
            Catch ex As Exception
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, "ChangeValueList error pn:" & pn & vbCrLf & ex.Message & ex.StackTrace)
                DirectCast(mFdtInterfaceImpl.FdtContainer, Fdt100.IDtmEvents).OnErrorMessage(mFdtInterfaceImpl.SystemTag, "unknown error, the selectable value of parameter " & pn)
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Single-name form of ChangeValueList with the same mapping and filtering, ending early when
    ''' the variant has no entry list. Errors are reported instead of thrown.
    ''' </summary>
    Public Sub ChangeValueListPn(ByVal mParameter As DtmParameter, ByVal pn As String)
        Try
            Dim ret As Boolean
            Dim index = Me.mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(pn)
            Dim pa As ParameterAttribute = GetParameterAttribute(pn)
            Dim value = mParameter.mVariantList(pn).ToValue()
            If mParameter.mVariantList(pn).dataType = "enumerator" Then
                If TypeOf mParameter.mVariantList(pn).GroupInVariant Is DeviceSchema.Fdt_EnumeratorVariable Then
                    Dim e As DeviceSchema.Fdt_EnumeratorVariable = DirectCast(mParameter.mVariantList(pn).GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable)

                    If IsNothing(e.EnumeratorEntries(0).EnumeratorEntry) Then
                        Return
                    End If
                    Dim keepValue = value
                    value = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).DefValue
                    For i As Integer = 0 To e.EnumeratorEntries(0).EnumeratorEntry.Length - 1
                        If e.EnumeratorEntries(0).EnumeratorEntry(i).name = keepValue Then
                            value = e.EnumeratorEntries(0).EnumeratorEntry(i).index
                            Exit For
                        End If
                    Next

                End If

                If (Not IsNothing(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ListRelationID)) Then
                    pa.ValueList.Clear()
                    For i As Integer = 0 To mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values.Length - 1
                        ret = mFdtInterfaceImpl.InvInfoCls.CheckComboList(pn, mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i), value)
                        If ret Then
                            Continue For
                        End If
                        If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i) < mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).MinValue Or mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).MaxValue < mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i) Then
                            Dim writable As Boolean
                            writable = False
                            If Not IsNothing(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).PermissionValue) Then
                                For pp As Integer = 0 To mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).PermissionValue.Length - 1
                                    If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).PermissionValue(pp) = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i) Then
                                        writable = True
                                    End If

                                Next
                            End If
                            If Not writable Then
                                Continue For
                            End If
                        End If
                        If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).DisplayKind = "Menu" Then
                            If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings(i).StartsWith("&H") Then
                                pa.ValueList.Add(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings(i).Substring(2), mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i))
                            Else
                                pa.ValueList.Add(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).ValueStrings(i), mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i))
                            End If
                        Else
                            pa.ValueList.Add(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Strings(i), mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(index).Values(i))
                        End If


                    Next

                End If
                ret = SetParameterAttribute(pn, pa)

            End If
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "ChangeValueListPn error pn:" & pn)
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            DirectCast(mFdtInterfaceImpl.FdtContainer, Fdt100.IDtmEvents).OnErrorMessage(mFdtInterfaceImpl.SystemTag, "ChangeValueListPn error pn:" & pn)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the entry with the given index in the variant reached through
    ''' mFdtInterfaceImpl.Parameter, and sets this instance's variant of the same name to that
    ''' entry's name. Returns False when no entry has that index, and throws if the variant is not
    ''' an enumerator.
    ''' </summary>
    Public Function EnumeratorSet(ByVal id As String, ByVal index As Integer) As Boolean

        Dim att As ParameterAttribute = GetParameterAttribute(id)

        Dim evar = CType(Me.mFdtInterfaceImpl.Parameter.VariantList(id).GroupInVariant, DeviceSchema.Fdt_EnumeratorVariable)
        att.UserValue = evar.Variable.EnumeratorEntry.index
        For Each ee1 As DeviceSchema.Fdt_EnumeratorEntries In evar.EnumeratorEntries
            For Each ee2 As DeviceSchema.Fdt_EnumeratorEntry In ee1.EnumeratorEntry
                If ee2.index = index Then
                    Me.VariantList(id).SetValue(ee2.name)
                    Return True
                End If
            Next
        Next
        Return False

    End Function


    ''' <summary>
    ''' Every table entry needs a matching variable, since a missing one makes GetParameterAttribute
    ''' return Nothing and the status assignment in ParameterStatusSet throw.
    ''' </summary>
    Public Sub AllParameterStatusSet()
        For i = 0 To Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo.Length - 1
            ParameterStatusSet(i)
        Next
    End Sub
    ''' <summary>
    ''' Re-derives status and access from the table: invisible parameters become "invalid" and an
    ''' "invalid" one becomes "ok" when visible again, while "warning" and "error" are kept. Any
    ''' AccessType other than "ReadWrite" becomes read-only.
    ''' </summary>
    Public Sub ParameterStatusSet(ByVal idIndex As Integer)
        Dim att As ParameterAttribute = GetParameterAttribute(Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(idIndex).Identifier)

        If Not Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(idIndex).Visible Then
            att.Status = "invalid"
        ElseIf att.Status = "invalid" Then
            att.Status = "ok"
        End If
        If Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(idIndex).AccessType = "ReadWrite" Then
            att.Read = "1"
            att.Write = "1"
        Else
            att.Read = "1"
            att.Write = "0"
        End If
        Me.SetParameterAttribute(Me.mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(idIndex).Identifier, att)
    End Sub
    ''' <summary>
    ''' Adds a decimal-digit check to the range check. 12.345 with 2 allowed decimals splits into
    ''' "12" and "345", and three digits fail. ToString uses the current culture, so with a comma
    ''' separator no "." is found and the digit check passes.
    ''' </summary>
    Public Function ErrorCheck(ByVal chkv As Double, ByVal min As Double, ByVal max As Double, ByVal pv() As Double, ByVal dcP As Integer) As Boolean

        Dim e1 = ErrorCheck(chkv, min, max, pv)

        If e1 Then
            Dim value1 = chkv.ToString.Split(New Char() {"."c})
            If Not IsNothing(value1) AndAlso value1.Length() = 2 Then
                If value1(1).Length() > dcP Then
                    e1 = False
                End If
            End If
        End If
        Return e1
    End Function
    ''' <summary>
    ''' Permitted values pass even outside the range. With Min 0, Max 100 and permitted {255}, the
    ''' value 255 passes and 101 fails; a Nothing list means only the range applies.
    ''' </summary>
    Public Function ErrorCheck(ByVal chkv As Double, ByVal min As Double, ByVal max As Double, ByVal pv() As Double) As Boolean

        If Not IsNothing(pv) Then
            For j As Integer = 0 To pv.Length - 1
                If chkv = pv(j) Then
                    Return True
                End If
            Next
        End If
        If (min <= chkv) And (chkv <= max) Then
            ErrorCheck = True
        Else
            ErrorCheck = False
        End If
        Return ErrorCheck
    End Function

    ''' <summary>
    ''' Builds a complete tree from the INVInfo table with default bus settings: slave address 1, a
    ''' USB group and a TCP group on port 502. It then generates the exported variables, installs
    ''' the tree and rebuilds both indexes. Parameters whose menu value is invalid are listed in an
    ''' error box first, and any exception is rethrown as ArgumentException. FdtInterface must
    ''' already be set, since the type check and device name come from it.
    ''' </summary>
    Public Sub Init2(ByVal targetInv As INVInfoClass)
        Try

            Dim info As INVInfoClass.INVInfoTbl = targetInv.INVInfo
            Dim pnList As IList(Of String) = New List(Of String)
            Dim mPrtcl As New DeviceSchema.DTMParameterSchema
            Dim mFdt As New DeviceSchema.DTMParameterSchemaFDT

            mPrtcl.Items = New Object() {mFdt}

            mFdt.dataSetState = "default"
            mFdt.modifiedInDevice = 0
            mFdt.modifiedInDeviceSpecified = True
            mFdt.storageState = "persistent"
            Dim nowDevType As New DeviceSchema.Fdt_DtmDeviceType
            mFdt.DtmDeviceType = nowDevType
            Dim dtmDev As New DeviceSchema.DTMParameterSchemaDtmDevice
            mFdt.DtmDevice = dtmDev
            dtmDev.tag = "VB.NET.DTM"
            dtmDev.readAccess = 1
            dtmDev.readAccessSpecified = True
            dtmDev.writeAccess = 0
            dtmDev.writeAccessSpecified = True
            Dim dtmBusInfo As New DeviceSchema.DTMParameterSchemaBusInformation
            Dim dtmSlvAddr As New DeviceSchema.DTMParameterSchemaSlaveAddress
            Dim dtmUserDefUsb = New DeviceSchema.DTMParameterSchemaUserDefinedBus
            Dim dtmUserDefTCP = New DeviceSchema.DTMParameterSchemaUserDefinedBus
            dtmDev.BusInformation = New DeviceSchema.DTMParameterSchemaBusInformation() {dtmBusInfo}
            ' The three bus entries share one BusInformation block, so the UserDefinedBus setters
            ' can mirror either group's address into this SlaveAddress entry.
            dtmBusInfo.GroupInBusInformation = New Object() {dtmSlvAddr, dtmUserDefUsb, dtmUserDefTCP}
            dtmSlvAddr.slaveAddress = 1UI
            dtmSlvAddr.slaveAddressSpecified = True
            dtmSlvAddr.readAccess = 1
            dtmSlvAddr.readAccessSpecified = True
            dtmSlvAddr.writeAccess = 1
            dtmSlvAddr.writeAccessSpecified = True
            Dim mobususb = New DeviceSchema.HITModbusAddressSchemaModbusUSB()

            dtmUserDefUsb.GroupInUserDefinedBus = mobususb
            ' The USB slave identifier depends only on whether the device is of SJP1 or WJC1 type.
            If Me.mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
                mobususb.slaveId = "1188/207/000000000001"
            Else
                mobususb.slaveId = "1188/141/000000000001"
            End If
            mobususb.slaveAddress = CByte(1)
            mobususb.slaveAddressSpecified = True
            mobususb.usbHeader = New Byte() {&H1, &H0, &H0}
            Dim modbustcp = New DeviceSchema.HITModbusAddressSchemaModbusTCP()

            dtmUserDefTCP.GroupInUserDefinedBus = modbustcp
            modbustcp.tcpAddress = ""
            modbustcp.tcpPort = 502US
            modbustcp.tcpPortSpecified = True
            modbustcp.slaveAddress = CByte(&HFF)
            modbustcp.slaveAddressSpecified = True
            ' pnList collects the names of visible menu parameters whose user value is not one of
            ' their menu values.
            dtmDev.ExportedVariables = GenerateExportedVariable(targetInv, pnList)
            ' The message lists at most ten names: the loop appends names 1 to 9 after the first
            ' and then ",...", even when exactly ten exist. Twelve names show the first ten and
            ' ",...", with the count 12 given separately.
            If (pnList.Count > 0) Then
                Dim outputText = pnList.Item(0)
                For i1 = 1 To pnList.Count - 1
                    outputText &= "," & pnList.Item(i1)
                    If i1 >= 9 Then
                        outputText &= ",..."
                        Exit For
                    End If
                Next
                Dim alertMessage = String.Format(My.Resources.Strings.ErrorParamToXML, mFdtInterfaceImpl.DeviceName, outputText, CStr(pnList.Count()))
                MessageBox.Show(alertMessage, mFdtInterfaceImpl.DeviceName, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            End If

            ' The new tree is installed only after generation succeeded, so a failure above leaves
            ' the previous tree and indexes in place.
            Me.mParameter = mPrtcl
            mParameter.Reflesh()
            mVariableList = New Dictionary(Of String, DeviceSchema.Fdt_DtmVariable)
            mVariantList = New Dictionary(Of String, DeviceSchema.Fdt_Variant)

            MakeList((mParameter.Variables.GroupInDtmVariables), mVariableList, mVariantList)

        Catch ex As Exception

            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            Throw New ArgumentException("unknown data type in the inverter parameter property.")
        End Try

    End Sub

    ''' <summary>
    ''' Generates one "Inverter" variable group holding one subgroup per run of table entries with
    ''' the same group name, each with one variable per entry. A new run starts wherever a non-empty
    ''' group name differs, ignoring case, from the previous one; entries with an empty group name
    ''' join the current run, and entries before the first named one are left out. Names
    ''' "F","F","","A" give runs {0,1,2} and {3}.
    ''' </summary>
    Private Function GenerateExportedVariable(ByVal targetInv As INVInfoClass, ByVal errorItems As IList(Of String)) As DeviceSchema.DTMParameterSchemaExportedVariables()
        Dim info As INVInfoClass.INVInfoTbl = targetInv.INVInfo
        Dim groupStartAt As IList(Of IList(Of Integer)) = New List(Of IList(Of Integer))
        Dim newGroup As IList(Of Integer) = Nothing
        Dim keepGroupName As String = String.Empty
        For index As Integer = 0 To info.ParamInfo.Length - 1
            Dim groupName As String = info.ParamInfo(index).GroupName
            If Not String.IsNullOrEmpty(groupName) AndAlso Not groupName.Equals(keepGroupName, StringComparison.InvariantCultureIgnoreCase) Then
                newGroup = New List(Of Integer)
                groupStartAt.Add(newGroup)
                keepGroupName = groupName
            End If
            If Not IsNothing(newGroup) Then
                newGroup.Add(index)
            End If
        Next

        Dim mDTMParameterSchemaExportVars = New DeviceSchema.DTMParameterSchemaExportedVariables()
        Dim mFdtDtmVariables = New DeviceSchema.Fdt_DtmVariables()
        mDTMParameterSchemaExportVars.DtmVariables = mFdtDtmVariables
        mFdtDtmVariables.name = "Inverter"
        Dim mFdtDtmVariables_GroupInDtmVariables(groupStartAt.Count - 1) As Object
        mFdtDtmVariables.GroupInDtmVariables = mFdtDtmVariables_GroupInDtmVariables
        For i1 = 0 To groupStartAt.Count - 1
            newGroup = groupStartAt(i1)
            Dim mFdtDtmVariables1 = New DeviceSchema.Fdt_DtmVariables()
            mFdtDtmVariables_GroupInDtmVariables(i1) = mFdtDtmVariables1
            mFdtDtmVariables1.name = info.ParamInfo(newGroup(0)).GroupName
            Dim groupList = New Object(groupStartAt(i1).Count - 1) {}
            mFdtDtmVariables1.GroupInDtmVariables = groupList
            For index1 = 0 To newGroup.Count - 1
                Dim param As INVInfoClass.ParamInfoTbl = info.ParamInfo(newGroup(index1))
                Dim uV = param.UserValue

                Dim pa As New ParameterAttribute()
                pa.Name = param.Identifier
                pa.Unit = param.Unit
                pa.ByteLength = param.Size
                ' The edit conversion can return a replacement table entry as its second element
                ' (when the result has more than two elements); that entry then supplies limits,
                ' menus and format for this variable.
                Dim editValue() As Object = targetInv.ExchangingDataFilter(pa, uV, param.EditValueConvertion)
                If editValue.Length() > 2 Then
                    If TypeOf (editValue(1)) Is INVInfoClass.ParamInfoTbl Then
                        param = CType(editValue(1), INVInfoClass.ParamInfoTbl)
                    End If
                End If
                Dim mFdtDtmVariable = New DeviceSchema.Fdt_DtmVariable()
                groupList(index1) = mFdtDtmVariable
                Dim mFdtRanges = New DeviceSchema.Fdt_Ranges()
                mFdtDtmVariable.Ranges = New DeviceSchema.Fdt_Ranges() {mFdtRanges}
                mFdtRanges.readAccess = 1
                mFdtRanges.readAccessSpecified = True
                mFdtRanges.writeAccess = 0
                mFdtRanges.writeAccessSpecified = True
                Dim mFdtRange As New List(Of DeviceSchema.Fdt_Range)

                Dim permissionValue As Integer = 0
                If Not IsNothing(param.PermissionValue) Then
                    permissionValue += param.PermissionValue.Length()
                End If

                ' Ranges are built in ascending order: permitted values below Min as single-point
                ' ranges, then [Min, Max], then permitted values above Max. Min 0, Max 100 and
                ' permitted {-1, 255} give [-1,-1], [0,100], [255,255]; permitted values inside
                ' the range add nothing.
                For index3 As Integer = 0 To permissionValue - 1
                    If param.PermissionValue(index3) < param.MinValue Then

                        Dim mFdtRange1 = New DeviceSchema.Fdt_Range()
                        mFdtRange.Add(mFdtRange1)

                        Dim mFdtLowerRange = New DeviceSchema.Fdt_LowerRange()
                        mFdtRange1.LowerRange = mFdtLowerRange
                        Dim mFdtNumberData As DeviceSchema.Fdt_NumberData = New DeviceSchema.Fdt_NumberData()
                        mFdtLowerRange.GroupInLowerRange = New Object() {mFdtNumberData}
                        mFdtNumberData.number = param.PermissionValue(index3)
                        mFdtNumberData.numberSpecified = True

                        Dim mFdtUpperRange = New DeviceSchema.Fdt_UpperRange()
                        mFdtRange1.UpperRange = mFdtUpperRange
                        Dim mFdtNumberData1 As DeviceSchema.Fdt_NumberData = New DeviceSchema.Fdt_NumberData()

                        mFdtUpperRange.GroupInUpperRange = New Object() {mFdtNumberData1}
                        mFdtNumberData1.number = param.PermissionValue(index3)
                        mFdtNumberData1.numberSpecified = True
                    End If
                Next

                Dim mFdtRange2 = New DeviceSchema.Fdt_Range()
                mFdtRange.Add(mFdtRange2)

                Dim mFdtLowerRange1 = New DeviceSchema.Fdt_LowerRange()
                mFdtRange2.LowerRange = mFdtLowerRange1
                Dim mFdtNumberData2 = New DeviceSchema.Fdt_NumberData()
                mFdtLowerRange1.GroupInLowerRange = New Object() {mFdtNumberData2}
                mFdtNumberData2.number = param.MinValue
                mFdtNumberData2.numberSpecified = True

                Dim mFdtUpperRange1 As New DeviceSchema.Fdt_UpperRange()
                mFdtRange2.UpperRange = mFdtUpperRange1
                Dim mFdtNumberData3 As DeviceSchema.Fdt_NumberData = New DeviceSchema.Fdt_NumberData()
                mFdtUpperRange1.GroupInUpperRange = New Object() {mFdtNumberData3}
                mFdtNumberData3.number = param.MaxValue
                mFdtNumberData3.numberSpecified = True

                For index3 As Integer = 0 To permissionValue - 1
                    If param.PermissionValue(index3) > param.MaxValue Then
                        Dim mFdtRange1 = New DeviceSchema.Fdt_Range()
                        mFdtRange.Add(mFdtRange1)

                        Dim mFdtLowerRange = New DeviceSchema.Fdt_LowerRange()
                        mFdtRange1.LowerRange = mFdtLowerRange
                        Dim mFdtNumberData As DeviceSchema.Fdt_NumberData = New DeviceSchema.Fdt_NumberData()
                        mFdtLowerRange.GroupInLowerRange = New Object() {mFdtNumberData}
                        mFdtNumberData.number = param.PermissionValue(index3)
                        mFdtNumberData.numberSpecified = True

                        Dim mFdtUpperRange = New DeviceSchema.Fdt_UpperRange()
                        mFdtRange1.UpperRange = mFdtUpperRange
                        Dim mFdtNumberData1 As DeviceSchema.Fdt_NumberData = New DeviceSchema.Fdt_NumberData()

                        mFdtUpperRange.GroupInUpperRange = New Object() {mFdtNumberData1}
                        mFdtNumberData1.number = param.PermissionValue(index3)
                        mFdtNumberData1.numberSpecified = True
                    End If
                Next
                Dim mFdtRange3(mFdtRange.Count - 1) As DeviceSchema.Fdt_Range
                mFdtRange.CopyTo(mFdtRange3)
                mFdtRanges.Range = mFdtRange3

                ' A unit enumerator with a single entry (index 1) is added when the entry has a
                ' unit or any UnitCondition; its name is the unit text, possibly empty.
                Dim needUnit As Boolean = False
                If Not String.IsNullOrEmpty(param.Unit) Then
                    needUnit = True
                ElseIf (Not IsNothing(param.UnitCondition)) AndAlso param.UnitCondition.Length() > 0 Then
                    needUnit = True
                End If
                If (needUnit) Then
                    Dim mFdtUnit1 = New DeviceSchema.Fdt_Unit()
                    mFdtDtmVariable.Unit = New DeviceSchema.Fdt_Unit() {mFdtUnit1}
                    mFdtUnit1.readAccess = 1
                    mFdtUnit1.readAccessSpecified = True
                    mFdtUnit1.writeAccess = 0
                    mFdtUnit1.writeAccessSpecified = True
                    Dim mFdtEnumeratorVariable = New DeviceSchema.Fdt_EnumeratorVariable()
                    mFdtUnit1.GroupInUnit = New Object() {mFdtEnumeratorVariable}
                    Dim mFdtEnumeratorEntries = New DeviceSchema.Fdt_EnumeratorEntries()
                    mFdtEnumeratorVariable.EnumeratorEntries = New DeviceSchema.Fdt_EnumeratorEntries() {mFdtEnumeratorEntries}
                    Dim mFdtEnumeratorEntry = New DeviceSchema.Fdt_EnumeratorEntry()
                    mFdtEnumeratorEntries.EnumeratorEntry = New DeviceSchema.Fdt_EnumeratorEntry() {mFdtEnumeratorEntry}
                    mFdtEnumeratorEntry.name = param.Unit
                    mFdtEnumeratorEntry.index = 1UI
                    mFdtEnumeratorEntry.indexSpecified = True
                    Dim mFdtEnumeratorEntry1 = New DeviceSchema.Fdt_EnumeratorEntry()
                    mFdtEnumeratorVariable.Variable = New DeviceSchema.Fdt_Variable()
                    mFdtEnumeratorVariable.Variable.EnumeratorEntry = mFdtEnumeratorEntry1
                    mFdtEnumeratorEntry1.name = param.Unit
                    mFdtEnumeratorEntry1.index = 1UI
                    mFdtEnumeratorEntry1.indexSpecified = True
                End If

                ''### 值
                Dim mFdtValue = New DeviceSchema.Fdt_Value()
                mFdtDtmVariable.Value = mFdtValue
                ' Value access follows AccessType exactly as GetParameterAttribute and
                ' ParameterStatusSet read it back.
                If param.AccessType = "ReadWrite" Then
                    mFdtValue.readAccess = 1
                    mFdtValue.writeAccess = 1
                Else
                    mFdtValue.readAccess = 1
                    mFdtValue.writeAccess = 0
                End If
                mFdtValue.readAccessSpecified = True
                mFdtValue.writeAccessSpecified = True
                Dim mFdtVariant = New DeviceSchema.Fdt_Variant()
                mFdtValue.GroupInValue = mFdtVariant
                mFdtVariant.byteLength = CUInt(param.Size.ToString(CultureInfo.InvariantCulture))
                mFdtVariant.byteLengthSpecified = True
                Dim defaultValueS As String = String.Empty
                Dim status = "ok"
                If Not param.Visible Then
                    status = "invalid"
                End If

                ' Menu parameters become enumerators whose selected index is the user value. When
                ' that value is not a valid menu value, the entry is named by the number itself,
                ' and if the parameter is visible it is reported in errorItems and gets status
                ' "error". The entry list takes MenuLabel and Values position by position, so both
                ' need at least as many items as ValueStrings, and Values must be non-negative for
                ' CUInt.
                If (param.DisplayKind = "Menu" Or param.DisplayKind = "MenuOnly") Then
                    Dim checkValidValue = param.ValidateValue(CInt(param.UserValue))
                    Dim indexx As Integer = param.GetValueIndex(CInt(param.UserValue))

                    mFdtVariant.displayFormat = "%s"
                    mFdtVariant.dataType = "enumerator"
                    Dim mFdtEnumeratorVariable = New DeviceSchema.Fdt_EnumeratorVariable()
                    mFdtVariant.GroupInVariant = mFdtEnumeratorVariable
                    Dim mFdtVariable = New DeviceSchema.Fdt_Variable()
                    mFdtEnumeratorVariable.Variable = mFdtVariable
                    Dim mFdtEnumeratorEntry = New DeviceSchema.Fdt_EnumeratorEntry()
                    mFdtVariable.EnumeratorEntry = mFdtEnumeratorEntry
                    mFdtEnumeratorEntry.index = CInt(param.UserValue)
                    mFdtEnumeratorEntry.indexSpecified = True

                    If checkValidValue Then
                        mFdtEnumeratorEntry.name = param.MenuLabel(indexx)
                    Else
                        If param.Visible Then
                            errorItems.Add(param.Identifier)
                        End If
                        mFdtEnumeratorEntry.name = CInt(param.UserValue).ToString(CultureInfo.InvariantCulture)
                    End If
                    Dim mFdtEnumeratorEntries1 = New DeviceSchema.Fdt_EnumeratorEntries()
                    mFdtEnumeratorVariable.EnumeratorEntries = New DeviceSchema.Fdt_EnumeratorEntries() {mFdtEnumeratorEntries1}
                    Dim mFdtEnumeratorEntry1(param.ValueStrings.Length() - 1) As DeviceSchema.Fdt_EnumeratorEntry
                    mFdtEnumeratorEntries1.EnumeratorEntry = mFdtEnumeratorEntry1
                    For i2 As Integer = 0 To param.ValueStrings.Length() - 1
                        Dim mFdtEnumeratorEntry2 = New DeviceSchema.Fdt_EnumeratorEntry()
                        mFdtEnumeratorEntry2.name = param.MenuLabel(i2)
                        mFdtEnumeratorEntry2.index = CUInt(param.Values(i2))
                        mFdtEnumeratorEntry2.indexSpecified = True
                        mFdtEnumeratorEntry1(i2) = mFdtEnumeratorEntry2
                    Next
                    If Not checkValidValue And param.Visible Then
                        'Note: If parameter attribute is not "visible", consider errorItem.
                        status = "error"
                    End If
                Else
                    ' Values up to 2 bytes with no display decimals become "float" with "%8.0f";
                    ' everything else becomes "double" with "%12.<decimals>lf", e.g. 2 bytes with
                    ' 1 decimal gives "%12.1lf".
                    If param.Size <= 2 AndAlso param.DisplayDecimalPlaces <= 0 Then
                        mFdtVariant.displayFormat = "%8." & param.DisplayDecimalPlaces.ToString(CultureInfo.InvariantCulture) & "f"
                        mFdtVariant.dataType = "float"
                    Else
                        mFdtVariant.displayFormat = "%12." & param.DisplayDecimalPlaces.ToString(CultureInfo.InvariantCulture) & "lf"
                        mFdtVariant.dataType = "double"
                    End If
                    Dim mFdtNumberData = New DeviceSchema.Fdt_NumberData()
                    mFdtVariant.GroupInVariant = mFdtNumberData
                    mFdtNumberData.number = CDec(param.UserValue)
                    mFdtNumberData.numberSpecified = True
                End If
                defaultValueS = param.GetDefaultValueStringCulture()
                mFdtDtmVariable.name = param.Identifier
                ' The descriptor embeds the default value, e.g. "Name[default=50]", the same form
                ' UpdateUIParameterValueAndAttribute writes.
                mFdtDtmVariable.descriptor = param.Name & "[default=" & defaultValueS & "]"
                mFdtDtmVariable.statusFlag = status
            Next
        Next
        Return {mDTMParameterSchemaExportVars}
    End Function

    ''' <summary>
    ''' Pushes the table's user value for one parameter into its stored variant and attribute.
    ''' Display data comes from the edit conversion when it supplies an attribute; otherwise ranges,
    ''' format, descriptor and unit are rebuilt from the table. Status is then set to invalid,
    ''' warning or ok. Unknown names return without change.
    ''' </summary>
    Public Sub UpdateUIParameterValueAndAttribute(ByVal pn As String)
        Dim str1 As String

        Dim infoObj = Me.mFdtInterfaceImpl.InvInfoCls
        Dim pnIndex As Integer = infoObj.GetParamInfoIndex(pn)
        If pnIndex < 0 Then Return
        Dim pInfo As INVInfoClass.ParamInfoTbl = infoObj.INVInfo.ParamInfo(pnIndex)
        Dim pa As ParameterAttribute = GetParameterAttribute(pn)
        Dim varv = Me.VariantList(pn)

        Dim editValue() As Object
        Dim rValue As Double

        editValue = infoObj.ExchangingDataFilter(pa, pInfo.UserValue, pInfo.EditValueConvertion)

        rValue = CDbl(editValue(0))
        If editValue.Length() > 2 AndAlso TypeOf (editValue(2)) Is ParameterAttribute Then
            ' An attribute returned by the conversion replaces the looked-up one entirely, so its
            ' own values decide name, access and ranges from here on.
            pa = CType(editValue(2), ParameterAttribute)
        Else
            Dim tmp_range As List(Of ParameterAttribute.RangeTbl) = New List(Of ParameterAttribute.RangeTbl)
            Dim range1 As New ParameterAttribute.RangeTbl

            range1.Lower = pInfo.MinValue
            range1.Upper = pInfo.MaxValue
            tmp_range.Add(range1)
            If Not IsNothing(pInfo.PermissionValue) AndAlso (0 < pInfo.PermissionValue.Length()) Then
                Dim insertLocation As Integer = 0
                For i = 0 To pInfo.PermissionValue.Length() - 1
                    Dim range2 As ParameterAttribute.RangeTbl
                    If pInfo.PermissionValue(i) < pInfo.MinValue Then
                        range2 = New ParameterAttribute.RangeTbl
                        range2.Lower = pInfo.PermissionValue(i)
                        range2.Upper = pInfo.PermissionValue(i)
                        ' Permitted values below Min are inserted ahead of [Min, Max] in their
                        ' original order, and those above Max are appended, so permitted {-2,-1}
                        ' with Min 0 gives [-2,-2], [-1,-1], [0,Max].
                        tmp_range.Insert(insertLocation, range2)
                        insertLocation += 1
                    ElseIf pInfo.MaxValue < pInfo.PermissionValue(i) Then
                        range2 = New ParameterAttribute.RangeTbl
                        range2.Lower = pInfo.PermissionValue(i)
                        range2.Upper = pInfo.PermissionValue(i)
                        tmp_range.Add(range2)
                    End If
                Next
            End If
            pa.Ranges = tmp_range
            ' Same format rule as GenerateExportedVariable, so a variable regenerated from the
            ' table and one refreshed here display alike.
            If pInfo.Size <= 2 AndAlso pInfo.DisplayDecimalPlaces <= 0 Then
                pa.DisplayFormat = "%8." & pInfo.DisplayDecimalPlaces.ToString(CultureInfo.InvariantCulture) & "f"
            Else
                pa.DisplayFormat = "%12." & pInfo.DisplayDecimalPlaces.ToString(CultureInfo.InvariantCulture) & "lf"
            End If

            Dim defaultValueS As String = pInfo.GetDefaultValueStringCulture()
            pa.Descriptor = pInfo.Name & "[default=" & defaultValueS & "]"

            pa.Unit = pInfo.Unit
        End If

        str1 = infoObj.ValueToDisplayString(rValue, pa)

        ' The variant receives the display string, while the attribute's UserValue keeps the
        ' numeric edit-converted value.
        varv.SetValue(str1)
        pa.UserValue = CType(rValue, Decimal)

        If Not pInfo.Visible Then
            pa.Status = "invalid"
        ElseIf Not ErrorCheck(pInfo.UserValue, pInfo.MinValue, pInfo.MaxValue, pInfo.PermValue, pInfo.DecimalPlaces) Then
            pa.Status = "warning"

        Else
            pa.Status = "ok"
        End If

        SetParameterAttribute(pn, pa)
    End Sub
End Class
