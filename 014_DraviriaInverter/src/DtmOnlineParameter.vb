' Bridges an inverter's parameter table to the FDT item-list XML schemas so a host can browse
' parameters, read them online and write them back. InitData copies the interface's parameter data
' into a private object, then builds two schema trees from it: an item-info tree that describes
' each parameter and an item-value tree that holds a variant per parameter. MakeList indexes both
' trees by id into dictionaries that the attribute and value accessors use. OnlineRead and
' OnlineWrite each parse the host's XML into a temporary instance of this class, run commands over
' the "Main" communication channel, and return the resulting value document through the
' container's event interface. Init() must run first, because it attaches the upload, download and
' disconnect handlers that keep the private parameter copy in step with the interface.
Imports Jigfdt.Fdt100
Imports Draviria.DeviceSchema
Imports System.Xml.Serialization

<Serializable()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class DtmOnlineParameter
    Implements IDisposable


    ''' <summary>
    ''' Owning interface; supplies the parameter data, the communication channels and the FDT
    ''' container. It is not serialized, and the handlers on its events are added and removed
    ''' explicitly in Init and Dispose.
    ''' </summary>
    <NonSerialized()> Private WithEvents mFdtInterfaceImpl As FdtInterfaceImpl
    ''' <summary>
    ''' Only replaces the stored reference; any handlers that Init attached to the previous
    ''' interface stay attached to it.
    ''' </summary>
    Public WriteOnly Property FdtInterface() As FdtInterfaceImpl
        Set(ByVal value As FdtInterfaceImpl)
            mFdtInterfaceImpl = value
        End Set
    End Property

    ''' <summary>
    ''' Item-info schema: names, access rights, ranges, enumerations and units, built by
    ''' GetItemListInfo2 or parsed by Init(xmlText).
    ''' </summary>
    Private mOnlineParameterInfo As DTMItemListSchema

    ''' <summary>
    ''' Item-value schema: one DtmItem per parameter with quality, timestamp and a variant, built by
    ''' GetItemListValue2, by the template in Init(list, value), or parsed by InitEx.
    ''' </summary>
    Private mOnlineParameterValue As DTMItemListSchema

    ''' <summary>
    ''' Item info keyed by id, including the items inside nested groups; filled by MakeList and used
    ''' by the attribute accessors.
    ''' </summary>
    Private mVariableList As IDictionary(Of String, DTMItemListSchemaDtmItemInfo)
    Public ReadOnly Property VariableList() As IDictionary(Of String, DTMItemListSchemaDtmItemInfo)
        Get
            Return mVariableList
        End Get
    End Property

    ''' <summary>
    ''' Variant payload of each value item, keyed by id. It holds only items whose GroupInDtmItem is
    ''' an Fdt_Variant, so items already turned into errors are left out.
    ''' </summary>
    Private mVariantList As IDictionary(Of String, Fdt_Variant)
    Public ReadOnly Property VariantList() As IDictionary(Of String, Fdt_Variant)
        Get
            Return mVariantList
        End Get
    End Property

    Public ReadOnly Property OnlineParameterInfo() As DTMItemListSchema
        Get
            Return mOnlineParameterInfo
        End Get
    End Property

    ''' <summary>
    ''' Every value item keyed by id, whatever its payload; SetValueError swaps payloads through
    ''' this map.
    ''' </summary>
    Private mValueItemList As IDictionary(Of String, DTMItemListSchemaDtmItem)

    Public ReadOnly Property ValueItemList() As IDictionary(Of String, DTMItemListSchemaDtmItem)
        Get
            Return mValueItemList
        End Get
    End Property

    ''' <summary>
    ''' Signalled by ReceiveTransactionResponse. As an AutoResetEvent, each Set releases one waiting
    ''' thread and then resets.
    ''' </summary>
    <NonSerialized()> _
    Private mResetEvent As New System.Threading.AutoResetEvent(False)
    ''' <summary>
    ''' Private parameter table that this class reads and edits; StateChangedHandler refreshes
    ''' entries in it from the interface's InvInfoCls.
    ''' </summary>
    <NonSerialized()> _
    Private mInvInfoObj As INVInfoClass
    ''' <summary>
    ''' True once the parameters listed in mAffectViewingValue have all been read without a failure;
    ''' Disconnected clears it so that the next read repeats them.
    ''' </summary>
    <NonSerialized()> _
    Private mAffectReadComplete As Boolean = False
    ''' <summary>
    ''' Parameter names from ParametersAffectViewingValue; OnlineRead reads them before the
    ''' requested items and rebuilds the info tree when any of them has changed.
    ''' </summary>
    <NonSerialized()> _
    Private mAffectViewingValue As IList(Of String)

    ''' <summary>
    ''' Only stores the interface. The schemas and dictionaries stay empty until one of the Init
    ''' overloads or InitEx runs.
    ''' </summary>
    Public Sub New(ByVal parent As FdtInterfaceImpl)
        mFdtInterfaceImpl = parent
    End Sub

    ''' <summary>
    ''' Full initialisation for the instance that serves the host; the lighter overloads are used
    ''' for the temporary instances inside OnlineRead and OnlineWrite.
    ''' </summary>
    Public Sub Init()
        Try
            Me.InitData()
            ' Handlers are attached only after InitData succeeds, so a failed build leaves no
            ' subscriptions behind for Dispose to remove.
            AddHandler mFdtInterfaceImpl.ParameterRealValueChanged, AddressOf StateChangedHandler
            AddHandler mFdtInterfaceImpl.OnlineChanged, AddressOf StateChangedHandler
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
            ' The caller sees only this fixed message; the original message and stack trace go to
            ' the trace source alone.
            Throw New ArgumentException("It failed in making InverterItemListInfo.xml or InverterItemListValue.xml file.")
        End Try
    End Sub
    ''' <summary>
    ''' Parses a host request into the info schema only, leaving the dictionaries empty; OnlineRead
    ''' uses it just to pull the selected ids through TakeSelectionItem.
    ''' </summary>
    Public Sub Init(ByVal xmlText As String)
        mOnlineParameterInfo = New DTMItemListSchema
        mOnlineParameterInfo.Deserialize(xmlText)
    End Sub

    ''' <summary>
    ''' Builds a read-response instance for the ids in list. The value tree comes from
    ''' MakeReadResultTemplate, fed with this instance's value items, and is then indexed the same
    ''' way MakeList does.
    ''' </summary>
    Public Sub Init(ByVal list As IList(Of String), ByVal value As IDictionary(Of String, DTMItemListSchemaDtmItem))
        mOnlineParameterValue = New DTMItemListSchema
        mOnlineParameterValue.MakeReadResultTemplate(list, value)

        mValueItemList = New Dictionary(Of String, DTMItemListSchemaDtmItem)

        mVariantList = New Dictionary(Of String, Fdt_Variant)

        ' The CType assumes the template's root group is an item list; any other root makes it
        ' throw InvalidCastException.
        With CType(mOnlineParameterValue.Items.groupInFDT, DTMItemListSchemaDtmItemList)
            For Each v In .DtmItem
                mValueItemList.Add(v.id, v)
                If TypeOf v.GroupInDtmItem Is Fdt_Variant Then
                    Dim var As Fdt_Variant = CType(v.GroupInDtmItem, Fdt_Variant)
                    mVariantList.Add(v.id, var)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' The order matters: the parameter copy and the debug-parameter reset must come before the
    ''' schemas are generated from that copy, and MakeList must run before the keys of mVariableList
    ''' feed ParametersAffectViewingValue.
    ''' </summary>
    Public Sub InitData()
        mInvInfoObj = New INVInfoClass(mFdtInterfaceImpl)
        ' From here on, edits go through mInvInfoObj, which DataCopy has filled from the
        ' interface's table.
        mInvInfoObj.DataCopy(mFdtInterfaceImpl.InvInfoCls)
        Dim index As Integer
        Dim str As String = ""
        ' The combined SJP1 Or WJC1 value is passed to IsSpecifiedType; when it returns True, the
        ' SJP1 name of the debug parameter is looked up instead of the general one.
        If Me.mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
            str = INVInfoClass.INV_DEBUG_PARAMETER_SJP1
        Else
            str = INVInfoClass.INV_DEBUG_PARAMETER
        End If
        ' A negative index means the debug parameter is not in the table, so no reset is done.
        index = mInvInfoObj.GetParamInfoIndex(str)
        If index >= 0 Then
            mInvInfoObj.INVInfo.ParamInfo(index).UserValue = 0
            mInvInfoObj.ChangeValueRelationID(mInvInfoObj.INVInfo.ParamInfo(index).RelationID)
        End If
        ' Both trees are built from the same edited copy, so the ids in the info tree and in the
        ' value tree come from the same table.
        mOnlineParameterInfo = GetItemListInfo2()
        mOnlineParameterValue = GetItemListValue2()
        mVariableList = New Dictionary(Of String, DTMItemListSchemaDtmItemInfo)
        mVariantList = New Dictionary(Of String, Fdt_Variant)
        mValueItemList = New Dictionary(Of String, DTMItemListSchemaDtmItem)
        ' Each dictionary uses Add, so an id that appears twice anywhere in a tree throws
        ' ArgumentException.
        MakeList()
        ' Returns the subset of info-tree ids whose values affect what is displayed; OnlineRead
        ' reads these ids first.
        mAffectViewingValue = mInvInfoObj.ParametersAffectViewingValue(mVariableList.Keys)
    End Sub
    ''' <summary>
    ''' Recurses depth first, so items in any nesting level of groups are flattened into
    ''' mVariableList.
    ''' </summary>
    Private Sub MakeItemInfoList(ByVal group As DTMItemListSchemaDtmItemInfoGroup)
        For Each id In group.DtmItemInfo
            mVariableList.Add(id.id, id)
        Next
        For Each g In group.DtmItemInfoGroup
            MakeItemInfoList(g)
        Next
    End Sub
    ''' <summary>
    ''' Each tree is indexed only if its root has the expected list type; a root of another type
    ''' leaves that part of the dictionaries empty without raising an error.
    ''' </summary>
    Private Sub MakeList()
        If TypeOf mOnlineParameterInfo.Items.groupInFDT Is DTMItemListSchemaDtmItemInfoList Then
            With CType(mOnlineParameterInfo.Items.groupInFDT, DTMItemListSchemaDtmItemInfoList)
                For Each id In .DtmItemInfo
                    mVariableList.Add(id.id, id)
                Next
                For Each g In .DtmItemInfoGroup
                    MakeItemInfoList(g)
                Next
            End With
        End If
        ' Value items are indexed even when their payload is not a variant, so SetValueError can
        ' still find them.
        If TypeOf mOnlineParameterValue.Items.groupInFDT Is DTMItemListSchemaDtmItemList Then
            With CType(mOnlineParameterValue.Items.groupInFDT, DTMItemListSchemaDtmItemList)
                For Each v In .DtmItem
                    mValueItemList.Add(v.id, v)
                    If TypeOf v.GroupInDtmItem Is Fdt_Variant Then
                        Dim var As Fdt_Variant = CType(v.GroupInDtmItem, Fdt_Variant)
                        mVariantList.Add(v.id, var)
                    End If
                Next
            End With
        End If
    End Sub

    ''' <summary>
    ''' Copies an item's info into a fresh OnlineParameterAttribute, or returns Nothing for an
    ''' unknown id. When a range or unit holds several Fdt_NumberData or entries, the last one seen
    ''' wins.
    ''' </summary>
    Public Function GetParameterAttribute(ByVal name As String) As OnlineParameterAttribute
        Dim itemInfo As DTMItemListSchemaDtmItemInfo = If(mVariableList.ContainsKey(name), mVariableList(name), Nothing)
        If itemInfo Is Nothing Then Return Nothing

        Dim rtn As New OnlineParameterAttribute
        rtn.Id = itemInfo.id
        rtn.Name = itemInfo.name
        rtn.Descriptor = itemInfo.descriptor
        rtn.DataType = itemInfo.dataType
        rtn.ItemType = itemInfo.itemType

        ' Each ItemKind element contributes one string, in array order.
        For Each kind In itemInfo.ItemKind
            rtn.ItemKind.Add(kind.itemKind)
        Next

        rtn.ModuleName = itemInfo.moduleName

        rtn.Read = itemInfo.readAccess
        rtn.Write = itemInfo.writeAccess
        rtn.Label = itemInfo.label

        ' Only numeric entries of the lower and upper range descriptions are read. Items built by
        ' CreateItemInfo carry exactly one range with one number at each end.
        If TypeOf itemInfo.GroupInDtmItemInfo Is DTMItemListSchemaRangeDescriptions Then
            Dim d As DTMItemListSchemaRangeDescriptions = CType(itemInfo.GroupInDtmItemInfo, DTMItemListSchemaRangeDescriptions)
            For Each r In d.RangeDescription
                For Each o In r.LowerRangeDescription.GroupInLowerRangeDescription
                    If TypeOf o Is Fdt_NumberData Then
                        Dim nver As Fdt_NumberData = CType(o, Fdt_NumberData)
                        rtn.LowerRange = nver.number
                    End If
                Next
                For Each o In r.UpperRangeDescription.GroupInUpperRangeDescription
                    If TypeOf o Is Fdt_NumberData Then
                        Dim nver As Fdt_NumberData = CType(o, Fdt_NumberData)
                        rtn.UpperRange = nver.number
                    End If
                Next
            Next
        End If
        ' Entries from plain and bit enumerations are both collected into ValueList as name to
        ' index pairs.
        If TypeOf itemInfo.GroupInDtmItemInfo Is DTMItemListSchemaValueDescription Then
            Dim v As DTMItemListSchemaValueDescription = CType(itemInfo.GroupInDtmItemInfo, DTMItemListSchemaValueDescription)
            For Each p In v.PossibleEnumerations
                For Each enums In p.GroupInPossibleEnumerations
                    If TypeOf enums Is Fdt_EnumeratorEntries Then
                        Dim er As Fdt_EnumeratorEntries = CType(enums, Fdt_EnumeratorEntries)
                        For Each e In er.EnumeratorEntry
                            rtn.ValueList.Add(e.name, e.index)
                        Next
                    End If
                    If TypeOf enums Is Fdt_BitEnumeratorEntries Then
                        Dim be As Fdt_BitEnumeratorEntries = CType(enums, Fdt_BitEnumeratorEntries)
                        For Each e In be.EnumeratorEntry
                            rtn.ValueList.Add(e.name, e.index)
                        Next
                    End If
                Next
            Next
        End If
        ' Items built from menu parameters have no UnitDescription, so Unit keeps the attribute's
        ' default for them.
        If itemInfo.UnitDescription IsNot Nothing Then
            For Each u In itemInfo.UnitDescription.GroupInUnitDescription
                If TypeOf u Is Fdt_EnumeratorEntry Then
                    Dim unit As Fdt_EnumeratorEntry = CType(u, Fdt_EnumeratorEntry)
                    rtn.Unit = unit.name
                End If
            Next
        End If
        Return rtn
    End Function

    ''' <summary>
    ''' Writes attr back into the info entry held in mVariableList and returns False for an unknown
    ''' id. Range and enumeration values are written only into description parts that already exist;
    ''' a numeric item does not gain an enumeration, and the reverse does not happen either.
    ''' </summary>
    Public Function SetParameterAttribute(ByVal name As String, ByVal attr As OnlineParameterAttribute) As Boolean
        Dim itemInfo As DTMItemListSchemaDtmItemInfo = If(mVariableList.ContainsKey(name), mVariableList(name), Nothing)
        If itemInfo Is Nothing Then Return False

        itemInfo.name = attr.Name
        itemInfo.descriptor = attr.Descriptor

        itemInfo.dataType = attr.DataType
        itemInfo.itemType = attr.ItemType

        ' Clears ItemKind, then grows it by one slot per kind, so it ends with exactly
        ' attr.ItemKind's entries in order.
        Array.Resize(itemInfo.ItemKind, 0)
        For Each k In attr.ItemKind
            Dim kind As New DTMItemListSchemaItemKind
            kind.itemKind = k
            Dim id As Integer = itemInfo.ItemKind.Length
            Array.Resize(itemInfo.ItemKind, id + 1)
            itemInfo.ItemKind(id) = kind
        Next

        itemInfo.moduleName = attr.ModuleName

        itemInfo.readAccess = attr.Read
        itemInfo.writeAccess = attr.Write
        itemInfo.label = attr.Label

        ' Every numeric lower and upper entry receives the same bounds from attr.
        If TypeOf itemInfo.GroupInDtmItemInfo Is DTMItemListSchemaRangeDescriptions Then
            Dim d As DTMItemListSchemaRangeDescriptions = CType(itemInfo.GroupInDtmItemInfo, DTMItemListSchemaRangeDescriptions)
            For Each r In d.RangeDescription
                For Each o In r.LowerRangeDescription.GroupInLowerRangeDescription
                    If TypeOf o Is Fdt_NumberData Then
                        Dim nver As Fdt_NumberData = CType(o, Fdt_NumberData)
                        nver.number = attr.LowerRange
                    End If
                Next
                For Each o In r.UpperRangeDescription.GroupInUpperRangeDescription
                    If TypeOf o Is Fdt_NumberData Then
                        Dim nver As Fdt_NumberData = CType(o, Fdt_NumberData)
                        nver.number = attr.UpperRange
                    End If
                Next
            Next
        End If
        ' Existing entries are replaced rather than merged: each enumeration list is emptied and
        ' rebuilt from ValueList with indexSpecified set so that the index is serialized.
        If TypeOf itemInfo.GroupInDtmItemInfo Is DTMItemListSchemaValueDescription Then
            Dim v As DTMItemListSchemaValueDescription = CType(itemInfo.GroupInDtmItemInfo, DTMItemListSchemaValueDescription)
            For Each p In v.PossibleEnumerations
                For Each enums In p.GroupInPossibleEnumerations
                    If TypeOf enums Is Fdt_EnumeratorEntries Then
                        Dim er As Fdt_EnumeratorEntries = CType(enums, Fdt_EnumeratorEntries)
                        ' Array.Resize to zero keeps the array non-null, so the Length + 1 growth
                        ' below works from an empty start.
                        Array.Resize(er.EnumeratorEntry, 0)
                        For Each k In attr.ValueList.Keys
                            Dim e As New Fdt_EnumeratorEntry
                            e.name = k
                            e.index = attr.ValueList(k)
                            e.indexSpecified = True
                            Array.Resize(er.EnumeratorEntry, er.EnumeratorEntry.Length + 1)
                            er.EnumeratorEntry(er.EnumeratorEntry.Length - 1) = e
                        Next
                    End If
                    If TypeOf enums Is Fdt_BitEnumeratorEntries Then
                        Dim be As Fdt_BitEnumeratorEntries = CType(enums, Fdt_BitEnumeratorEntries)
                        Array.Resize(be.EnumeratorEntry, 0)
                        For Each k In attr.ValueList.Keys
                            Dim e As New Fdt_EnumeratorEntry
                            e.name = k
                            e.index = attr.ValueList(k)
                            e.indexSpecified = True
                            Array.Resize(be.EnumeratorEntry, be.EnumeratorEntry.Length + 1)
                            be.EnumeratorEntry(be.EnumeratorEntry.Length - 1) = e
                        Next
                    End If
                Next
            Next
        End If
        ' Only the names of existing unit entries are changed; an item without a UnitDescription
        ' keeps none.
        If itemInfo.UnitDescription IsNot Nothing Then
            For Each u In itemInfo.UnitDescription.GroupInUnitDescription
                If TypeOf u Is Fdt_EnumeratorEntry Then
                    Dim unit As Fdt_EnumeratorEntry = CType(u, Fdt_EnumeratorEntry)
                    unit.name = attr.Unit
                End If
            Next
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the ids of a selection-list request, or Nothing when the root group is of any other
    ''' type. Callers that use Count on the result need a selection-list document.
    ''' </summary>
    Public Function TakeSelectionItem() As IList(Of String)
        Dim rtn As IList(Of String) = Nothing
        If TypeOf Me.mOnlineParameterInfo.Items.groupInFDT Is DTMItemListSchemaDtmItemSelectionList Then
            rtn = New List(Of String)
            With CType(mOnlineParameterInfo.Items.groupInFDT, DTMItemListSchemaDtmItemSelectionList)
                For Each s In .DtmItemSelection
                    rtn.Add(s.id)
                Next
            End With
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' Tells the host that the item-list description changed, passing the interface's SystemTag. It
    ''' does nothing when the container does not implement the data-access events interface.
    ''' </summary>
    Public Sub NotifyChanged()
        If TypeOf Me.mFdtInterfaceImpl.FdtContainer Is IDtmSingleDeviceDataAccessEvents Then
            Dim events As IDtmSingleDeviceDataAccessEvents = CType(Me.mFdtInterfaceImpl.FdtContainer, IDtmSingleDeviceDataAccessEvents)
            events.OnDeviceItemListChanged(Me.mFdtInterfaceImpl.SystemTag)
        End If
    End Sub
    ''' <summary>
    ''' The Dictionary indexer throws KeyNotFoundException for an id that has no variant, including
    ''' items whose payload SetValueError has replaced.
    ''' </summary>
    Public Function GetValue(ByVal name As String) As Object
        Dim v As Fdt_Variant = mVariantList(name)
        Dim rtn As Object = v.ToValue
        Return rtn
    End Function

    ''' <summary>
    ''' Returns False for an unknown id; otherwise it returns whatever Fdt_Variant.SetValue reports.
    ''' </summary>
    Public Function SetValue(ByVal name As String, ByVal value As Object) As Boolean
        If mVariantList.ContainsKey(name) = False Then Return False

        Dim v As Fdt_Variant = mVariantList(name)
        Dim t As Object = value
        ' For enumerator variants, a numeric index is first turned into its entry name. For
        ' example, with entries (Off, 0) and (On, 1), a value of 1 is stored as "On".
        If mVariantList(name).dataType = "enumerator" AndAlso TypeOf mVariantList(name).GroupInVariant Is Fdt_EnumeratorVariable Then
            Dim ev As Fdt_EnumeratorVariable = CType(mVariantList(name).GroupInVariant, Fdt_EnumeratorVariable)
            If Not IsNothing(ev.EnumeratorEntries(0).EnumeratorEntry) Then
                For i As Integer = 0 To ev.EnumeratorEntries(0).EnumeratorEntry.Length - 1
                    ' Only the first EnumeratorEntries block is searched. When no index matches,
                    ' the original value is passed on unchanged.
                    If ev.EnumeratorEntries(0).EnumeratorEntry(i).index = value Then
                        t = ev.EnumeratorEntries(0).EnumeratorEntry(i).name
                        Exit For
                    End If
                Next
            End If
        End If
        Return v.SetValue(t)
    End Function
    ''' <summary>
    ''' Replaces the item's payload with an ItemError that holds the tag and the error text, so the
    ''' serialized response shows the failure for that id. Returns False for an unknown id.
    ''' </summary>
    Public Function SetValueError(ByVal name As String, ByVal commerror As CommunicationResult) As Boolean
        If Not mValueItemList.ContainsKey(name) Then Return False

        Dim d As DTMItemListSchemaDtmItem = mValueItemList(name)
        Dim e As New DTMItemListSchemaItemError
        Dim c As New Fdt_CommunicationError
        c.tag = commerror.Tag
        c.communicationError = commerror.CommunicationError
        e.GroupInItemError = c
        d.GroupInDtmItem = e ' This may be a problem. v.GroupInVariant will be changed.
        Return True
    End Function
    ''' <summary>
    ''' Returns Nothing when no value schema has been set up; otherwise it returns the XDR
    ''' serialization of the whole value tree.
    ''' </summary>
    Public Function GetValueXmlDocument() As String
        Dim rtn As String = Nothing
        If Not mOnlineParameterValue Is Nothing Then
            rtn = mOnlineParameterValue.SerializeXdr
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' Serves a host read request and answers through OnReadResponse with invokeId. Requested ids
    ''' that are neither visible nor monitor-flagged are dropped, each remaining id is read over the
    ''' Main channel, and a failed id becomes an error entry instead of aborting the reply.
    ''' </summary>
    Public Sub OnlineRead(ByVal invokeId As String, ByVal xmldoc As Object)
        If Not TypeOf Me.mFdtInterfaceImpl.FdtContainer Is IDtmSingleDeviceDataAccessEvents Then Return

        Dim reply_param_name As IList(Of String) = New List(Of String)
        ' The temporary instance exists only to parse the request XML and extract its selection
        ' ids.
        Dim param_name_dtm As New DtmOnlineParameter(mFdtInterfaceImpl)
        param_name_dtm.Init(CStr(xmldoc))
        reply_param_name = param_name_dtm.TakeSelectionItem
        ' The ids are copied into an array because the loop below removes names from
        ' reply_param_name, and removing from a list while enumerating that same list would throw.
        Dim item_param_name(reply_param_name.Count - 1) As String
        reply_param_name.CopyTo(item_param_name, 0)

        ' The filter uses the same rule as GetItemListValue2, so every id that is kept has a value
        ' item in mValueItemList for the template.
        For Each name In item_param_name
            Dim n As Short = mInvInfoObj.GetParamInfoIndex(name)
            If Not mInvInfoObj.INVInfo.ParamInfo(n).Visible And Not mInvInfoObj.INVInfo.ParamInfo(n).MonitorFlag Then
                reply_param_name.Remove(name)
            End If
        Next

        ' The response is built in a separate instance, so the request never changes this
        ' instance's own value tree.
        Dim rDtm As New DtmOnlineParameter(Me.mFdtInterfaceImpl)
        rDtm.Init(reply_param_name, mValueItemList)

        Dim comm As DtmCommunication = Nothing
        ' The loop does not exit early, so when several channels have the Tag "Main", the last one
        ' enumerated is used.
        For Each c As DtmCommunication In Me.mFdtInterfaceImpl.OnlineList.Values
            If c.Tag = "Main" Then
                comm = c
            End If
        Next

        ' Runs at most until one pass of reads succeeds. The stored values refresh UserValue in
        ' the private table before the requested items are read.
        If Not mAffectReadComplete And Not IsNothing(comm) Then
            ' The flag is set before the loop; a single failed read below clears it again so that
            ' the next request retries the whole list.
            mAffectReadComplete = True
            Dim changed As Boolean = False
            For Each s As String In mAffectViewingValue
                Dim data As Double
                Dim ok As Boolean = comm.CommandRun(DtmCommandRunType.ReadCommand, s, data)
                If ok Then
                    Dim n As Short = mInvInfoObj.GetParamInfoIndex(s)
                    If mInvInfoObj.INVInfo.ParamInfo(n).UserValue <> data Then
                        changed = True
                    End If
                    mInvInfoObj.INVInfo.ParamInfo(n).UserValue = data
                Else
                    ' The loop still continues, so the remaining parameters are read and any
                    ' changes found in this pass are still applied.
                    mAffectReadComplete = False
                End If
            Next s
            ' The info tree is rebuilt from the updated table, and the host is told to fetch the
            ' item list again.
            If changed Then
                mOnlineParameterInfo = GetItemListInfo2()
                NotifyChanged()
            End If
        End If

        ' Each id ends with either a value and the current time, or an "unknownError" item. No
        ' channel, or a protected connection, turns every id into an error without any command
        ' being sent.
        For Each name In reply_param_name
            Try
                ' Or evaluates both operands, so ProtectedConnection is read even when comm is
                ' Nothing.
                If comm Is Nothing Or mFdtInterfaceImpl.ProtectedConnection Then
                    Dim cmres As New CommunicationResult
                    cmres.Tag = name
                    cmres.CommunicationError = "unknownError"
                    rDtm.SetValueError(name, cmres)
                    Continue For
                End If
                Dim data As Double
                Dim result As Boolean = comm.CommandRun(DtmCommandRunType.ReadCommand, name, data)

                If result Then
                    Dim n As Short = mInvInfoObj.GetParamInfoIndex(name)
                    Dim param As INVInfoClass.ParamInfoTbl = mInvInfoObj.INVInfo.ParamInfo(n)
                    Dim pattr As New ParameterAttribute
                    pattr.Name = param.Identifier
                    ' Two conversion passes are applied in turn: the raw device value goes through
                    ' InvValueConvertion, and that first result goes through EditValueConvertion;
                    ' the first element of the second result is what gets stored.
                    Dim a() As Object = mInvInfoObj.ExchangingDataFilter(pattr, data, param.InvValueConvertion)
                    Dim b() As Object = mInvInfoObj.ExchangingDataFilter(pattr, a(0), param.EditValueConvertion)
                    rDtm.SetValue(name, b(0))
                    ' The timestamp of the template item is updated directly; this works because
                    ' the private field of another instance of the same class is accessible here.
                    rDtm.mValueItemList.Item(name).TimeStamp.time = DateTime.Now
                Else
                    Dim cmres As New CommunicationResult
                    cmres.Tag = name
                    cmres.CommunicationError = "unknownError"
                    rDtm.SetValueError(name, cmres)
                End If
            Catch ex As Exception
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
                Dim cmres As New CommunicationResult
                cmres.Tag = name
                cmres.CommunicationError = "unknownError"
                rDtm.SetValueError(name, cmres)
            End Try

        Next name
        Dim tempXmlString As String
        tempXmlString = rDtm.GetValueXmlDocument
        Dim hostEvents As IDtmSingleDeviceDataAccessEvents = CType(mFdtInterfaceImpl.FdtContainer, IDtmSingleDeviceDataAccessEvents)
        hostEvents.OnReadResponse(invokeId, tempXmlString)
    End Sub
    ''' <summary>
    ''' Serves a host write request: the request document itself becomes the response, and each id
    ''' whose write fails is replaced by an "unknownError" item before the document goes back
    ''' through OnWriteResponse.
    ''' </summary>
    Public Sub OnlineWrite(ByVal invokeId As String, ByVal xmldoc As Object)

        If Not TypeOf Me.mFdtInterfaceImpl.FdtContainer Is IDtmSingleDeviceDataAccessEvents Then Return

        Dim wDtm As New DtmOnlineParameter(Me.mFdtInterfaceImpl)
        ' InitEx requires the request root to be an item list; the ids of that list determine what
        ' is written.
        wDtm.InitEx(CStr(xmldoc))

        Dim comm As DtmCommunication = Nothing
        For Each c As DtmCommunication In Me.mFdtInterfaceImpl.OnlineList.Values
            If c.Tag = "Main" Then
                comm = c
            End If
        Next

        ' The same no-channel and protected-connection rule as in OnlineRead applies here.
        For Each name In wDtm.mValueItemList.Keys
            Try
                If comm Is Nothing Or mFdtInterfaceImpl.ProtectedConnection Then
                    Dim cmres As New CommunicationResult
                    cmres.Tag = name
                    cmres.CommunicationError = "unknownError"
                    wDtm.SetValueError(name, cmres)
                    Continue For
                End If
                ' The value goes to the device just as GetValue returns it, converted with CDbl
                ' and with no ExchangingDataFilter pass. A value that CDbl cannot convert lands in
                ' the Catch and is reported as an error.
                If Not comm.CommandRun(DtmCommandRunType.WriteCommand, name, CDbl(wDtm.GetValue(name))) Then
                    Dim cmres As New CommunicationResult
                    cmres.Tag = name
                    cmres.CommunicationError = "unknownError"
                    wDtm.SetValueError(name, cmres)
                End If
            Catch ex As Exception
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message & ex.StackTrace)
                Dim cmres As New CommunicationResult
                cmres.Tag = name
                cmres.CommunicationError = "unknownError"
                wDtm.SetValueError(name, cmres)
            End Try
        Next name
        Dim tempXmlString As String

        tempXmlString = wDtm.GetValueXmlDocument
        Dim hostEvents As IDtmSingleDeviceDataAccessEvents = CType(mFdtInterfaceImpl.FdtContainer, IDtmSingleDeviceDataAccessEvents)
        hostEvents.OnWriteResponse(invokeId, tempXmlString)
    End Sub
    ''' <summary>
    ''' On success, ReceiveData is stored into the variant keyed by Command, which throws for an
    ''' unknown command id.
    ''' </summary>
    Public Sub ReceiveTransactionResponse(ByVal message As CommunicationResult)
        If message.Success Then
            Dim outmessage As Boolean = mVariantList(message.Command).SetValue(message.ReceiveData)
        End If
        ' The event is set whether or not the transaction succeeded, so a waiting thread is
        ' released in both cases.
        mResetEvent.Set()
    End Sub

    ''' <summary>
    ''' Parses a complete value document into mOnlineParameterValue and indexes it as MakeList does.
    ''' The root must be an item list, or CType throws InvalidCastException.
    ''' </summary>
    Public Sub InitEx(ByVal xmldoc As String)

        mOnlineParameterValue = New DTMItemListSchema

        mOnlineParameterValue.Deserialize(xmldoc)

        mValueItemList = New Dictionary(Of String, DTMItemListSchemaDtmItem)

        mVariantList = New Dictionary(Of String, Fdt_Variant)

        With CType(mOnlineParameterValue.Items.groupInFDT, DTMItemListSchemaDtmItemList)
            For Each v In .DtmItem
                mValueItemList.Add(v.id, v)
                If TypeOf v.GroupInDtmItem Is Fdt_Variant Then
                    Dim var As Fdt_Variant = CType(v.GroupInDtmItem, Fdt_Variant)
                    mVariantList.Add(v.id, var)
                End If
            Next
        End With
    End Sub
    ''' <summary>
    ''' Turns one parameter into an item-info entry that is read-only for the host. Menu parameters
    ''' become enumerators; all other parameters become numbers with one range and one unit.
    ''' </summary>
    Private Function CreateItemInfo(ByVal paramInfo As INVInfoClass.ParamInfoTbl) As DTMItemListSchemaDtmItemInfo
        Dim itemInfo As New DTMItemListSchemaDtmItemInfo
        itemInfo.id = paramInfo.Identifier
        itemInfo.name = paramInfo.Identifier
        itemInfo.itemType = "standard"
        itemInfo.descriptor = paramInfo.Name
        ' Setting the Specified flags makes the XML serializer emit the access attributes along
        ' with their values.
        itemInfo.readAccess = 1
        itemInfo.readAccessSpecified = True
        itemInfo.writeAccess = 0
        itemInfo.writeAccessSpecified = True

        Dim kind As New DTMItemListSchemaItemKind

        kind.itemKind = "device"

        itemInfo.ItemKind = New DTMItemListSchemaItemKind() {kind}

        ' "Menu" builds entry names from ValueStrings, while "MenuOnly" builds them from Strings.
        ' Both take each entry's index from Values at the same position, so those arrays must be
        ' at least as long as ValueStrings.
        If paramInfo.DisplayKind = "Menu" Or paramInfo.DisplayKind = "MenuOnly" Then
            itemInfo.dataType = "enumerator"
            Dim value As New DTMItemListSchemaValueDescription
            itemInfo.GroupInDtmItemInfo = value

            Dim enums As New DTMItemListSchemaPossibleEnumerations
            value.PossibleEnumerations = New DTMItemListSchemaPossibleEnumerations() {enums}

            Dim defs As IList(Of Fdt_EnumeratorEntry) = New List(Of Fdt_EnumeratorEntry)
            For i As Integer = 0 To paramInfo.ValueStrings.Length - 1
                Dim def As New Fdt_EnumeratorEntry
                If paramInfo.DisplayKind = "Menu" Then
                    ' A leading "&H" is cut off, so "&H1F" becomes the entry name "1F".
                    If paramInfo.ValueStrings(i).StartsWith("&H") Then
                        def.name = paramInfo.ValueStrings(i).Substring(2)
                    Else
                        def.name = paramInfo.ValueStrings(i)
                    End If
                Else
                    def.name = paramInfo.Strings(i)
                End If
                def.index = paramInfo.Values(i)
                def.indexSpecified = True
                defs.Add(def)
            Next
            Dim ens As New Fdt_EnumeratorEntries
            enums.GroupInPossibleEnumerations = ens
            Dim ea(defs.Count - 1) As Fdt_EnumeratorEntry
            defs.CopyTo(ea, 0)
            ens.EnumeratorEntry = ea
        Else
            ' This condition must match the one in GetItemListValue2 so that the data type in the
            ' info tree agrees with the one in the value tree.
            If paramInfo.DisplayDecimalPlaces > 0 OrElse paramInfo.Size > 2 Then
                itemInfo.dataType = "double"
            Else
                itemInfo.dataType = "float"
            End If

            Dim attr As New ParameterAttribute
            attr.Name = paramInfo.Identifier
            attr.Unit = paramInfo.Unit
            attr.Ranges = New List(Of ParameterAttribute.RangeTbl)
            Dim rng As New ParameterAttribute.RangeTbl
            rng.Lower = paramInfo.MinValue
            rng.Upper = paramInfo.MaxValue
            ' Permitted values outside MinValue..MaxValue widen the range. For example, Min 0 and
            ' Max 100 with permitted values -1 and 200 give a range of -1..200.
            If Not paramInfo.PermissionValue Is Nothing Then
                For Each e As Double In paramInfo.PermissionValue
                    If e < rng.Lower Then
                        rng.Lower = e
                    End If
                    If e > rng.Upper Then
                        rng.Upper = e
                    End If
                Next
            End If
            attr.Ranges.Add(rng)

            ' The conversion is called with a value of 0 only to obtain attributes adjusted for
            ' the edit view. A third result element of type ParameterAttribute replaces attr.
            Dim res As Object() = mInvInfoObj.ExchangingDataFilter(attr, 0, paramInfo.EditValueConvertion)

            ' When that attribute carries several ranges, they are merged into Ranges(0) as their
            ' overall minimum and maximum; for example, 0..10 and 20..50 become 0..50.
            If res.Length > 2 AndAlso TypeOf res(2) Is ParameterAttribute Then
                attr = CType(res(2), ParameterAttribute)
                Dim r As ParameterAttribute.RangeTbl = attr.Ranges(0)
                For i As Integer = 0 To attr.Ranges.Count - 1
                    If r.Lower > attr.Ranges(i).Lower Then
                        r.Lower = attr.Ranges(i).Lower
                    End If
                    If r.Upper < attr.Ranges(i).Upper Then
                        r.Upper = attr.Ranges(i).Upper
                    End If
                Next
                ' The merged copy is written back so that Ranges(0) holds the widened bounds even
                ' if RangeTbl is a value type.
                attr.Ranges(0) = r
            End If

            ' The unit is always written as a single entry with index 1; a missing unit becomes
            ' the empty string.
            Dim pUnit As New DTMItemListSchemaUnitDescription
            itemInfo.UnitDescription = pUnit
            Dim tUnit As New Fdt_EnumeratorEntry
            tUnit.index = 1
            tUnit.indexSpecified = True
            If IsNothing(attr.Unit) Then
                tUnit.name = String.Empty
            Else
                tUnit.name = attr.Unit
            End If
            pUnit.GroupInUnitDescription = New Fdt_EnumeratorEntry() {tUnit}

            Dim pRanges As New DTMItemListSchemaRangeDescriptions
            itemInfo.GroupInDtmItemInfo = pRanges
            Dim pRange As New DTMItemListSchemaRangeDescription
            pRanges.RangeDescription = New DTMItemListSchemaRangeDescription() {pRange}
            pRange.LowerRangeDescription = New DTMItemListSchemaLowerRangeDescription
            pRange.UpperRangeDescription = New DTMItemListSchemaUpperRangeDescription

            Dim fNum1 As New Fdt_NumberData
            Dim fNum2 As New Fdt_NumberData
            fNum1.number = attr.Ranges(0).Lower
            fNum1.numberSpecified = True
            fNum2.number = attr.Ranges(0).Upper
            fNum2.numberSpecified = True

            pRange.LowerRangeDescription.GroupInLowerRangeDescription = New Fdt_NumberData() {fNum1}
            pRange.UpperRangeDescription.GroupInUpperRangeDescription = New Fdt_NumberData() {fNum2}
        End If
        Return itemInfo
    End Function
    ''' <summary>
    ''' Builds the item-info tree. Monitor-flagged parameters go to the top-level list; other
    ''' visible parameters go into the group named by the most recent non-empty GroupName. Groups
    ''' that end up empty are dropped.
    ''' </summary>
    Public Function GetItemListInfo2() As Draviria.DeviceSchema.DTMItemListSchema
        Dim healthSchema As New Draviria.DeviceSchema.DTMItemListSchema
        Dim schemaDtmItemInfoList As New Draviria.DeviceSchema.DTMItemListSchemaFDT
        healthSchema.Items = schemaDtmItemInfoList
        Dim schemaDtmItemInfo As New Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoList
        schemaDtmItemInfoList.groupInFDT = schemaDtmItemInfo

        Dim groupInDtmItemInfo As IList(Of Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfo) = New List(Of Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfo)
        Dim groupInDtmItemInfoGroup As IList(Of Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoGroup) = New List(Of Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoGroup)
        Dim __GroupInDtmItemInfoGroup As IList(Of Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfo) = Nothing
        Dim map As IDictionary(Of String, IList(Of Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfo)) = New Dictionary(Of String, IList(Of Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfo))
        Dim comparisonItem As String = String.Empty
        ' For example, A (group "G1", visible), B (no group, visible) and C (group "g1", monitor)
        ' give a top-level list [C] and a group G1 holding [A, B].
        For i As Integer = 0 To Me.mInvInfoObj.INVInfo.ParamInfo.Length - 1
            Dim param As INVInfoClass.ParamInfoTbl = Me.mInvInfoObj.INVInfo.ParamInfo(i)
            Dim key As String = param.GroupName
            If Not String.IsNullOrEmpty(key) Then
                ' A new group starts only when the name changes, compared without regard to case.
                ' A name that comes back after a different one makes map.Add throw, so each
                ' group's parameters must be contiguous.
                If Not key.Equals(comparisonItem, StringComparison.InvariantCultureIgnoreCase) Then
                    __GroupInDtmItemInfoGroup = New List(Of Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfo)
                    map.Add(key, __GroupInDtmItemInfoGroup)
                    comparisonItem = key
                End If
            End If
            ' Monitor parameters skip the Visible check and any grouping.
            If param.MonitorFlag Then
                Dim iteminfo As Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfo = CreateItemInfo(param)
                groupInDtmItemInfo.Add(iteminfo)
            Else
                ' Parameters that are not monitor-flagged and come before the first group name are
                ' left out.
                If Not IsNothing(__GroupInDtmItemInfoGroup) Then
                    If param.Visible Then
                        Dim iteminfo As Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfo = CreateItemInfo(param)
                        __GroupInDtmItemInfoGroup.Add(iteminfo)
                    End If
                End If
            End If
        Next
        ' When a list is empty, Count - 1 is -1, which declares a zero-length array, so empty
        ' lists serialize as empty arrays rather than Nothing.
        Dim GroupInDtmItemInfo2(groupInDtmItemInfo.Count - 1) As Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfo
        groupInDtmItemInfo.CopyTo(GroupInDtmItemInfo2, 0)
        schemaDtmItemInfo.DtmItemInfo = GroupInDtmItemInfo2

        ' Groups are added in the order the map enumerates its keys.
        For Each key As String In map.Keys
            If map.Item(key).Count > 0 Then
                Dim dtmItemInfoGroup As New Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoGroup
                dtmItemInfoGroup.name = key
                dtmItemInfoGroup.label = key
                Dim item(map.Item(key).Count - 1) As Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfo
                map.Item(key).CopyTo(item, 0)
                dtmItemInfoGroup.DtmItemInfo = item
                groupInDtmItemInfoGroup.Add(dtmItemInfoGroup)
            End If
        Next
        Dim dtmItemInfoGroup2(groupInDtmItemInfoGroup.Count - 1) As Draviria.DeviceSchema.DTMItemListSchemaDtmItemInfoGroup
        groupInDtmItemInfoGroup.CopyTo(dtmItemInfoGroup2, 0)
        schemaDtmItemInfo.DtmItemInfoGroup = dtmItemInfoGroup2

        Return healthSchema
    End Function
    ''' <summary>
    ''' Builds the value tree with one item per visible or monitor-flagged parameter. Each item
    ''' starts with quality "bad", the current time and the parameter's default value, and a later
    ''' read replaces that value.
    ''' </summary>
    Public Function GetItemListValue2() As Draviria.DeviceSchema.DTMItemListSchema
        Dim healthSchema As New Draviria.DeviceSchema.DTMItemListSchema
        Dim schemaId As New Draviria.DeviceSchema.DTMItemListSchemaFDT
        healthSchema.Items = schemaId
        Dim schemaDtmId As New Draviria.DeviceSchema.DTMItemListSchemaDtmItemList
        schemaId.groupInFDT = schemaDtmId
        Dim groupInId As IList(Of Draviria.DeviceSchema.DTMItemListSchemaDtmItem) = _
            New List(Of Draviria.DeviceSchema.DTMItemListSchemaDtmItem)

        For i As Integer = 0 To Me.mInvInfoObj.INVInfo.ParamInfo.Length - 1
            Dim param As INVInfoClass.ParamInfoTbl = Me.mInvInfoObj.INVInfo.ParamInfo(i)
            ' With And, a parameter is skipped only when it is neither visible nor
            ' monitor-flagged.
            If Not param.Visible And Not param.MonitorFlag Then Continue For
            Dim dtmitem As New Draviria.DeviceSchema.DTMItemListSchemaDtmItem
            dtmitem.id = param.Identifier
            dtmitem.Quality = New Draviria.DeviceSchema.DTMItemListSchemaQuality
            dtmitem.Quality.qualityBits = "bad"
            dtmitem.TimeStamp = New Draviria.DeviceSchema.DTMItemListSchemaTimeStamp()
            dtmitem.TimeStamp.time = DateTime.Now
            dtmitem.TimeStamp.timeSpecified = True

            Dim groupInVariant As New Draviria.DeviceSchema.Fdt_Variant

            dtmitem.GroupInDtmItem = groupInVariant
            groupInVariant.byteLength = param.Size
            groupInVariant.byteLengthSpecified = True

            ' Enumerator variants hold the current entry plus the full list of entries taken from
            ' MenuLabel and Values.
            If param.DisplayKind = "Menu" Or param.DisplayKind = "MenuOnly" Then
                groupInVariant.dataType = "enumerator"
                groupInVariant.displayFormat = "%s"

                Dim enumVariable As New Draviria.DeviceSchema.Fdt_EnumeratorVariable
                Dim fdtVariable As New Draviria.DeviceSchema.Fdt_Variable
                enumVariable.Variable = fdtVariable
                Dim enumEntry As New Draviria.DeviceSchema.Fdt_EnumeratorEntry
                fdtVariable.EnumeratorEntry = enumEntry
                ' The default value is mapped to its position in the menu. When GetValueIndex
                ' returns a negative value, the default itself is used as the position for
                ' MenuLabel.
                Dim ind As Integer = param.GetValueIndex(CInt(param.DefaultValue))
                If ind < 0 Then ind = CInt(param.DefaultValue)
                enumEntry.index = ind
                enumEntry.indexSpecified = True
                enumEntry.name = param.MenuLabel(ind)

                Dim enumEntries As New Draviria.DeviceSchema.Fdt_EnumeratorEntries
                enumVariable.EnumeratorEntries = New Draviria.DeviceSchema.Fdt_EnumeratorEntries() {enumEntries}
                Dim grouInEnumeratorEntries(param.ValueStrings.Length - 1) As _
                Draviria.DeviceSchema.Fdt_EnumeratorEntry

                enumEntries.EnumeratorEntry = grouInEnumeratorEntries

                ' The loop covers the length of ValueStrings, so MenuLabel and Values must have at
                ' least that many entries.
                For k As Integer = 0 To param.ValueStrings.Length - 1
                    Dim enumEntem As New Draviria.DeviceSchema.Fdt_EnumeratorEntry
                    enumEntem.name = param.MenuLabel(k)
                    enumEntem.index = param.Values(k)
                    enumEntem.indexSpecified = True
                    grouInEnumeratorEntries(k) = enumEntem
                Next
                groupInVariant.GroupInVariant = enumVariable
            Else
                ' The format string follows the decimal places: with 2, a double gets "%12.2lf"; a
                ' float, whose decimal places are at most 0 in this branch, gets for example
                ' "%8.0f".
                If ((param.Size > 2) OrElse (param.DisplayDecimalPlaces > 0)) Then
                    groupInVariant.displayFormat = "%12." + param.DisplayDecimalPlaces.ToString(Globalization.CultureInfo.InvariantCulture) + "lf"
                    groupInVariant.dataType = "double"
                Else
                    groupInVariant.displayFormat = "%8." + param.DisplayDecimalPlaces.ToString(Globalization.CultureInfo.InvariantCulture) + "f"
                    groupInVariant.dataType = "float"
                End If
                Dim fNumberData As New Draviria.DeviceSchema.Fdt_NumberData
                fNumberData.number = param.DefaultValue
                fNumberData.numberSpecified = True
                groupInVariant.GroupInVariant = fNumberData
            End If
            groupInId.Add(dtmitem)
        Next

        Dim groupInId2(groupInId.Count - 1) As Draviria.DeviceSchema.DTMItemListSchemaDtmItem
        groupInId.CopyTo(groupInId2, 0)
        schemaDtmId.DtmItem = groupInId2

        Return healthSchema
    End Function
    ''' <summary>
    ''' Keeps the private parameter copy in step with the interface after an upload or download, and
    ''' rebuilds and announces the info tree only when some UserValue actually changed.
    ''' </summary>
    Public Sub StateChangedHandler(ByVal sender As Object, ByVal args As LocalEventArgs)

        Dim mFlag As Boolean = False
        If args.type = LocalEventArgs.EventNames.Uploaded OrElse args.type = LocalEventArgs.EventNames.Dowinloaded Then

            Dim paramName As String = ""
            If Me.mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
                paramName = INVInfoClass.INV_DEBUG_PARAMETER_SJP1
            Else
                paramName = INVInfoClass.INV_DEBUG_PARAMETER
            End If

            ' Each parameter named in the event is looked up in both tables by name, because its
            ' index may differ between the two.
            For Each pname As String In args.params
                ' The debug parameter is skipped, so it keeps the 0 that InitData set.
                If pname = paramName Then Continue For
                Dim n As Integer = mInvInfoObj.GetParamInfoIndex(pname)
                Dim k As Integer = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(pname)
                Dim d As Double = mInvInfoObj.INVInfo.ParamInfo(n).UserValue
                Dim n2 As Double = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(k).UserValue
                ' The entire table entry is replaced, and then ChangeValueRelationID runs for its
                ' RelationID on the private copy.
                mInvInfoObj.INVInfo.ParamInfo(n) = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(k)
                mInvInfoObj.ChangeValueRelationID(mInvInfoObj.INVInfo.ParamInfo(n).RelationID)
                ' For example, a local UserValue of 5 and an interface value of 7 set mFlag, which
                ' leads to one rebuild after the loop.
                If d <> n2 Then
                    mFlag = True
                End If
            Next

        ElseIf args.type = LocalEventArgs.EventNames.Disconnected Then
            ' Clearing the flag makes the next OnlineRead read the affecting parameters again
            ' after reconnecting.
            mAffectReadComplete = False
        End If

        ' A single rebuild and notification cover all the parameters changed by the event.
        If mFlag Then
            mOnlineParameterInfo = GetItemListInfo2()
            NotifyChanged()
        End If
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' Guards Dispose so that the handlers are removed only once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' ïÑí Ç∑ÇÈÇ∆èdï°Ç™ãÅÇﬂÇÈê‚ÇìEèoÇ∑ÇÈ

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Removes the two handlers that Init() attached; the instance stays usable, but it no
        ' longer follows interface events.
        If Not Me.disposedValue Then
            RemoveHandler mFdtInterfaceImpl.ParameterRealValueChanged, AddressOf StateChangedHandler
            RemoveHandler mFdtInterfaceImpl.OnlineChanged, AddressOf StateChangedHandler
        End If
        ' The flag is set even on repeated calls, which makes any later call do nothing.
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    ' Visual Basic ÇÃÉRÅ[ÉhÇ≈é¿ëïÇ¡Ç≥ÇÍÇÈÇÊÇ§Ç…í«â¡ÇµÇΩÇÃÇ≈ÅAdispose ÇÃê≥ÇµÇ¢é¿ëïÇ≈Ç∑ÅB
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ç±ÇÃÉRÅ[ÉhÇèCê≥ÇµÇ»Ç¢ÅB
        ' ÉNÉäÅ[ÉìÉAÉbÉvÉRÅ[ÉhÇÉÅÉìÉoä÷êîÅiDispose(ByVal disposing As Boolean)ÅjÇ…é¿ëïÇµÇ‹Ç∑ÅB
        Dispose(True)
        ' No finalizer is declared in this class, so this call only follows the standard dispose
        ' pattern.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region
End Class
