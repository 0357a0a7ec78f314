' Loads the function-menu XML template, replaces its @...@ placeholders with localized strings and
' deserializes it into a schema tree. MakeList then flattens that tree into two lookups: entry by
' name or label, and name by function id. Callers use these to read or write an entry's
' attributes, serialize the tree back to XML, and start or stop functions by invoke id. Starting a
' function clears its enabled status, OnFunctionClosed sets it back, and the container is notified
' after each change. Init must run before any other member, because it creates every dictionary
' they use.
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

<Serializable(), ComVisibleAttribute(false)> _
Public Class DtmFunction
    Implements IDisposable

    ''' <summary>
    ''' Ids that StartFunction can launch; Version is the only case it dispatches, and any other
    ''' known id fails there.
    ''' </summary>
    Private Enum Functions

        Version = 98

    End Enum


    ''' <summary>
    ''' Not serialized, so after deserialization the host link has to be supplied again through
    ''' FdtInterface.
    ''' </summary>
    <NonSerialized()> _
    Private mFdtInterfaceImpl As CommMainImpl

    Public WriteOnly Property FdtInterface() As CommMainImpl
        Set(ByVal Value As CommMainImpl)
            mFdtInterfaceImpl = Value
        End Set
    End Property

    ''' <summary>
    ''' Tree deserialized by Init; GetXmlDocument serializes it back to XML.
    ''' </summary>
    Private mFunctionsInfo As DeviceSchema.DTMFunctionsSchema

    ''' <summary>
    ''' Schema entry keyed by function name, or by label for document entries, as filled by
    ''' MakeList.
    ''' </summary>
    Private mFunctionInfoList As IDictionary(Of String, Object)
    ''' <summary>
    ''' Function id to name, holding only entries whose functionIdSpecified is True; combined with
    ''' mFunctionInfoList to resolve an id to its entry.
    ''' </summary>
    Private mFunctionIdList As IDictionary(Of Integer, String)

    ''' <summary>
    ''' Running applications keyed by invoke id; a given invoke id can be registered only once at a
    ''' time.
    ''' </summary>
    Private mStartingFunction As IDictionary(Of String, IItgApplication)

    Public ReadOnly Property FunctionInfoList() As IDictionary(Of String, Object)
        Get
            Return mFunctionInfoList
        End Get
    End Property

    Public Sub New(ByVal parent As CommMainImpl)
        mFdtInterfaceImpl = parent
    End Sub

    <NonSerialized()> _
    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    ' IDisposable
    Protected Overloads Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' The values are copied to an array first, so the loop does not enumerate the
            ' dictionary that OnFunctionClosed removes entries from.
            Dim dispatches(mStartingFunction.Count - 1) As IItgApplication
            mStartingFunction.Values.CopyTo(dispatches, 0)

            Dim ia As IItgApplication
            For Each ia In dispatches
                ia.RequestToClose()
            Next ia
            mStartingFunction.Clear()
            mFunctionIdList.Clear()
            mFunctionInfoList.Clear()
            mFunctionsInfo = Nothing
        End If
        ' Set on every call, so a second Dispose does nothing; the disposing argument is not
        ' consulted.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' このコードは、破棄可能なパターンを正しく実装できるように Visual Basic によって追加されました。
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップ コードを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Sub Init()

        Try

            ' Placeholders are replaced in the raw text before deserializing, so the deserialized
            ' labels and help already hold the localized strings.
            Dim xml As String = DocTemplate.ReadXmlTextFile("InverterOpeFunctions.xml")

            xml = xml.Replace("@comsettingtitle@", My.Resources.Strings.FuncCommParameterizeTitle)
            xml = xml.Replace("@comsettinghelp@", My.Resources.Strings.FuncCommParameterizeHelp)
            xml = xml.Replace("@invoption@", My.Resources.Strings.FuncMenuInvOption)
            xml = xml.Replace("@version@", My.Resources.Strings.FuncMenuVersion)
            xml = xml.Replace("@help@", My.Resources.Strings.FuncMenuHelp)
            mFunctionsInfo = New DeviceSchema.DTMFunctionsSchema
            mFunctionsInfo.Deserialize(xml)

            mFunctionInfoList = New Dictionary(Of String, Object)
            mFunctionIdList = New Dictionary(Of Integer, String)

            Dim funsec As DeviceSchema.DTMFunctionsSchemaFDT
            ' Only the first item and its first Functions group are walked; other top-level items
            ' are not indexed.
            funsec = mFunctionsInfo.Items(0)
            MakeList(funsec.Functions(0), mFunctionInfoList, mFunctionIdList)

            mStartingFunction = New Dictionary(Of String, IItgApplication)

        Catch ex As Exception
            ' Any failure, including a duplicate name or id raised by MakeList, is reported as
            ' this single ArgumentException, and the cause is not attached.
            Throw New ArgumentException("It failed in making InverterOpeFunctions.xml file.")
        End Try

    End Sub

    ''' <summary>
    ''' Recursive walk: a Functions node adds its leaf Function, Document and StandardFunction
    ''' entries and then descends into nested Functions and StandardFunctions groups; a
    ''' StandardFunctions node adds Function entries and descends into Functions groups.
    ''' Dictionary.Add throws on a repeated name, label or id, which aborts Init.
    ''' </summary>
    Private Sub MakeList(ByVal fObj As Object, ByVal fList As IDictionary(Of String, Object), ByVal idList As IDictionary(Of Integer, String))
        If TypeOf (fObj) Is DeviceSchema.DTMFunctionsSchemaFunctions Then
            Dim fs As DeviceSchema.DTMFunctionsSchemaFunctions = fObj
            Dim group As Object
            For Each group In fs.GroupSingle
                If TypeOf (group) Is DeviceSchema.DTMFunctionsSchemaFunction Then
                    Dim f As DeviceSchema.DTMFunctionsSchemaFunction = group
                    fList.Add(f.name, f)
                    If f.functionIdSpecified = True Then
                        idList.Add(f.functionId, f.name)
                    End If
                End If

                If TypeOf (group) Is DeviceSchema.DTMFunctionsSchemaDocument Then
                    Dim f As DeviceSchema.DTMFunctionsSchemaDocument = group
                    fList.Add(f.label, f)
                End If

                If TypeOf (group) Is DeviceSchema.DTMFunctionsSchemaStandardFunction Then
                    Dim f As DeviceSchema.DTMFunctionsSchemaStandardFunction = group
                    fList.Add(f.name, f)
                    If f.functionIdSpecified = True Then
                        idList.Add(f.functionId, f.name)
                    End If
                End If


            Next

            ' Nested groups are handled after this node's own leaves, with the same two lists, so
            ' all levels end up in one flat lookup.
            For Each group In fs.GroupCollection
                If TypeOf (group) Is DeviceSchema.DTMFunctionsSchemaFunctions Then
                    MakeList(group, fList, idList)
                End If

                If TypeOf (group) Is DeviceSchema.DTMFunctionsSchemaStandardFunctions Then
                    MakeList(group, fList, idList)
                End If

            Next

        End If

        ' A StandardFunctions node is reached only through recursion from a Functions group.
        If TypeOf (fObj) Is DeviceSchema.DTMFunctionsSchemaStandardFunctions Then
            Dim sf As DeviceSchema.DTMFunctionsSchemaStandardFunctions = fObj

            Dim group As Object
            For Each group In sf.groupStandardFunctions
                If TypeOf (group) Is DeviceSchema.DTMFunctionsSchemaFunction Then
                    Dim f As DeviceSchema.DTMFunctionsSchemaFunction = group
                    fList.Add(f.name, f)
                    If f.functionIdSpecified = True Then
                        idList.Add(f.functionId, f.name)
                    End If
                End If

                If TypeOf (group) Is DeviceSchema.DTMFunctionsSchemaFunctions Then
                    MakeList(group, fList, idList)
                End If

            Next

        End If

    End Sub

    ''' <summary>
    ''' Serializes the live tree, so edits from SetFunctionAttribute and the enabled changes made by
    ''' StartFunction and OnFunctionClosed show up in the result.
    ''' </summary>
    Public Function GetXmlDocument() As String
        Dim xml As String
        xml = mFunctionsInfo.SerializeXdr()
        Return xml
    End Function

    Public Sub NotifyChanged()
        ' If the container does not implement IDtmEvents, no notification is sent.
        If TypeOf (mFdtInterfaceImpl.FdtContainer) Is Jigfdt.FDT100.IDtmEvents Then
            Dim dtmEvent As Jigfdt.FDT100.IDtmEvents = mFdtInterfaceImpl.FdtContainer
            dtmEvent.OnFunctionChanged(mFdtInterfaceImpl.SystemTag)
        End If
    End Sub

    ''' <summary>
    ''' Copies the named entry into prop and returns True only for Function or StandardFunction
    ''' entries; an unknown name or a Document entry leaves prop unchanged and returns False. Only
    ''' Status(0) is read, FunctionId is left as it was when no id is specified, and StatusSpecified
    ''' is set only in the Function branch.
    ''' </summary>
    Friend Function GetFunctionAttribute(ByVal name As String, ByVal prop As FunctionAttribute) As Boolean
        Dim r As Boolean = False
        If mFunctionInfoList.ContainsKey(name) = True Then
            Dim f As Object = mFunctionInfoList(name)

            If TypeOf f Is DeviceSchema.DTMFunctionsSchemaFunction Then
                Dim fparam As DeviceSchema.DTMFunctionsSchemaFunction = f
                prop.Type = "Function"
                If fparam.functionIdSpecified = True Then prop.FunctionId = fparam.functionId
                prop.Name = fparam.name
                prop.Label = fparam.label
                ' A missing or empty Status array leaves the status fields of prop unchanged.
                If ((fparam.Status Is Nothing = False) AndAlso (fparam.Status.Length <> 0)) Then
                    prop.StatusSpecified = True
                    prop.Toggle = fparam.Status(0).toggle
                    prop.Checked = fparam.Status(0).checked
                    prop.Enabled = fparam.Status(0).enabled
                    prop.Hidden = fparam.Status(0).hidden
                    prop.Separator = fparam.Status(0).separator
                End If

                r = True
            End If

            If TypeOf f Is DeviceSchema.DTMFunctionsSchemaStandardFunction Then
                Dim sfParam As DeviceSchema.DTMFunctionsSchemaStandardFunction = f
                prop.Type = "StandardFunction"
                If sfParam.functionIdSpecified = True Then prop.FunctionId = sfParam.functionId
                prop.Name = sfParam.name
                ' StandardFunction entries carry no label here, so Label is always reported as
                ' empty.
                prop.Label = ""
                If ((sfParam.Status Is Nothing = False) AndAlso (sfParam.Status.Length <> 0)) Then
                    prop.Toggle = sfParam.Status(0).toggle
                    prop.Checked = sfParam.Status(0).checked
                    prop.Enabled = sfParam.Status(0).enabled
                    prop.Hidden = sfParam.Status(0).hidden
                    prop.Separator = sfParam.Status(0).separator
                End If
                r = True
            End If


        End If
        Return r
    End Function


    ''' <summary>
    ''' Writes prop back into the named entry. The id is marked as specified even if it was not
    ''' before, and status is written only when prop.StatusSpecified is True. Unknown names and
    ''' Document entries are left untouched.
    ''' </summary>
    Friend Function SetFunctionAttribute(ByVal name As String, ByVal prop As FunctionAttribute) As Boolean
        Dim r As Boolean = False
        If mFunctionInfoList.ContainsKey(name) = True Then
            Dim f As Object = mFunctionInfoList(name)

            If TypeOf f Is DeviceSchema.DTMFunctionsSchemaFunction Then
                Dim fparam As DeviceSchema.DTMFunctionsSchemaFunction = f

                fparam.functionId = prop.FunctionId
                fparam.functionIdSpecified = True
                ' The dictionary key is not updated, so renaming an entry here leaves it reachable
                ' only under its old name.
                fparam.name = prop.Name
                fparam.label = prop.Label
                If prop.StatusSpecified = True Then
                    ' An empty Status array is grown to one element so that Status(0) exists
                    ' before it is written.
                    If fparam.Status.Length = 0 Then
                        ReDim Preserve fparam.Status(0)
                        fparam.Status(0) = New DeviceSchema.DTMFunctionsSchemaStatus
                    End If

                    fparam.Status(0).toggle = prop.Toggle
                    fparam.Status(0).checked = prop.Checked
                    fparam.Status(0).enabled = prop.Enabled
                    fparam.Status(0).hidden = prop.Hidden
                    fparam.Status(0).separator = prop.Separator

                    ' The Specified flags make the serializer emit these attributes in
                    ' GetXmlDocument output.
                    fparam.Status(0).toggleSpecified = True
                    fparam.Status(0).checkedSpecified = True
                    fparam.Status(0).enabledSpecified = True
                    fparam.Status(0).hiddenSpecified = True
                    fparam.Status(0).separatorSpecified = True


                End If
            End If

            ' Prop.Label is not used for StandardFunction entries.
            If TypeOf f Is deviceSchema.DTMFunctionsSchemaStandardFunction Then
                Dim sfParam As DeviceSchema.DTMFunctionsSchemaStandardFunction = f
                sfParam.functionId = prop.FunctionId
                sfParam.functionIdSpecified = True
                sfParam.name = prop.Name
                If prop.StatusSpecified = True Then
                    If sfParam.Status.Length = 0 Then
                        ReDim Preserve sfParam.Status(0)
                        sfParam.Status(0) = New DeviceSchema.DTMFunctionsSchemaStatus
                    End If

                    sfParam.Status(0).toggle = prop.Toggle
                    sfParam.Status(0).checked = prop.Checked
                    sfParam.Status(0).enabled = prop.Enabled
                    sfParam.Status(0).hidden = prop.Hidden
                    sfParam.Status(0).separator = prop.Separator

                    sfParam.Status(0).toggleSpecified = True
                    sfParam.Status(0).checkedSpecified = True
                    sfParam.Status(0).enabledSpecified = True
                    sfParam.Status(0).hiddenSpecified = True
                    sfParam.Status(0).separatorSpecified = True
                End If

            End If


        End If
    End Function

    ''' <summary>
    ''' Fails if the id is unknown or the invoke id is already running. Example: the id of
    ''' Functions.Version with status enabled=1 and hidden unspecified passes both checks. Enabled
    ''' is set to 0 and the container is notified, then an AboutBox is registered under the invoke
    ''' id, shown, and True is returned. A known id with no Case gets False, and enabled is set back
    ''' to 1 with a second notification.
    ''' </summary>
    Public Function StartFunction(ByVal invokeId As String, ByVal functionId As Integer) As Boolean
        If mFunctionIdList.ContainsKey(functionId) = False Or mStartingFunction.ContainsKey(invokeId) = True Then
            SharedResource.trace.TraceEvent(System.Diagnostics.TraceEventType.Warning, 0, "Specified fuction id is not found, otherwise excuting")
            Return False
        End If

        Dim f As Object = mFunctionInfoList(mFunctionIdList(functionId))

        Dim funcStatus As DeviceSchema.DTMFunctionsSchemaStatus = Nothing

        If TypeOf (f) Is DeviceSchema.DTMFunctionsSchemaFunction Then
            Dim func As DeviceSchema.DTMFunctionsSchemaFunction = f
            If func.Status.Length <> 0 Then funcStatus = func.Status(0)
        End If

        If TypeOf (f) Is DeviceSchema.DTMFunctionsSchemaStandardFunction Then
            Dim func As DeviceSchema.DTMFunctionsSchemaStandardFunction = f
            If func.Status.Length <> 0 Then funcStatus = func.Status(0)
        End If



        If funcStatus Is Nothing = False Then
            ' Only flags marked as specified are checked: hidden=1 blocks a start, and so does any
            ' enabled value other than 1.
            If funcStatus.hiddenSpecified = True And funcStatus.hidden = 1 Then
                SharedResource.trace.TraceEvent(System.Diagnostics.TraceEventType.Warning, 0, "the function is hidden")
                Return False
            End If
            If funcStatus.enabledSpecified = True And funcStatus.enabled <> 1 Then
                SharedResource.trace.TraceEvent(System.Diagnostics.TraceEventType.Warning, 0, "the function is disable")
                Return False
            End If
        End If

        ' Enabled is cleared before launch, so a second start of the same function fails the
        ' enabled check when enabledSpecified is True, until OnFunctionClosed sets it back to 1.
        If funcStatus Is Nothing = False Then
            funcStatus.enabled = 0
            Me.NotifyChanged()
        End If

        Dim r As Boolean = False

        Select Case functionId
            Case Functions.Version
                Dim v As New AboutBox(Me.mFdtInterfaceImpl)

                v.InvokeId = invokeId
                v.FunctionId = functionId
                ' Closing the form routes through OnFunctionClosed, which unregisters it and
                ' restores its status.
                AddHandler v.Closed, AddressOf Me.OnFunctionClosed

                Dim ia As IItgApplication = v
                ' Registered before StartForm because OnFunctionClosed ignores invoke ids that are
                ' not in this dictionary.
                mStartingFunction.Add(invokeId, ia)

                mFdtInterfaceImpl.StartForm(v)
                r = True

            Case Else
                r = False
        End Select

        If r = False Then
            ' Dictionary.Remove just returns False when the key is absent, so this is harmless on
            ' the Case Else path where nothing was added.
            mStartingFunction.Remove(invokeId)
            If funcStatus Is Nothing = False Then
                funcStatus.enabled = 1
                Me.NotifyChanged()
            End If
        End If

        Return r

    End Function

    ''' <summary>
    ''' Returns False for an unknown invoke id; otherwise it returns the application's
    ''' RequestToClose result. Unregistering happens later in OnFunctionClosed, not here.
    ''' </summary>
    Public Function StopFunction(ByVal invokeId As String) As Boolean

        If mStartingFunction.ContainsKey(invokeId) = False Then
            Return False
        End If

        Dim r As Boolean = False
        Dim id As Integer
        Dim ia As IItgApplication = mStartingFunction(invokeId)
        id = ia.FunctionId
        r = ia.RequestToClose()

        Return r

    End Function

    Public Sub OnFunctionClosed(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Senders that are not IItgApplication, and invoke ids already removed, are ignored, so a
        ' repeated close is acted on once.
        If TypeOf (sender) Is IItgApplication Then
            Dim r As IItgApplication = sender
            Dim invokeId As String = r.InvokeId
            Dim functionId As Integer = r.FunctionId
            If mStartingFunction.ContainsKey(invokeId) = False Then
                Return
            End If

            ' The container is told the application closed before the invoke id is removed and the
            ' status restored.
            If TypeOf (mFdtInterfaceImpl.FdtContainer) Is Jigfdt.FDT100.IDtmEvents Then
                Dim dtmEvent As Jigfdt.FDT100.IDtmEvents = mFdtInterfaceImpl.FdtContainer
                dtmEvent.OnApplicationClosed(invokeId)
            End If
            mStartingFunction.Remove(invokeId)

            ' Assumes the application's FunctionId still maps to an entry; an unknown id makes the
            ' dictionary lookup throw.
            Dim f As Object = mFunctionInfoList(mFunctionIdList(functionId))

            Dim funcStatus As DeviceSchema.DTMFunctionsSchemaStatus = Nothing

            If TypeOf (f) Is DeviceSchema.DTMFunctionsSchemaFunction Then
                Dim func As DeviceSchema.DTMFunctionsSchemaFunction = f
                If ((func.Status Is Nothing = False) AndAlso (func.Status.Length <> 0)) Then funcStatus = func.Status(0)
            End If

            If TypeOf (f) Is DeviceSchema.DTMFunctionsSchemaStandardFunction Then
                Dim func As DeviceSchema.DTMFunctionsSchemaStandardFunction = f
                If ((func.Status Is Nothing = False) AndAlso (func.Status.Length <> 0)) Then funcStatus = func.Status(0)
            End If

            If funcStatus Is Nothing = False Then
                funcStatus.enabled = 1
            End If

            ' Notification is sent even when there is no status to restore.
            Me.NotifyChanged()
        End If


    End Sub


End Class
