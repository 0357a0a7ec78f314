' Builds the inverter DTM's function menu and runs its functions for the FDT container. Init reads
' an XML template, fills each @...@ placeholder with a localized resource string, deletes Function
' elements the connected model does not offer, then deserializes the text and indexes every entry
' by name and by function id through MakeList. GetFunctionAttribute, SetFunctionAttribute and
' GetXmlDocument then read, edit and re-serialize that tree. StartFunction and StopFunction launch
' or close a function for an invoke id, track it in mStartingFunction and flip the entry's Status
' enabled flag, with OnFunctionClosed undoing both and NotifyChanged informing the container. Init
' must run after construction and before any other member, because it creates the dictionaries
' they all use.
Imports System.IO
Imports System.Runtime.InteropServices
Imports Draviria.DeviceSchema
Imports Draviria.Inverter.ControlSetting
Imports Draviria.Inverter.Trans
Imports Jigfdt.Fdt100

<ComVisible(False)> _
Partial Public Class DtmFunction
    Implements IDisposable

    Private disposedValue As Boolean = False        ' 重複する呼び出しを検出するには

    ''' <summary>
    ''' Deserialized function tree built by Init; GetXmlDocument serializes it and Dispose drops it.
    ''' </summary>
    Private mFunctionsInfo As DTMFunctionsSchema

    ''' <summary>
    ''' Every menu entry keyed by its name, or by its label for Document entries, so names and
    ''' labels share one key space and must not collide; values are the schema objects themselves,
    ''' tested with TypeOf before use.
    ''' </summary>
    Private mFunctionInfoList As IDictionary(Of String, Object)

    ''' <summary>
    ''' Maps functionId to entry name, filled only for entries whose functionIdSpecified is set;
    ''' StartFunction and OnFunctionClosed resolve an id here and then look the name up in
    ''' mFunctionInfoList.
    ''' </summary>
    Private mFunctionIdList As IDictionary(Of Integer, String)

    ' 現在実行中の函数動作を保持する
    Private mStartingFunction As IDictionary(Of String, IItgApplication)

    ''' <summary>
    ''' Hands out the dictionary itself rather than a copy, so callers see later edits; it is
    ''' Nothing until Init has run and empty after Dispose.
    ''' </summary>
    Public ReadOnly Property FunctionInfoList() As IDictionary(Of String, Object)
        Get
            Return mFunctionInfoList
        End Get
    End Property

    ''' <summary>
    ''' Only stores the owning interface object; nothing else is usable until Init builds the
    ''' function tables.
    ''' </summary>
    Public Sub New(ByVal parent As FdtInterfaceImpl)
        mFdtInterfaceImpl = parent
    End Sub

    ' Dispose pattern advised by Microsoft
    ' メンバーは、.NET のオブジェクト モデルに従って使用可能な場合は IDisposable を実装する必要があります。
    ' https://msdn.microsoft.com/ja-jp/library/b1yfkh5e(v=vs.71).aspx
    ' IDisposable に基づく場合の推奨される Dispose パターンその１と２を参考に実装をする
    ' https://msdn.microsoft.com/ja-jp/library/b1yfkh5e(v=vs.110).aspx#Y0
    ' https://msdn.microsoft.com/ja-jp/library/fs2xkftw(v=vs.110).aspx
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Clears the three dictionaries and drops the tree only on the first call; the
        ' Nothing-conditional calls let Dispose run even when Init never created them.
        If Me.disposedValue = False Then
            Me.mStartingFunction?.Clear()

            Me.mFunctionIdList?.Clear()

            Me.mFunctionInfoList?.Clear()

            mFunctionsInfo = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposable.Dispose
        ' このコードを変更しないでください。クリーンアップを上の Dispose(ByVal disposing As Boolean) に記述します。
        Dispose(True)
        ' Tells the garbage collector that no finalizer needs to run once Dispose has been called
        ' explicitly.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Builds the whole function model in one pass: text substitutions first, then regex removals
    ''' of unavailable elements, then deserialization and indexing. Calling it again replaces both
    ''' lookup dictionaries and mStartingFunction with new instances, so any invocations registered
    ''' before are forgotten.
    ''' </summary>
    Public Sub Init()
        Dim tagReplace As String
        Dim strDocument As String

        ' Wizardへの遷移処理では対象となる機種名を指定するため、送られてきた機種名でDTMFunctionsInformationを書き換える
        ' 機種名の文字列定数はKeysに含める。
        Try
            ' マルチランゲージ対応として_Functions.csvにてresource文字列参照をするようにリソースに文字列設定
            strDocument = DocTemplate.ReadXmlTextFile("InverterDTMFunctions.xml")
            ' String.Replace substitutes every occurrence, so a placeholder used in several
            ' elements is filled everywhere at once; a placeholder with no matching Replace stays
            ' in the text as written.
            strDocument = strDocument.Replace("@invoption@", My.Resources.Strings.FuncMenuInvOption)

            If Not IsNothing(mFdtInterfaceImpl) Then
                ' Both the model-selection menu label and, further down, the mode-change help text
                ' switch to the rating wording when IsSpecifiedType reports a match for the
                ' combined SJP1/WJC1 flags; with no interface object neither placeholder is
                ' replaced.
                If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
                    strDocument = strDocument.Replace("@WizardModelSelection@", My.Resources.Strings.FuncMenuInvTypeSetRating)
                Else
                    strDocument = strDocument.Replace("@WizardModelSelection@", My.Resources.Strings.FuncMenuInvTypeSet)
                End If
            End If

            strDocument = strDocument.Replace("@runoperation@", My.Resources.Strings.FuncMenuRunOperation)
            strDocument = strDocument.Replace("@WizardBasic@", My.Resources.Strings.FuncMenuWizardBasic)
            strDocument = strDocument.Replace("@WizardPid@", My.Resources.Strings.FuncMenuWizardPid)
            strDocument = strDocument.Replace("@WizardAutoTuning@", My.Resources.Strings.FuncMenuWizardAutoTuning)
            strDocument = strDocument.Replace("@FuncHelpInvSave@", My.Resources.Strings.FuncHelpInvSave)
            If Not IsNothing(mFdtInterfaceImpl) Then
                If mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) Then
                    strDocument = strDocument.Replace("@FuncHelpModeChange@", My.Resources.Strings.FuncHelpRatingModeChange)
                Else
                    strDocument = strDocument.Replace("@FuncHelpModeChange@", My.Resources.Strings.FuncHelpModeChange)
                End If
            End If
            strDocument = strDocument.Replace("@FuncHelpReset@", My.Resources.Strings.FuncHelpReset)
            strDocument = strDocument.Replace("@FuncHelpVersion@", My.Resources.Strings.FuncHelpVersion)
            strDocument = strDocument.Replace("@FuncHelpDataConverter@", My.Resources.Strings.FuncHelpDataConverter)
            strDocument = strDocument.Replace("@ControlSetting@", My.Resources.Strings.FuncControlSetting)
            strDocument = strDocument.Replace("@InvTrace@", My.Resources.Strings.FuncInvTrace)
            strDocument = strDocument.Replace("@FuncHelpInvTrace@", My.Resources.Strings.FuncHelpInvTrace)
            strDocument = strDocument.Replace("@Safety@", My.Resources.Strings.FuncSafety)
            strDocument = strDocument.Replace("@FuncHelpSafety@", My.Resources.Strings.FuncHelpSafety)

            ' ModeChangeFunctionの存在確認 要確認。必要なくなった。
            ' Modeが存在しない機種の時には、存在しない機種の時には、function要素は生成しないものとする
            Dim strRegEx As String
            Dim rep As System.Text.RegularExpressions.Regex
            ' Multiline makes ^ match at each line start, so the pattern removes the ModeChange
            ' Function element from its opening line through the nearest </Function> (the lazy
            ' [\s\S]*? stops at the first closing tag), plus the rest of that line and the line
            ' breaks after it. Example: a three-line element followed by CRLF vanishes together
            ' with that CRLF, leaving no blank line behind.
            strRegEx = "^\s*<Function fdt:name=""ModeChange""[\s\S]*?</Function>.*[\r\n]*"
            rep = New System.Text.RegularExpressions.Regex(strRegEx, System.Text.RegularExpressions.RegexOptions.Multiline)
            ' The entry is kept and labelled as mode text followed by "(" device name ")" only
            ' when InvInfoCls, its INVInfo and ModeSelect all exist; any missing link removes the
            ' element instead.
            If Not IsNothing(mFdtInterfaceImpl.InvInfoCls) Then
                If Not IsNothing(mFdtInterfaceImpl.InvInfoCls.INVInfo) Then
                    If Not IsNothing(mFdtInterfaceImpl.InvInfoCls.INVInfo.ModeSelect) Then
                        ' マルチランゲージ対応で、DeviceNameも含めた表記とする
                        tagReplace = My.Resources.Strings.FuncMenuModeChange + "(" + mFdtInterfaceImpl.DeviceName + ")"
                        strDocument = strDocument.Replace("@modechange@", tagReplace)
                    Else
                        strDocument = rep.Replace(strDocument, "")
                    End If
                Else
                    strDocument = rep.Replace(strDocument, "")
                End If
            Else
                strDocument = rep.Replace(strDocument, "")
            End If

            ' DataConverter
            ' ConvertTypeの確認
            ' DataConvertファイルの存在確認を行い、無ければエントリ削除とする
            ' ConvertTypeの言語による対応はなし。英語データが存在すると考え、デフォルトのディレクトリのみで検索をする
            Dim convTypeName As String
            Dim strCsvFileName1 As String
            Dim strCsvFileName2 As String

            ' Same removal pattern, here applied to the DataConverter element whenever no
            ' converter data file can be found.
            rep = New System.Text.RegularExpressions.Regex("^\s*<Function fdt:name=""DataConverter""[\s\S]*?</Function>.*[\r\n]*", System.Text.RegularExpressions.RegexOptions.Multiline)
            If Not IsNothing(mFdtInterfaceImpl.SetIniCls) Then
                ' Only the first ConvertType entry of the current model's SetInvInfo record is
                ' considered; a Nothing or zero-length array removes the entry.
                If Not IsNothing(mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).ConvertType) Then
                    If 0 < mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).ConvertType.Length Then
                        convTypeName = mFdtInterfaceImpl.SetIniCls.SetInvInfo(mFdtInterfaceImpl.InvTypeInfoIndex).ConvertType(0)
                        ' Default-language file first: with installPath P, prefix F and convert
                        ' type C the path is P & "Data\F_Converter_C.csv", and no separator is
                        ' inserted after installPath. If that file is missing, the next branch
                        ' tries P & "Data\F_Converter_C_" & LanguageCode & ".csv". The element is
                        ' removed only when neither exists; otherwise its label reads converter
                        ' text followed by "(C->" device name ")".
                        strCsvFileName1 = SharedResource.installPath & "Data\" & mFdtInterfaceImpl.FilePrefixName _
                            & "_Converter_" & convTypeName & ".csv"
                        If File.Exists(strCsvFileName1) Then
                            ' DataConverter Functionを持つ
                            tagReplace = My.Resources.Strings.FuncMenuDataConverter & "(" + convTypeName + "->" + mFdtInterfaceImpl.DeviceName + ")"
                            strDocument = strDocument.Replace("@dataconverter@", tagReplace)
                        Else
                            strCsvFileName2 = SharedResource.installPath & "Data\" & mFdtInterfaceImpl.FilePrefixName _
                                & "_Converter_" & convTypeName & "_" & mFdtInterfaceImpl.LanguageCode & ".csv"
                            If File.Exists(strCsvFileName2) Then
                                ' DataConverter Functionを持つ
                                tagReplace = My.Resources.Strings.FuncMenuDataConverter & "(" + convTypeName + "->" + mFdtInterfaceImpl.DeviceName + ")"
                                strDocument = strDocument.Replace("@dataconverter@", tagReplace)
                            Else
                                strDocument = rep.Replace(strDocument, "")
                            End If
                        End If
                    Else
                        strDocument = rep.Replace(strDocument, "")
                    End If
                Else
                    strDocument = rep.Replace(strDocument, "")
                End If
            Else
                strDocument = rep.Replace(strDocument, "")
            End If

            If Not IsNothing(mFdtInterfaceImpl) Then
                ' The second converter entry's label is filled only for a non-empty device name,
                ' while its help text is filled whenever the interface object exists.
                If Not String.IsNullOrEmpty(mFdtInterfaceImpl.DeviceName) Then
                    strDocument = strDocument.Replace("@DataConverterB@", My.Resources.Strings.FuncMenuDataConverter)
                End If
                strDocument = strDocument.Replace("@FuncHelpDataConverterB@", My.Resources.Strings.FuncHelpDataConverterB)
            End If

            strDocument = strDocument.Replace("@eeprom@", My.Resources.Strings.FuncMenuInvSave)
            strDocument = strDocument.Replace("@reset@", My.Resources.Strings.FuncMenuReset)
            strDocument = strDocument.Replace("@version@", My.Resources.Strings.FuncMenuVersion)
            strDocument = strDocument.Replace("@help@", My.Resources.Strings.FuncMenuHelp)

            ' Deserialization happens after every substitution and removal, so the tree reflects
            ' the edited text. Items(0) must be the FDT root and its Functions(0) the top menu
            ' group, otherwise the cast or the index fails and the catch below takes over.
            mFunctionsInfo = New DTMFunctionsSchema
            mFunctionsInfo.Deserialize(strDocument)

            mFunctionInfoList = New Dictionary(Of String, Object)
            mFunctionIdList = New Dictionary(Of Integer, String)
            Dim rootFuncs As DTMFunctionsSchemaFDT
            rootFuncs = DirectCast(mFunctionsInfo.Items(0), DTMFunctionsSchemaFDT)

            ' Fills both lookup tables in one recursive pass; Dictionary.Add throws on a repeated
            ' name, label or functionId, which also ends in the catch below.
            MakeList(rootFuncs.Functions(0), mFunctionInfoList, mFunctionIdList)
            ' Created last, so an Init that fails earlier leaves mStartingFunction as Nothing.
            mStartingFunction = New Dictionary(Of String, IItgApplication)
        Catch e As Exception
            ' Any failure is traced with its stack and then replaced by an ArgumentException with
            ' a fixed message, so callers see one exception type whatever went wrong.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, e.Message + e.StackTrace)
            Throw New ArgumentException("It failed in making InverterDTMFunctions.xml file.")
        End Try

    End Sub

    ''' <summary>
    ''' Walks the deserialized menu tree depth-first, adding each leaf to fList and, when it carries
    ''' an id, to idList. A Functions group lists its single entries (GroupSingle) before descending
    ''' into nested Functions or StandardFunctions groups (GroupCollection). A StandardFunctions
    ''' group holds Function leaves and nested Functions groups in one list. Objects of any other
    ''' type are skipped without error.
    ''' </summary>
    Private Sub MakeList(ByVal fObj As Object, ByVal fList As IDictionary(Of String, Object), ByVal idList As IDictionary(Of Integer, String))
        If TypeOf (fObj) Is DTMFunctionsSchemaFunctions Then
            Dim funcs As DTMFunctionsSchemaFunctions
            funcs = DirectCast(fObj, DTMFunctionsSchemaFunctions)
            For Each otherGrp As Object In funcs.GroupSingle
                If TypeOf (otherGrp) Is DTMFunctionsSchemaFunction Then
                    Dim singleFunc As DTMFunctionsSchemaFunction
                    singleFunc = DirectCast(otherGrp, DTMFunctionsSchemaFunction)

                    ' Add rather than indexer assignment, so a second entry with the same name
                    ' throws instead of silently overwriting the first.
                    fList.Add(singleFunc.name, singleFunc)
                    If singleFunc.functionIdSpecified Then
                        idList.Add(singleFunc.functionId, singleFunc.name)
                    End If
                End If

                ' Documents carry no id, so they go into fList only, keyed by label, and
                ' StartFunction can never reach them.
                If TypeOf (otherGrp) Is DTMFunctionsSchemaDocument Then
                    Dim singleDoc As DTMFunctionsSchemaDocument
                    singleDoc = DirectCast(otherGrp, DTMFunctionsSchemaDocument)

                    fList.Add(singleDoc.label, singleDoc)
                End If

                If TypeOf (otherGrp) Is DTMFunctionsSchemaStandardFunction Then
                    Dim singleStdFunc As DTMFunctionsSchemaStandardFunction
                    singleStdFunc = DirectCast(otherGrp, DTMFunctionsSchemaStandardFunction)
                    fList.Add(singleStdFunc.name, singleStdFunc)
                    If singleStdFunc.functionIdSpecified Then
                        idList.Add(singleStdFunc.functionId, singleStdFunc.name)
                    End If
                End If
            Next

            ' Recursion shares the same two dictionaries, so names and ids must be unique across
            ' the whole tree, not just within one group.
            For Each otherGrp As Object In funcs.GroupCollection
                If TypeOf (otherGrp) Is DTMFunctionsSchemaFunctions Then
                    MakeList(otherGrp, fList, idList)
                End If
                If TypeOf (otherGrp) Is DTMFunctionsSchemaStandardFunctions Then
                    MakeList(otherGrp, fList, idList)
                End If
            Next
        End If

        If TypeOf (fObj) Is DTMFunctionsSchemaStandardFunctions Then
            Dim stdFuncs As DTMFunctionsSchemaStandardFunctions
            stdFuncs = DirectCast(fObj, DTMFunctionsSchemaStandardFunctions)
            For Each otherGrp As Object In stdFuncs.groupStandardFunctions
                If TypeOf (otherGrp) Is DTMFunctionsSchemaFunction Then
                    Dim sfunc As DTMFunctionsSchemaFunction
                    sfunc = DirectCast(otherGrp, DTMFunctionsSchemaFunction)
                    fList.Add(sfunc.name, sfunc)
                    If sfunc.functionIdSpecified Then
                        idList.Add(sfunc.functionId, sfunc.name)
                    End If
                End If
                If TypeOf (otherGrp) Is DTMFunctionsSchemaFunctions Then
                    MakeList(otherGrp, fList, idList)
                End If
            Next

        End If
    End Sub

    ''' <summary>
    ''' Serializes mFunctionsInfo as it stands at the moment of the call; before Init the field is
    ''' Nothing and the call throws.
    ''' </summary>
    Public Function GetXmlDocument() As String
        Dim respStr As String
        respStr = mFunctionsInfo.SerializeXdr()

        Return respStr
    End Function

    ''' <summary>
    ''' Calls OnFunctionChanged with the interface's SystemTag only when the container implements
    ''' IDtmEvents, otherwise the change goes unreported; the code here calls it after changing an
    ''' entry's enabled flag.
    ''' </summary>
    Public Sub NotifyChanged()
        If TypeOf mFdtInterfaceImpl.FdtContainer Is IDtmEvents Then
            Dim funcEvent As IDtmEvents
            funcEvent = DirectCast(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
            funcEvent.OnFunctionChanged(mFdtInterfaceImpl.SystemTag)
        End If
    End Sub

    ''' <summary>
    ''' Copies one entry into prop and returns True for Function and StandardFunction entries; an
    ''' unknown name or a Document entry leaves prop untouched and returns False. Only the first
    ''' Status element is read, and StatusSpecified is set only when one exists, so otherwise prop
    ''' keeps whatever status values it already held. FunctionId is likewise left unchanged when the
    ''' entry has no id.
    ''' </summary>
    Friend Function GetFunctionAttribute(ByVal name As String, ByVal prop As FunctionAttribute) As Boolean
        Dim respStatus As Boolean = False

        If mFunctionInfoList.ContainsKey(name) Then
            Dim funcObj As Object
            funcObj = mFunctionInfoList(name)

            If TypeOf (funcObj) Is DTMFunctionsSchemaFunction Then
                Dim funcInf As DTMFunctionsSchemaFunction
                funcInf = DirectCast(funcObj, DTMFunctionsSchemaFunction)

                ' The Type string tells the caller which schema kind answered.
                prop.Type = "Function"
                If (funcInf.functionIdSpecified) Then
                    prop.FunctionId = funcInf.functionId
                End If
                prop.Name = funcInf.name
                prop.Label = funcInf.label

                If Not funcInf.Status Is Nothing AndAlso Not funcInf.Status.Length = 0 Then
                    prop.StatusSpecified = True
                    prop.Toggle = funcInf.Status(0).toggle
                    prop.Checked = funcInf.Status(0).checked

                    prop.Enabled = funcInf.Status(0).enabled
                    prop.Hidden = funcInf.Status(0).hidden
                    prop.Separator = funcInf.Status(0).separator

                End If

                respStatus = True
            End If

            If TypeOf (funcObj) Is DTMFunctionsSchemaStandardFunction Then
                Dim funcInf As DTMFunctionsSchemaStandardFunction
                funcInf = DirectCast(funcObj, DTMFunctionsSchemaStandardFunction)

                prop.Type = "StandardFunction"
                If (funcInf.functionIdSpecified) Then
                    prop.FunctionId = funcInf.functionId
                End If
                prop.Name = funcInf.name
                ' StandardFunction entries have no label here, so Label is reported as empty.
                prop.Label = ""

                If Not funcInf.Status Is Nothing AndAlso Not funcInf.Status.Length = 0 Then
                    prop.StatusSpecified = True
                    prop.Toggle = funcInf.Status(0).toggle
                    prop.Checked = funcInf.Status(0).checked

                    prop.Enabled = funcInf.Status(0).enabled
                    prop.Hidden = funcInf.Status(0).hidden
                    prop.Separator = funcInf.Status(0).separator

                End If

                respStatus = True

            End If
        End If

        Return respStatus
    End Function

    ''' <summary>
    ''' Writes prop back into an existing entry, the reverse of GetFunctionAttribute; Documents and
    ''' unknown names return False. functionId is always written and marked specified, and the name
    ''' field takes prop.Name, but neither the dictionary key nor mFunctionIdList is touched, so
    ''' lookups keep using the name and id recorded by Init. No container notification is sent from
    ''' here.
    ''' </summary>
    Friend Function SetFunctionAttribute(ByVal name As String, ByVal prop As FunctionAttribute) As Boolean
        Dim respStatus As Boolean = False

        If mFunctionInfoList.ContainsKey(name) Then
            Dim funcObj As Object
            funcObj = mFunctionInfoList(name)

            If TypeOf (funcObj) Is DTMFunctionsSchemaFunction Then
                Dim funcInf As DTMFunctionsSchemaFunction
                funcInf = DirectCast(funcObj, DTMFunctionsSchemaFunction)

                funcInf.functionId = prop.FunctionId
                funcInf.functionIdSpecified = True
                funcInf.name = prop.Name
                funcInf.label = prop.Label
                respStatus = True

                If prop.StatusSpecified Then
                    ' A missing or empty Status array is grown to one element holding a fresh
                    ' status object, so the assignments below have a target; an existing array
                    ' keeps any elements past the first.
                    If funcInf.Status Is Nothing OrElse funcInf.Status.Length = 0 Then
                        Array.Resize(funcInf.Status, 1)
                        funcInf.Status(0) = New DTMFunctionsSchemaStatus
                    End If

                    funcInf.Status(0).toggle = prop.Toggle
                    funcInf.Status(0).checked = prop.Checked
                    funcInf.Status(0).enabled = prop.Enabled
                    funcInf.Status(0).hidden = prop.Hidden
                    funcInf.Status(0).separator = prop.Separator
                    ' Setting every Specified flag makes all five attributes appear in the
                    ' serialized status, even when a value is the default.
                    funcInf.Status(0).toggleSpecified = True
                    funcInf.Status(0).checkedSpecified = True
                    funcInf.Status(0).enabledSpecified = True
                    funcInf.Status(0).hiddenSpecified = True
                    funcInf.Status(0).separatorSpecified = True
                End If
            End If

            ' Same write-back for StandardFunction entries, except that no label is stored.
            If TypeOf (funcObj) Is DTMFunctionsSchemaStandardFunction Then
                Dim funcInf As DTMFunctionsSchemaStandardFunction
                funcInf = DirectCast(funcObj, DTMFunctionsSchemaStandardFunction)

                funcInf.functionId = prop.FunctionId
                funcInf.functionIdSpecified = True
                funcInf.name = prop.Name
                respStatus = True

                If prop.StatusSpecified Then
                    If funcInf.Status Is Nothing OrElse funcInf.Status.Length = 0 Then
                        Array.Resize(funcInf.Status, 1)
                        funcInf.Status(0) = New DTMFunctionsSchemaStatus
                    End If

                    funcInf.Status(0).toggle = prop.Toggle
                    funcInf.Status(0).checked = prop.Checked
                    funcInf.Status(0).enabled = prop.Enabled
                    funcInf.Status(0).hidden = prop.Hidden
                    funcInf.Status(0).separator = prop.Separator
                    funcInf.Status(0).toggleSpecified = True
                    funcInf.Status(0).checkedSpecified = True
                    funcInf.Status(0).enabledSpecified = True
                    funcInf.Status(0).hiddenSpecified = True
                    funcInf.Status(0).separatorSpecified = True
                End If


            End If
        End If


        Return respStatus
    End Function

    ''' <summary>
    ''' Names for the function ids; the numbers match the Case values StartFunction dispatches on,
    ''' e.g. ModeChange 13, Version 98 and the wizards 40 to 42.
    ''' </summary>
    Private Enum Functions
        WizardModelSelection = 1
        ModeChange = 13
        RunControl = 2
        UserParamSet = 11
        Eeprom = 3
        Reset = 4
        Version = 98
        WizardBasic = 40
        WizardPid = 41
        WizardAutoTuning = 42
        ControlSetting = 5
        DataConverterB = 6
        InvTrace = 7
        Safety = 8
    End Enum


    ''' <summary>
    ''' Launches the function registered under functionId for the container's invokeId. The id must
    ''' be known, the invokeId not already running, and the entry neither hidden nor disabled. The
    ''' entry's status is then disabled and the container notified, the function is dispatched by
    ''' id, and most branches register a FunctionRunning object whose close callback is
    ''' OnFunctionClosed. When a branch reports failure, the registration is removed and the status
    ''' re-enabled. Once the precondition checks pass, the method returns True whatever the branch
    ''' reported.
    ''' </summary>
    Public Function StartFunction(ByVal invokeId As String, ByVal functionId As Integer) As Boolean
        ' Or does not short-circuit, so both lookups run; an unknown id or a second start under
        ' the same invokeId is refused with a warning.
        If Not mFunctionIdList.ContainsKey(functionId) Or mStartingFunction.ContainsKey(invokeId) Then
            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Specified fuction id is not found, otherwise excuting")
            Return False
        End If

        '参照する Object 取得
        Dim funcObj As Object
        ' Two-step lookup: id to name through mFunctionIdList, then name to entry.
        funcObj = mFunctionInfoList(mFunctionIdList(functionId))

        Dim callStatus As Boolean
        Dim funcStat As DTMFunctionsSchemaStatus = Nothing
        If TypeOf (funcObj) Is DTMFunctionsSchemaFunction Then
            Dim funcInf As DTMFunctionsSchemaFunction
            funcInf = DirectCast(funcObj, DTMFunctionsSchemaFunction)

            ' Only the first Status element is consulted; when the entry has none, funcStat stays
            ' Nothing and the hidden/enabled gates and the flag toggling below are all skipped.
            If Not funcInf.Status Is Nothing AndAlso funcInf.Status.Length <> 0 Then
                funcStat = funcInf.Status(0)
            End If
        End If

        If TypeOf (funcObj) Is DTMFunctionsSchemaStandardFunction Then
            Dim funcInf As DTMFunctionsSchemaStandardFunction
            funcInf = DirectCast(funcObj, DTMFunctionsSchemaStandardFunction)

            If Not funcInf.Status Is Nothing AndAlso funcInf.Status.Length <> 0 Then
                funcStat = funcInf.Status(0)
            End If
        End If

        If Not funcStat Is Nothing Then
            ' Each gate applies only when its attribute is marked specified: hidden = 1 refuses,
            ' and so does any enabled value other than 1. Because a running start leaves enabled
            ' at 0, an entry with enabledSpecified also refuses a second start under a new
            ' invokeId until the first has closed.
            If funcStat.hiddenSpecified And funcStat.hidden = 1 Then
                ' 隠し属性
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "the function is hidden")
                Return False
            ElseIf funcStat.enabledSpecified And Not funcStat.enabled = 1 Then
                ' 使用不可属性
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "the function is disable")
                Return False
            End If
        End If

        ' Enable(0) を設定するだけでFunctionは起動するものとする
        ' STATUS by DTM ---
        ' If { "Status" is defined in Function }
        '  [enabled = 1] then call Function, set "Status"enabled = 0, notify of value changed (STATUS by Container)
        ' ---
        If Not funcStat Is Nothing Then
            ' Disabling the entry is what marks the function as started for the container;
            ' OnFunctionClosed or the failure path at the end of this method sets it back to 1.
            funcStat.enabled = 0
            NotifyChanged()
        End If

        ' 実行処理を行う
        callStatus = False
        Select Case functionId
            Case 1
                ' Run Status確認
                ' 手動によるRun中はNot Available
                If Not mFdtInterfaceImpl Is Nothing Then
                    ' FunctionRunning is registered under invokeId before the modal dialog opens,
                    ' so StopFunction can reach it while the dialog is shown; the Using block
                    ' disposes it when the dialog returns.
                    Using dlg As New FunctionRunning(invokeId, functionId, AddressOf OnFunctionClosed)
                        mStartingFunction.Add(invokeId, dlg)

                        ' ShowDialog blocks until the user closes the type check dialog, so
                        ' StartFunction returns only afterwards.
                        Dim typeCheckDlg As New TypeCheckDlg(mFdtInterfaceImpl.InvTypeInfo.index, mFdtInterfaceImpl)
                        typeCheckDlg.ShowDialog()
                        typeCheckDlg.Dispose()

                    End Using
                    callStatus = True
                Else
                    callStatus = False
                End If
                'NotifyChanged関数内でfunctionChanged()をcontainer に通知済

            Case 13
                Debug.Assert(functionId = 13)
                ' Modeの選択処理として InvModeChangeCheckDialogを起動する
                Dim modeChangeDlg As InvModeChangeCheckDialog
                Dim currentModeStr As String
                Dim selectModeStr As String
                Dim currentModeStrIndex As Integer
                currentModeStr = ""
                selectModeStr = ""

                ' Finds the current mode's string. ModeSelect(0) names the mode parameter,
                ' GetParamInfoIndex locates its ParamInfo, and Values is scanned for the entry
                ' equal to UserValue, taking the Strings entry at the same index. Example: Values
                ' {0, 1}, Strings {"A", "B"} and UserValue 1 give "B"; with no match selectModeStr
                ' stays empty.
                If Not IsNothing(mFdtInterfaceImpl.InvInfoCls.INVInfo.ModeSelect) Then
                    If (0 < mFdtInterfaceImpl.InvInfoCls.INVInfo.ModeSelect.Length) Then
                        Dim strModeSelectLabel As String
                        Dim modePramInfoIndex As Integer
                        strModeSelectLabel = mFdtInterfaceImpl.InvInfoCls.INVInfo.ModeSelect(0)
                        modePramInfoIndex = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(strModeSelectLabel)
                        For currentModeStrIndex = 0 To mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(modePramInfoIndex).Values.Length - 1
                            If (mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(modePramInfoIndex).UserValue = _
                                mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(modePramInfoIndex).Values(currentModeStrIndex)) Then
                                selectModeStr = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(modePramInfoIndex).Strings(currentModeStrIndex)
                                Exit For
                            End If

                        Next

                    End If
                End If

                If Not mFdtInterfaceImpl Is Nothing Then
                    Using dlg As New FunctionRunning(invokeId, functionId, AddressOf OnFunctionClosed)
                        mStartingFunction.Add(invokeId, dlg)

                        ' The dialog receives the interface, the device name and an empty string,
                        ' and is shown modally inside the registration scope.
                        modeChangeDlg = New InvModeChangeCheckDialog(mFdtInterfaceImpl, mFdtInterfaceImpl.DeviceName, "")
                        modeChangeDlg.ShowDialog()
                        modeChangeDlg.Dispose()

                    End Using
                    callStatus = True
                Else
                    callStatus = False
                End If

            ' Success is reported without registering anything in mStartingFunction, so
            ' StopFunction will not find this invokeId.
            Case 2
                ' Run操作相当。手動による操作であるため起動には後処理は不要でそのまま返す。
                '手動によるRun中はNot available
                callStatus = True

            ' InvStoreFlag is raised for the whole time the store dialog is open and lowered again
            ' once it closes.
            Case 3
                ' EEPROMへの書き込み
                If Not mFdtInterfaceImpl Is Nothing Then
                    'EEPROM保存時に他の処理が起動しない用にフラグを操作する
                    mFdtInterfaceImpl.InvStoreFlag = True

                    Using dlg As New FunctionRunning(invokeId, functionId, AddressOf OnFunctionClosed)
                        mStartingFunction.Add(invokeId, dlg)

                        '         ここで、eepStore(保存確認画面,[CANCEL(中断)可能(アニメーションが含まれるため))を起動する処理
                        Dim invStoreDialog As New InvStoreForm(mFdtInterfaceImpl, invokeId)
                        ' The store form also receives invokeId and runs modally while the
                        ' registration is held.
                        invStoreDialog.ShowDialog()
                        invStoreDialog.Dispose()

                    End Using

                    ' 本来の処理終了後にフラグをOFFに戻す
                    mFdtInterfaceImpl.InvStoreFlag = False

                    callStatus = True
                Else
                    callStatus = False
                End If

            ' InvResettingFlag is raised around the modal reset form and lowered afterwards;
            ' unlike the other dialogs, no FunctionRunning is registered here, so StopFunction
            ' cannot reach a reset.
            Case 4
                ' リセット作業中に他の処理を実行しないように処理を指定する
                mFdtInterfaceImpl.InvResettingFlag = True
                ' Reset操作が実行された後の処理
                '
                Dim reset As InvResetForm
                reset = New InvResetForm(mFdtInterfaceImpl, invokeId)
                ' Finally disposes the form even when ShowDialog throws.
                Try
                    reset.ShowDialog()
                Finally
                    reset.Dispose()
                End Try

                'STATUS by DTM 
                'If {"Status" is defined in Function } then notify of value changed (STATUS by Container)
                '
                '  DoResetプロセスの中で OnInvokedFunctionFinishedを呼び出す

                ' DoResetの処理を行う場合にはRun中は実行不可に変更する
                ' 実行不可 ONの場合の自動解除セットが必要の場合はsetStatusの処理を再考する
                mFdtInterfaceImpl.InvResettingFlag = False
                callStatus = True

            Case 98
                ' Versionの表示処理としてAboutBoxを起動する
                If Not mFdtInterfaceImpl Is Nothing Then
                    ' Version display follows the same pattern as case 1: register, show modally,
                    ' dispose.
                    Using dlg As New FunctionRunning(invokeId, functionId, AddressOf OnFunctionClosed)
                        mStartingFunction.Add(invokeId, dlg)

                        Dim version As AboutBox
                        version = New AboutBox(mFdtInterfaceImpl)
                        version.ShowDialog()
                        version.Dispose()

                    End Using
                    callStatus = True
                Else
                    callStatus = False
                End If
                'NotifyChanged関数内でfunctionChanged()をcontainer に通知済
            Case 40
                ' BasicWizard
                Using dlg As New FunctionRunning(invokeId, functionId, AddressOf OnFunctionClosed)
                    ' Registration comes before the manager call so a close callback during the
                    ' wizard finds the invokeId; success is reported once the call returns.
                    mStartingFunction.Add(invokeId, dlg)

                    Wizard.Manager.StartBasicWizard(mFdtInterfaceImpl)
                    callStatus = True

                End Using

            Case 41
                ' PidWizard
                Using dlg As New FunctionRunning(invokeId, functionId, AddressOf OnFunctionClosed)
                    mStartingFunction.Add(invokeId, dlg)

                    Wizard.Manager.StartPidWizard(mFdtInterfaceImpl)
                    callStatus = True

                End Using

            Case 42
                ' Auto Tuning Wizard
                Using dlg As New FunctionRunning(invokeId, functionId, AddressOf OnFunctionClosed)
                    mStartingFunction.Add(invokeId, dlg)

                    Wizard.Manager.StartAutoTuning(mFdtInterfaceImpl)
                    callStatus = True
                End Using

            Case 5
                ' Control Setting
                If Not mFdtInterfaceImpl Is Nothing Then
                    Using dlg As New FunctionRunning(invokeId, functionId, AddressOf OnFunctionClosed)
                        mStartingFunction.Add(invokeId, dlg)

                        ' Here the outcome comes from StartCtrlSetting itself, so a False return
                        ' takes the failure path below and re-enables the entry.
                        callStatus = CtrlSettingProcManager.StartCtrlSetting(mFdtInterfaceImpl)
                    End Using
                Else
                    callStatus = False
                End If

            Case 6
                ' Data Converter
                ' 開始時の処理は親を通じての外部連携IFとなる
                callStatus = True

            ' Safety: registers first, refuses models without safety support, frees the
            ' communication channel, then runs the safety process while online work is paused.
            Case 8
                ' 安全機能
                If Not mFdtInterfaceImpl Is Nothing Then
                    Using dlg As New FunctionRunning(invokeId, functionId, AddressOf OnFunctionClosed)
                        mStartingFunction.Add(invokeId, dlg)

                        '安全機能をサポートしていない場合は、エラーメッセージを表示して処理を終了する
                        If Not mFdtInterfaceImpl.IsSupportSafety Then
                            ' The caption is the device name followed by the protected-device
                            ' suffix; Exit Select leaves the Using block, which disposes the
                            ' registration object, and the failure path below removes it from
                            ' mStartingFunction.
                            MessageBox.Show(My.Resources.Strings.SafetyNotSupported,
                                            mFdtInterfaceImpl.DeviceName + My.Resources.Strings.ProtectedDeviceSuffix,
                                            MessageBoxButtons.OK,
                                            MessageBoxIcon.Error)
                            callStatus = False
                            Exit Select
                        End If
                        '直接通信をする可能性があるため、通信中の場合は終了を待機する
                        ' An online device lets go of its own channel first (the parent's stays open):
                        ' the safety tool connects through the parent's channel itself (ChannelConnect).
                        If mFdtInterfaceImpl.GetChannelState() = 1 Then mFdtInterfaceImpl.FuncPrepareToReleaseCommunication()
                        ' Waits for pending communications to drain. The loop always runs 30
                        ' passes and sleeps 100 ms on each pass where GetCommunicationList is
                        ' above zero, so the longest wait is 30 × 100 ms = 3 s. waitCancelStatus
                        ' turns True as soon as any pass sees zero and stays True, so one empty
                        ' reading is enough to continue.
                        Dim waitCancelStatus As Boolean = False
                        For count = 1 To 30
                            If mFdtInterfaceImpl.GetCommunicationList > 0 Then
                                Threading.Thread.Sleep(100)
                            Else
                                waitCancelStatus = True
                            End If
                        Next
                        ' If no pass saw an empty list, the function gives up and reports failure.
                        If Not waitCancelStatus Then
                            callStatus = False
                            Exit Select
                        End If

                        'ユーザーがパスワード入力などをするため、オンライン処理をする可能性があるため、一旦オンライン処理を取り消す
                        mFdtInterfaceImpl.InvSafetyWaitSwitchEvent.Set()

                        '安全機能処理開始
                        Draviria.InvSafetyParameter.SafetyManager.ProcessSafety(mFdtInterfaceImpl.mIInvSafetyTransaction,
                                                                               mFdtInterfaceImpl.GetDeviceName)

                        '安全機能処理終了後、オンライン処理に戻る
                        mFdtInterfaceImpl.InvSafetyWaitSwitchEvent.Reset()

                        ' InvSafetyWaitSwitchEvent is set before ProcessSafety and reset after it,
                        ' pausing online processing for the length of the safety session;
                        ' ProcessSafety receives the interface's safety transaction and device
                        ' name.
                        callStatus = True
                    End Using
                Else
                    callStatus = False
                End If

            ' Any id without a branch of its own ends as a failure, even when the menu defines it.
            Case Else
                callStatus = False

        End Select

        ' Error code returned
        If Not callStatus Then
            ' Removal does nothing when no entry was added; the entry is re-enabled only when it
            ' has a status, and the container learns of it through NotifyChanged.
            mStartingFunction.Remove(invokeId)

            'If { "Status" is defined in Function } then notify of value changed()
            ' Enable(1)を再設定
            If Not funcStat Is Nothing Then
                funcStat.enabled = 1
                NotifyChanged()
            End If
        End If

        ' Return正常ケース
        Return True
    End Function

    ' Functionの停止処理
    ' containerから呼ばれ、処理頭でError/Warning応答をしている場合
    ' aoFunctionParamsに存在しないfuncId番号が指定された場合
    ' Inverterの状態によりPCから廃止を不許可とした場合等にはArgumentException例外を発生し
    ' Containerにエラー通知を行う。
    Public Function StopFunction(ByVal invokeId As String) As Boolean

        ' Only invocations registered by StartFunction and not yet closed can be stopped; every
        ' other invokeId returns False.
        If Not mStartingFunction.ContainsKey(invokeId) Then
            ' Function is not running as invokeId.
            ' FDT returns NotSupportedException in this case.
            Return False
        End If

        Dim callStatus As Boolean
        callStatus = False

        '起動している実際の機能を終了する
        '
        '  実行中Functionの停止処理。
        '
        '  停止処理が成功した場合はonApplicationClosedを呼び出し通知する。
        '  停止処理が失敗した場合はstopProcessFailedを呼び出し通知する。
        '
        '  IItgApplication appObjを引数として渡している場合は、DTM内部で InterfaceId番号と
        '  FunctionId番号と replyFunctionIdからIItgApplicationのpublicProperty functionIdと
        '  InvokeIdを合わせて指定する。名前としてItg/ Fdt等が採用される。
        '
        Dim appObj As IItgApplication
        Dim functionId As Integer
        appObj = mStartingFunction(invokeId)
        functionId = appObj.FunctionId

        ' Closing is delegated to the running object and its RequestToClose result is returned as
        ' is; removing the registration and re-enabling the status happen in OnFunctionClosed, not
        ' here.
        callStatus = appObj.RequestToClose()
        Return callStatus
    End Function

    ''' <summary>
    ''' Close callback given to each FunctionRunning. It tells the container the application closed,
    ''' drops the invokeId from mStartingFunction, sets enabled back to 1 on the entry's first
    ''' Status and sends NotifyChanged. Senders that are not IItgApplication, or whose invokeId is
    ''' not registered, are ignored, so a repeated close for the same invokeId does nothing after
    ''' the first.
    ''' </summary>
    Public Sub OnFunctionClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not TypeOf (sender) Is IItgApplication Then
            Exit Sub
        End If

        Dim functionId As Integer
        Dim funcObj As Object
        Dim appObj As IItgApplication
        appObj = DirectCast(sender, IItgApplication)
        Dim invokeId As String
        invokeId = appObj.InvokeId
        functionId = appObj.FunctionId

        If Not mStartingFunction.ContainsKey(invokeId) Then
            Exit Sub
        End If

        Dim funcStat As DTMFunctionsSchemaStatus
        If TypeOf mFdtInterfaceImpl.FdtContainer Is IDtmEvents Then
            Dim fdtEvents As IDtmEvents
            fdtEvents = DirectCast(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
            ' The container is told before the registration is removed.
            fdtEvents.OnApplicationClosed(invokeId)
        End If

        mStartingFunction.Remove(invokeId)

        ' The entry is found again from the sender's FunctionId, so that id must be one Init
        ' recorded.
        funcObj = mFunctionInfoList(mFunctionIdList(functionId))
        funcStat = Nothing
        If TypeOf (funcObj) Is DTMFunctionsSchemaFunction Then
            Dim funcInf As DTMFunctionsSchemaFunction
            funcInf = DirectCast(funcObj, DTMFunctionsSchemaFunction)

            If Not funcInf.Status Is Nothing AndAlso Not funcInf.Status.Length = 0 Then
                funcStat = funcInf.Status(0)
            End If
        End If

        If TypeOf (funcObj) Is DTMFunctionsSchemaStandardFunction Then
            Dim funcInf As DTMFunctionsSchemaStandardFunction
            funcInf = DirectCast(funcObj, DTMFunctionsSchemaStandardFunction)

            If Not funcInf.Status Is Nothing AndAlso Not funcInf.Status.Length = 0 Then
                funcStat = funcInf.Status(0)
            End If
        End If

        ' Enable(1)を再設定
        If Not funcStat Is Nothing Then
            funcStat.enabled = 1
        End If
        ' Sent even when the entry has no status to change.
        NotifyChanged()
    End Sub


#Region "undefined"

    ''' <summary>
    ''' Searches the online list for the communication tagged "Main"; the loop does not stop at a
    ''' match, so the last match wins. It then runs CommandRun(4) on that object and reports the
    ''' invocation finished with True. When the container does not implement IDtmEvents it returns
    ''' without running the command, and that check happens after the search.
    ''' </summary>
    Private Sub EepromFunction(ByVal invokeId As String, ByVal args As Object)
        Dim invWriteRAM As DtmCommunication
        invWriteRAM = Nothing

        For Each invComm As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
            If invComm.Tag = "Main" Then
                invWriteRAM = invComm
            End If
        Next

        If Not TypeOf (mFdtInterfaceImpl.FdtContainer) Is IDtmEvents Then
            Exit Sub
        End If

        Dim respStatus As Boolean
        Dim fdtEvents As IDtmEvents
        fdtEvents = DirectCast(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
        respStatus = invWriteRAM.CommandRun(4)
        fdtEvents.OnInvokedFunctionFinished(invokeId, True)
    End Sub

    ''' <summary>
    ''' Same "Main" search as EepromFunction, but it sets CancelRequestStatus and runs CommandRun(3)
    ''' before reporting completion. Exceptions end in the empty Catch, and Finally clears
    ''' InvResettingFlag and sends NotifyChanged on every path, including the early exit when the
    ''' container lacks IDtmEvents.
    ''' </summary>
    Private Sub ResetFunction(ByVal invokeId As String, ByVal args As Object)

        Try
            Dim invResetComm As DtmCommunication
            invResetComm = Nothing
            For Each invComm As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
                If invComm.Tag = "Main" Then
                    invResetComm = invComm
                End If
            Next

            If Not TypeOf (mFdtInterfaceImpl.FdtContainer) Is IDtmEvents Then
                Exit Sub
            End If
            mFdtInterfaceImpl.CancelRequestStatus = True

            Dim respStatus As Boolean
            respStatus = invResetComm.CommandRun(3)

            Dim fdtEvents As IDtmEvents
            fdtEvents = DirectCast(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
            fdtEvents.OnInvokedFunctionFinished(invokeId, True)

        Catch ex As Exception

        Finally
            mFdtInterfaceImpl.InvResettingFlag = False
            NotifyChanged()
        End Try
    End Sub

    ''' <summary>
    ''' Shared converter that needs no instance. It asks the user for a CSV file, reads it through
    ''' the AnotherDeviceCsv helper for oInterface, loads conversion data for the source area, then
    ''' writes the converted all-parameter CSV. Any step that returns False ends the method with
    ''' False at once. Cancelling the file dialog returns True, and a run that completes returns
    ''' isUpdate, which this method leaves False.
    ''' </summary>
    Public Shared Function ParamConvertFunction(ByVal oInterface As FdtInterfaceImpl) As Boolean
