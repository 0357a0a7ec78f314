''' <summary>
''' Holds the device's function menu tree, loaded from an XML template, and launches, tracks and
''' closes the forms that run those functions. Init deserializes the template, and MakeList walks it
''' into two dictionaries: name to schema node, and function ID to name. The attribute getters and
''' setters, StartFunction and OnFunctionClosed all look nodes up through these. Running launches
''' are keyed by the caller's invoke ID; a function's Status is disabled while it runs and
''' re-enabled when its form closes, and the container is told through NotifyChanged. Only the
''' schema and dictionaries survive serialization, so InitAfterPreload rebuilds the runtime lists
''' after a reload.
''' </summary>
<Serializable()> _
Friend Class DtmFunction
    Implements IDisposable

    ''' <summary>
    ''' Re-attaches the owning object; mCommMainImpl is not serialized, so it is Nothing after a
    ''' reload until set here.
    ''' </summary>
    Friend _
       WriteOnly Property CommMain() As CommMainImpl
        Set(ByVal value As CommMainImpl)
            mCommMainImpl = value
        End Set
    End Property
    <NonSerialized()> _
    Private mCommMainImpl As CommMainImpl

    '設定ファイルクラス
    Private mFunctionsInfo As Draviria.DeviceSchema.DTMFunctionsSchema
    'メニュー項目リスト
    Private mFunctionInfoList As IDictionary(Of String, Object)
    ''' <summary>
    ''' Maps function ID to name, and only nodes whose functionIdSpecified is True get an entry.
    ''' Documents appear only in mFunctionInfoList, keyed by label.
    ''' </summary>
    Private mFunctionIdList As IDictionary(Of Integer, String)
    '実行中のファンクションのリスト
    <NonSerialized()> _
    Private mRuningFunctionList As IDictionary(Of String, IApplication)
    ''' <summary>
    ''' Keeps each FormManager referenced until its message loop exits.
    ''' </summary>
    <NonSerialized()> _
    Private mFormManager As IList(Of FormManager)

    Friend Sub New(ByVal parent As CommMainImpl)
        mCommMainImpl = parent
    End Sub

#Region " IDisposable Support "
    ' To detect redundant calls
    <NonSerialized()> _
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' A second call does nothing. Clear needs the dictionaries that Init or deserialization
        ' has filled.
        If Not Me.disposedValue Then
            mFunctionIdList.Clear()
            mFunctionInfoList.Clear()
            mFunctionsInfo = Nothing
        End If

        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    '機能客観リストの初期化
    Friend Sub Init()
        ' The running-launch list and the form list are recreated here and in InitAfterPreload
        ' because neither is serialized.
        Me.mRuningFunctionList = New Dictionary(Of String, IApplication)()
        Me.mFormManager = New List(Of FormManager)()

        Dim xmlText As String
        Dim rootSchema As Draviria.DeviceSchema.DTMFunctionsSchemaFDT
        'デバイスタイプリスト情報の作成 
        xmlText = DocTemplate.ReadXmlTextFile(My.Resources.FunctionXmlTemplate)
        mFunctionsInfo = New Draviria.DeviceSchema.DTMFunctionsSchema()
        mFunctionsInfo.Deserialize(xmlText)
        '辞書の初期化
        mFunctionInfoList = New Dictionary(Of String, Object)()
        mFunctionIdList = New Dictionary(Of Integer, String)()
        '辞書の作成
        rootSchema = CType(mFunctionsInfo.Items(0), Draviria.DeviceSchema.DTMFunctionsSchemaFDT)
        MakeList(rootSchema.Functions(0), mFunctionInfoList, mFunctionIdList)
    End Sub

    ''' <summary>
    ''' Used instead of Init after the object is restored from serialized state. The schema and
    ''' dictionaries come back with it, but the runtime lists must be rebuilt.
    ''' </summary>
    Friend Sub InitAfterPreload()
        Me.mRuningFunctionList = New Dictionary(Of String, IApplication)()
        Me.mFormManager = New List(Of FormManager)()

        'ステータスを復旧
        For Each funcId As String In Me.mFunctionIdList.Keys
            Dim funcName As String
            funcName = Me.mFunctionIdList.Item(CInt(funcId))
            Dim funcSchema As Object = Me.mFunctionInfoList.Item(funcName)

            Dim status As Draviria.DeviceSchema.DTMFunctionsSchemaStatus = Nothing
            If TypeOf funcSchema Is Draviria.DeviceSchema.DTMFunctionsSchemaFunction Then
                Dim funcObj As Draviria.DeviceSchema.DTMFunctionsSchemaFunction = DirectCast(funcSchema, Draviria.DeviceSchema.DTMFunctionsSchemaFunction)
                If Not funcObj.Status Is Nothing AndAlso funcObj.Status.Length <> 0 Then
                    status = funcObj.Status(0)
                End If
            End If
            If TypeOf funcSchema Is Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction Then
                Dim funcObj As Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction = DirectCast(funcSchema, Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction)
                If Not funcObj.Status Is Nothing AndAlso funcObj.Status.Length <> 0 Then
                    status = funcObj.Status(0)
                End If
            End If
            ' For every node with an ID whose Status has hidden = 0, enabled is forced to 1, so a
            ' function saved while disabled by a running launch is usable again. Hidden nodes keep
            ' their stored value.
            If Not status Is Nothing Then
                'hiddenが0ならenabledをonに　それ以外はデフォルト
                If status.hidden = 0 Then
                    status.enabled = 1
                End If
            End If
        Next

    End Sub

    '機能客観リスト辞書を再帰的に作成
    Private Sub MakeList(ByVal fObj As Object, ByVal fList As IDictionary(Of String, Object), ByVal idList As IDictionary(Of Integer, String))
        ' Recursive walk that adds each Function and StandardFunction under its name and each
        ' Document under its label. Dictionary.Add throws ArgumentException on a repeated key, so
        ' names, labels and IDs must be unique across the whole tree.
        If TypeOf fObj Is Draviria.DeviceSchema.DTMFunctionsSchemaFunctions Then
            Dim fs As Draviria.DeviceSchema.DTMFunctionsSchemaFunctions = DirectCast(fObj, Draviria.DeviceSchema.DTMFunctionsSchemaFunctions)
            For Each item As Object In fs.GroupSingle
                If TypeOf item Is Draviria.DeviceSchema.DTMFunctionsSchemaFunction Then
                    Dim f As Draviria.DeviceSchema.DTMFunctionsSchemaFunction
                    f = DirectCast(item, Draviria.DeviceSchema.DTMFunctionsSchemaFunction)
                    fList.Add(f.name, item)
                    If (f.functionIdSpecified) Then
                        idList.Add(f.functionId, f.name)
                    End If
                End If
                If TypeOf item Is Draviria.DeviceSchema.DTMFunctionsSchemaDocument Then
                    Dim d As Draviria.DeviceSchema.DTMFunctionsSchemaDocument = DirectCast(item, Draviria.DeviceSchema.DTMFunctionsSchemaDocument)
                    fList.Add(d.label, item)
                End If
                If TypeOf item Is Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction Then
                    Dim sf As Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction
                    sf = DirectCast(item, Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction)
                    fList.Add(sf.name, item)
                    If (sf.functionIdSpecified) Then
                        idList.Add(sf.functionId, sf.name)
                    End If
                End If
            Next
            ' Nested groups are visited after all leaf items of this group, depth first.
            For Each item As Object In fs.GroupCollection
                If TypeOf item Is Draviria.DeviceSchema.DTMFunctionsSchemaFunctions Then
                    MakeList(item, fList, idList)
                End If
                If TypeOf item Is Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunctions Then
                    MakeList(item, fList, idList)
                End If
            Next
        End If
        ' Inside a StandardFunctions group only Function items and nested Functions groups are
        ' taken; other item types are skipped.
        If TypeOf fObj Is Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunctions Then
            Dim sfs As Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunctions = DirectCast(fObj, Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunctions)
            For Each item As Object In sfs.groupStandardFunctions
                If TypeOf item Is Draviria.DeviceSchema.DTMFunctionsSchemaFunction Then
                    Dim f As Draviria.DeviceSchema.DTMFunctionsSchemaFunction
                    f = DirectCast(item, Draviria.DeviceSchema.DTMFunctionsSchemaFunction)
                    fList.Add(f.name, item)
                    If (f.functionIdSpecified) Then
                        idList.Add(f.functionId, f.name)
                    End If
                End If
                If TypeOf item Is Draviria.DeviceSchema.DTMFunctionsSchemaFunctions Then
                    MakeList(item, fList, idList)
                End If
            Next
        End If
    End Sub

    'Property
    Friend ReadOnly Property FunctionInfoList() As IDictionary(Of String, Object)
        Get
            Return Me.mFunctionInfoList
        End Get
    End Property

    ''' <summary>
    ''' Serializes the live schema, so changes made through SetFunctionAttribute show up in the
    ''' returned XML.
    ''' </summary>
    Friend Function GetXmlDocument() As String
        Dim retVal As String
        retVal = Me.mFunctionsInfo.SerializeXdr()
        Return retVal
    End Function

    ''' <summary>
    ''' Nothing is sent when the container does not implement IDtmEvents.
    ''' </summary>
    Friend Sub NotifyChanged()
        'BUGID:10244 機能、デバイスタイプリストに変更があった場合変更通知を行う
        If TypeOf Me.mCommMainImpl.FdtContainer Is Jigfdt.Fdt100.IDtmEvents Then
            Dim iEvent As Jigfdt.Fdt100.IDtmEvents = CType(Me.mCommMainImpl.FdtContainer, Jigfdt.Fdt100.IDtmEvents)
            iEvent.OnFunctionChanged(Me.mCommMainImpl.SystemTag)
        End If
    End Sub

    'クライアントからファンクション属性の取得
    Friend Function GetFunctionAttribute(ByVal name As [String], ByVal prop As FunctionAttribute) As Boolean
        Dim hasAttribute As Boolean = False
        If Me.mFunctionInfoList.ContainsKey(name) Then
            Dim funcSchema As Object = Me.mFunctionInfoList.Item(name)
            'ファンクション
            If TypeOf funcSchema Is Draviria.DeviceSchema.DTMFunctionsSchemaFunction Then
                Dim funcObj As Draviria.DeviceSchema.DTMFunctionsSchemaFunction
                funcObj = DirectCast(funcSchema, Draviria.DeviceSchema.DTMFunctionsSchemaFunction)
                prop.Type = "Function"
                ' Without a stored ID, prop.FunctionId keeps whatever value the caller gave it.
                If funcObj.functionIdSpecified Then
                    prop.FunctionId = funcObj.functionId
                End If
                prop.Name = funcObj.name
                prop.Label = funcObj.label
                ' Status fields are copied only when a Status element exists; otherwise prop keeps
                ' its own StatusSpecified and default values.
                If Not funcObj.Status Is Nothing AndAlso funcObj.Status.Length <> 0 Then
                    prop.StatusSpecified = True
                    prop.Toggle = funcObj.Status(0).toggle
                    prop.Checked = funcObj.Status(0).checked
                    prop.Enabled = funcObj.Status(0).enabled
                    prop.Hidden = funcObj.Status(0).hidden
                    prop.Separator = funcObj.Status(0).separator
                End If
                hasAttribute = True
            End If
            '標準ファンクション
            If TypeOf funcSchema Is Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction Then
                Dim funcObj As Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction
                funcObj = DirectCast(funcSchema, Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction)
                prop.Type = "StandardFunction"
                If funcObj.functionIdSpecified Then
                    prop.FunctionId = funcObj.functionId
                End If
                prop.Name = funcObj.name
                ' Standard functions carry no label in this mapping, so an empty string is
                ' reported.
                prop.Label = ""
                If Not funcObj.Status Is Nothing AndAlso funcObj.Status.Length <> 0 Then
                    prop.StatusSpecified = True
                    prop.Toggle = funcObj.Status(0).toggle
                    prop.Checked = funcObj.Status(0).checked
                    prop.Enabled = funcObj.Status(0).enabled
                    prop.Hidden = funcObj.Status(0).hidden
                    prop.Separator = funcObj.Status(0).separator
                End If
                hasAttribute = True
            End If
        End If
        Return hasAttribute
    End Function

    'クライアントからファンクション属性の設定
    Friend Function SetFunctionAttribute(ByVal name As [String], ByVal prop As FunctionAttribute) As Boolean
        Dim result As Boolean = False
        If Me.mFunctionInfoList.ContainsKey(name) Then
            Dim funcSchema As Object = Me.mFunctionInfoList.Item(name)
            'ファンクション
            If TypeOf funcSchema Is Draviria.DeviceSchema.DTMFunctionsSchemaFunction Then
                Dim funcObj As Draviria.DeviceSchema.DTMFunctionsSchemaFunction
                funcObj = DirectCast(funcSchema, Draviria.DeviceSchema.DTMFunctionsSchemaFunction)
                ' Must run before the fields below are overwritten, because it needs the old name
                ' and old ID to remove the stale dictionary keys.
                RekeyFunction(name, funcObj.functionIdSpecified, funcObj.functionId, prop, funcSchema)
                ' The ID is always stored and marked specified, so a prop whose FunctionId was
                ' never set gives the node ID 0.
                funcObj.functionId = prop.FunctionId
                funcObj.functionIdSpecified = True
                funcObj.name = prop.Name
                funcObj.label = prop.Label
                result = True
                If prop.StatusSpecified Then
                    If funcObj.Status Is Nothing OrElse funcObj.Status.Length = 0 Then
                        ' Array.Resize on Nothing creates a one-element array, so a node without
                        ' Status gets a fresh one.
                        Array.Resize(funcObj.Status, 1)
                        funcObj.Status(0) = New Draviria.DeviceSchema.DTMFunctionsSchemaStatus()
                    End If
                    funcObj.Status(0).toggle = prop.Toggle
                    funcObj.Status(0).checked = prop.Checked
                    funcObj.Status(0).enabled = prop.Enabled
                    funcObj.Status(0).hidden = prop.Hidden
                    funcObj.Status(0).separator = prop.Separator
                    ' The Specified flags are set so the serializer writes every status value out.
                    funcObj.Status(0).toggleSpecified = True
                    funcObj.Status(0).checkedSpecified = True
                    funcObj.Status(0).enabledSpecified = True
                    funcObj.Status(0).hiddenSpecified = True
                    funcObj.Status(0).separatorSpecified = True

                End If
            End If
            '標準ファンクション
            If TypeOf funcSchema Is Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction Then
                Dim funcObj As Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction
                funcObj = DirectCast(funcSchema, Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction)
                RekeyFunction(name, funcObj.functionIdSpecified, funcObj.functionId, prop, funcSchema)
                funcObj.functionId = prop.FunctionId
                funcObj.functionIdSpecified = True
                ' Unlike Function nodes, the label is left unchanged here.
                funcObj.name = prop.Name
                result = True
                If prop.StatusSpecified Then
                    If funcObj.Status Is Nothing OrElse funcObj.Status.Length = 0 Then
                        Array.Resize(funcObj.Status, 1)
                        funcObj.Status(0) = New Draviria.DeviceSchema.DTMFunctionsSchemaStatus()
                    End If
                    funcObj.Status(0).toggle = prop.Toggle
                    funcObj.Status(0).checked = prop.Checked
                    funcObj.Status(0).enabled = prop.Enabled
                    funcObj.Status(0).hidden = prop.Hidden
                    funcObj.Status(0).separator = prop.Separator
                    funcObj.Status(0).toggleSpecified = True
                    funcObj.Status(0).checkedSpecified = True
                    funcObj.Status(0).enabledSpecified = True
                    funcObj.Status(0).hiddenSpecified = True
                    funcObj.Status(0).separatorSpecified = True
                End If
            End If

        End If
        Return result
    End Function

    ''' <summary>
    ''' Example: renaming "A" with ID 5 to "B" with ID 7 removes ID 5 and key "A", then maps 7 to
    ''' "B" and "B" to the node. Assigning through Item overwrites silently, so a new name or ID
    ''' already used by another node replaces that node's entry.
    ''' </summary>
    Private Sub RekeyFunction(ByVal oldName As String, ByVal idSpecified As Boolean, ByVal oldId As Integer, ByVal prop As FunctionAttribute, ByVal funcSchema As Object)
        If idSpecified Then
            Me.mFunctionIdList.Remove(oldId)
        End If
        Me.mFunctionIdList.Item(prop.FunctionId) = prop.Name
        Me.mFunctionInfoList.Remove(oldName)
        Me.mFunctionInfoList.Item(prop.Name) = funcSchema
    End Sub

    Friend Function StartFunction(ByVal invokeId As String, ByVal functionId As Integer) As Boolean
        ' Rejects an unknown function ID or an invoke ID that is already running; Or evaluates
        ' both tests.
        If Not Me.mFunctionIdList.ContainsKey(functionId) Or Me.mRuningFunctionList.ContainsKey(invokeId) Then
            SharedResource.TraceEvent(TraceEventType.Warning, 0, "Specified fuction id is not found, otherwise excuting")
            Return False
        End If
        'ステータスをチェック
        Dim funcName As String
        Dim funcSchema As Object
        funcName = Me.mFunctionIdList.Item(functionId)
        funcSchema = Me.mFunctionInfoList.Item(funcName)
        Dim status As Draviria.DeviceSchema.DTMFunctionsSchemaStatus = Nothing
        If TypeOf funcSchema Is Draviria.DeviceSchema.DTMFunctionsSchemaFunction Then
            Dim funcObj As Draviria.DeviceSchema.DTMFunctionsSchemaFunction = DirectCast(funcSchema, Draviria.DeviceSchema.DTMFunctionsSchemaFunction)
            If Not funcObj.Status Is Nothing AndAlso Not funcObj.Status.Length = 0 Then
                status = funcObj.Status(0)
            End If
        End If
        If TypeOf funcSchema Is Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction Then
            Dim funcObj As Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction = DirectCast(funcSchema, Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction)
            If Not funcObj.Status Is Nothing AndAlso Not funcObj.Status.Length = 0 Then
                status = funcObj.Status(0)
            End If
        End If
        ' A node is blocked only when hidden is specified and equals 1, or enabled is specified
        ' and is anything other than 1. A node with no Status always passes.
        If Not status Is Nothing Then
            If status.hiddenSpecified And status.hidden = 1 Then
                SharedResource.TraceEvent(TraceEventType.Warning, 0, "the function is hidden")
                Return False
            End If
            If status.enabledSpecified And status.enabled <> 1 Then
                SharedResource.TraceEvent(TraceEventType.Warning, 0, "the function is disable")
                Return False
            End If
        End If
        ' The function is marked disabled and the container notified before the form opens. Later
        ' StartFunction calls for it are then refused while it runs, provided enabledSpecified is
        ' True.
        If Not status Is Nothing Then
            '実行中はステータスをdisableに
            status.enabled = 0
            NotifyChanged()
        End If

        '実行
        Dim ret As Boolean = False
        ' ID 3 is the only ID wired to a form; every other ID ends with ret False and the status
        ' restored.
        Select Case functionId
            Case 3
                Dim app As AboutBox = New AboutBox(Me.mCommMainImpl)
                app.InvokeId = invokeId
                app.FunctionId = functionId
                ' FormClosed routes to OnFunctionClosed, which removes the invoke ID and
                ' re-enables the function.
                AddHandler app.FormClosed, AddressOf OnFunctionClosed
                Me.mRuningFunctionList.Add(invokeId, app)
                Me.StartForm(app)
                ret = True
            Case Else
                ret = False
        End Select
        '成果が失敗の場合はステータスをenableに戻る
        If Not ret Then
            ' On this path the invoke ID was never added, so this Remove finds nothing.
            Me.mRuningFunctionList.Remove(invokeId)
            If Not status Is Nothing Then
                status.enabled = 1
                NotifyChanged()
            End If
        End If

        Return ret
    End Function

    ''' <summary>
    ''' Returns False for an unknown invoke ID, otherwise the result of RequestToClose. The running
    ''' entry and status are left for OnFunctionClosed to clear when the form actually closes.
    ''' </summary>
    Public Function StopFunction(ByVal invokeId As String) As Boolean
        If Not Me.mRuningFunctionList.ContainsKey(invokeId) Then
            Return False
        End If
        Dim retVal As Boolean = False
        Dim app As IApplication
        app = Me.mRuningFunctionList.Item(invokeId)
        Dim fId As Integer = app.FunctionId
        '現状開いているフォームを全て閉じる
        retVal = app.RequestToClose()

        Return retVal
    End Function

    ''' <summary>
    ''' Ignores senders that are not IApplication and invoke IDs no longer tracked, so a repeated
    ''' close does nothing. Otherwise it tells the container the application closed, drops the
    ''' entry, sets enabled back to 1 and notifies.
    ''' </summary>
    Friend Sub OnFunctionClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        If Not TypeOf (sender) Is IApplication Then
            Return
        End If
        Dim app As IApplication
        app = CType(sender, IApplication)
        Dim invId As String
        Dim funcId As Integer
        invId = app.InvokeId
        funcId = app.FunctionId
        If Me.mRuningFunctionList.ContainsKey(invId) Then
            If TypeOf Me.mCommMainImpl.FdtContainer Is Jigfdt.Fdt100.IDtmEvents Then
                Dim iEvent As Jigfdt.Fdt100.IDtmEvents = CType(Me.mCommMainImpl.FdtContainer, Jigfdt.Fdt100.IDtmEvents)
                iEvent.OnApplicationClosed(invId)
            End If
            Me.mRuningFunctionList.Remove(invId)

            Dim funcName As String
            Dim funcSchema As Object
            funcName = mFunctionIdList.Item(funcId)
            funcSchema = Me.mFunctionInfoList.Item(funcName)
            Dim status As Draviria.DeviceSchema.DTMFunctionsSchemaStatus = Nothing
            If TypeOf funcSchema Is Draviria.DeviceSchema.DTMFunctionsSchemaFunction Then
                Dim funcObj As Draviria.DeviceSchema.DTMFunctionsSchemaFunction = DirectCast(funcSchema, Draviria.DeviceSchema.DTMFunctionsSchemaFunction)
                If Not funcObj.Status Is Nothing AndAlso funcObj.Status.Length <> 0 Then
                    status = funcObj.Status(0)
                End If
            End If
            If TypeOf funcSchema Is Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction Then
                Dim funcObj As Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction = DirectCast(funcSchema, Draviria.DeviceSchema.DTMFunctionsSchemaStandardFunction)
                If Not funcObj.Status Is Nothing AndAlso funcObj.Status.Length <> 0 Then
                    status = funcObj.Status(0)
                End If
            End If
            If Not status Is Nothing Then
                '実行中はステータスをenableに戻す
                status.enabled = 1
            End If
            ' The container is notified even when the node has no Status to change.
            NotifyChanged()
        End If
        Return
    End Sub

    Private Sub XXXFunction(ByVal invokeId As String, ByVal args As Object)
        If TypeOf Me.mCommMainImpl.FdtContainer Is Jigfdt.Fdt100.IDtmEvents Then
            Dim iEvent As Jigfdt.Fdt100.IDtmEvents = CType(Me.mCommMainImpl.FdtContainer, Jigfdt.Fdt100.IDtmEvents)
            iEvent.OnProgress(Me.mCommMainImpl.SystemTag, "InvokeFunction", 0, True)

            System.Threading.Thread.Sleep(1000)
            iEvent.OnProgress(Me.mCommMainImpl.SystemTag, "InvokeFunction", 50, True)
            System.Threading.Thread.Sleep(1000)
            iEvent.OnProgress(Me.mCommMainImpl.SystemTag, "InvokeFunction", 100, True)
            System.Threading.Thread.Sleep(1000)
            iEvent.OnProgress(Me.mCommMainImpl.SystemTag, "InvokeFunction", 100, False)

            iEvent.OnInvokedFunctionFinished(invokeId, True)
        End If
    End Sub

    ''' <summary>
    ''' The FormManager is held in mFormManager until it raises MessageLoopExit, when
    ''' OnMessageLoopExit drops it.
    ''' </summary>
    Friend Sub StartForm(ByVal frm As System.Windows.Forms.Form)
        Dim fm As FormManager = New FormManager(frm)
        AddHandler fm.MessageLoopExit, AddressOf OnMessageLoopExit
        Me.mFormManager.Add(fm)
    End Sub

    Private Sub OnMessageLoopExit(ByVal sendor As FormManager)
        Me.mFormManager.Remove(sendor)
    End Sub

End Class