#Disable Warning BC42105
#Disable Warning BC42106
        Dim isUpdate As Boolean = False
        Dim strSelectFile As String = String.Empty
        Dim dialAllParameterCsv As OpenFileDialog = New OpenFileDialog
        dialAllParameterCsv.Filter = "csv File(*.csv)|*.csv"
        Dim result = dialAllParameterCsv.ShowDialog

        ' The dialog is disposed on both the cancel path and the chosen-file path before any file
        ' work starts.
        If Not result = DialogResult.OK Then
            dialAllParameterCsv.Dispose()
            Return True
        End If
        strSelectFile = dialAllParameterCsv.FileName
        dialAllParameterCsv.Dispose()

        'Paramareaのdtmparameter.xmlの変換
        Dim anotherDeiceCsv As AnotherDeviceCsv = New AnotherDeviceCsv(oInterface)
        Dim isConvertSuccessAllParameterFile As Boolean = False

        '全ユーザーパラメータcsvファイル読み込み
        Dim sourceAreaName As String = String.Empty
        ' sourceAreaName starts empty and is passed to ReadAllParameterCsv and then to
        ' InitSourceDevice, so the second step works with whatever value the variable holds after
        ' the read.
        isConvertSuccessAllParameterFile = anotherDeiceCsv.ReadAllParameterCsv(strSelectFile, sourceAreaName)
        If (isConvertSuccessAllParameterFile = False) Then
            Return False
        End If

        '変換元デバイスの変換情報を読み込み
        isConvertSuccessAllParameterFile = anotherDeiceCsv.InitSourceDevice(sourceAreaName)
        If (isConvertSuccessAllParameterFile = False) Then
            Return False
        End If

        '変換元deviceの全ユーザーパラメーターに変換したら、変換後のcsvファイルを作成
        isConvertSuccessAllParameterFile = anotherDeiceCsv.ParameterReadCsvCompleted(False) 'AllParamterCsvファイルを作成
        If (isConvertSuccessAllParameterFile = False) Then
            Return False
        End If

        Return isUpdate
#Enable Warning BC42105
#Enable Warning BC42106
    End Function

#End Region

End Class
