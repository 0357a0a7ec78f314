Imports System.IO

Partial Public Class INVInfoClass

#Region "インバータ情報の読込み(INVINFO.DAT)INI-FILE ReadString"

    ''' <summary>
    ''' インバータ情報の読込み(INVINFO.DAT)INI-FILE ReadString
    ''' </summary>
    Public Function Read() As Boolean
        ' Returns True only when every line was read and MakeDictionary finished. A missing file
        ' or any exception gives False, with the reason written to SharedResource.trace.
        Dim fp As IO.StreamReader = Nothing
        ' Holds the current line. The "!" comment test runs on the raw text, while the section and
        ' key tests below run on the copy with surrounding spaces removed.
        Dim aline As String
        ' Loop index for the per-field loops of TripPointToAddress, TripPointToRegisterNo and
        ' PermissionValue. Each loop starts it again from 0, so no value carries from one loop to
        ' the next.
        Dim i As Integer
        ' Index into INVInfo.ParamInfo of the parameter being filled. It is first set at the first
        ' "[parameter]", is not read in states 0 and 1, and grows by exactly one for each later
        ' "[parameter]".
        Dim j As Integer
        ' k is the parser state: 0 until "[Inverter]" is seen, 1 for header keys, 2 once the first
        ' "[parameter]" is seen. It never goes back. Header keys written after the first
        ' "[parameter]" are ignored, because none of them is a parameter key.
        Dim k As Integer = 0
        ' Name part returned by GetKeyAndValue. It passes through TrimString before any
        ' comparison, so spaces around the name do not stop a match, but letter case still has to
        ' agree.
        Dim key As String
        ' Value part returned by GetKeyAndValue. It is not trimmed in one place. Each branch
        ' decides whether to call TrimString, split on commas or parse the text directly, so
        ' spacing rules differ from key to key.
        Dim value As String
        ' Comma-separated fields of a multi-field value. Split rebuilds it for each key that needs
        ' it, and the fields are read by position, so the order of fields in the file decides
        ' which member each one fills.
        Dim slist() As String
        ' Takes the Boolean returned by the conversion helpers. A False from StrHexToInt, StrToInt
        ' or StrToBool is turned into an exception at once. The value Read finally returns is set
        ' only at the end of the Try or in the Catch.
        Dim ret As Boolean = False

        ' Per-parameter counters for keys that may repeat: lpcnt DefCondition, ucnt UserCondition,
        ' mncnt MinCondition, mxcnt MaxCondition, vicnt VisibleCondition, uscnt Unit, dpcnt
        ' DecimalPlaces, ddpcnt DisplayDecimalPlaces, acscnt MonitorCondition. Each is the next
        ' free index in that parameter's arrays.
        Dim ucnt As Integer
        Dim mncnt As Integer
        Dim mxcnt As Integer
        Dim vicnt As Integer
        Dim lpcnt As Integer
        Dim uscnt As Integer
        Dim dpcnt As Integer
        Dim ddpcnt As Integer
        Dim acscnt As Integer

        ' Integer output of GetCombinationList for ValueHelp lines. ParamInfo does not keep it.
        Dim intary() As Integer
        ' List parsed from a ValueHelp value, before GetCombinationList splits it into the
        ' ValueHelp strings and the discarded integers.
        Dim listA() As String

        ' A missing file returns False before INVInfo is touched; the only trace is an
        ' Information-level log entry.
        If (System.IO.File.Exists(Me.fpath) = False) Then
            SharedResource.trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 0, Me.fpath + "isnot found.")
            ' Returning here, before the Try, means no StreamReader is created and Read leaves
            ' INVInfo, including ParamInfo, exactly as it was.
            Return (False)
        End If

        ' Opening the file, a malformed value, a parse error and MakeDictionary all end in the
        ' single Catch below, which turns the failure into a False result. File.Exists and the
        ' open are separate steps, so a file that is removed or locked between them fails in the
        ' constructor and is caught here as well.
        Try
            ' Encoding.Unicode reads the file as UTF-16 little-endian unless it starts with a byte
            ' order mark, which this StreamReader constructor honours. A file saved in another
            ' encoding without a BOM gives keys that match nothing.
            fp = New System.IO.StreamReader(Me.fpath, System.Text.Encoding.Unicode)
            ' EndOfStream is tested before each ReadLine, so a final line without a line break is
            ' still read and parsed.
            While Not fp.EndOfStream
                '1行読込み
                aline = fp.ReadLine()
                '先頭が！はコメント
                If aline.StartsWith("!") Then
                    ' Comment lines are skipped in every state, including inside a parameter. The
                    ' test runs before the trim, so only a "!" in the very first column counts. A
                    ' line such as " !x" is trimmed and then parsed as data.
                    key = ""
                    ' Continue While goes straight to the next EndOfStream test, so a comment line
                    ' never reaches the state machine and cannot change k or j.
                    Continue While
                End If
                '先頭の空白とおわりの空白無視
                aline = aline.Trim(" "c)
                '状態によって処理変更
                Select Case k
                    ' Lines before "[Inverter]" are skipped. A file without that header is read to
                    ' the end, still calls MakeDictionary and returns True with nothing loaded.
                    Case 0
                        '[Inverter]があるか?
                        If aline.Equals("[Inverter]") Then
                            ' The parser never returns to state 0. A second "[Inverter]" line met
                            ' in state 1 is not treated as a section marker; it goes to
                            ' GetKeyAndValue like any other line.
                            k = 1
                        End If
                    ' Section names are compared exactly and case-sensitively: the header must be
                    ' "[Inverter]" and only a lower-case "[parameter]" starts the parameter list.
                    Case 1
                        '[Parameter]からパラメータへ
                        If aline.Equals("[parameter]") Then
                            k = 2
                            ' If the file never reaches a "[parameter]" line, this branch never
                            ' runs, and Read leaves ParamInfo exactly as an earlier Read or the
                            ' caller set it.
                            j = 0
                            ' The first "[parameter]" drops any ParamInfo left from an earlier
                            ' Read and starts a one-element array; j is the index of the parameter
                            ' being filled.
                            ReDim INVInfo.ParamInfo(0 To j)
                            ' This is the same reset done at each later "[parameter]" in Case 2,
                            ' so the first parameter also starts with every per-parameter count at
                            ' 0.
                            lpcnt = 0
                            ucnt = 0
                            mncnt = 0
                            mxcnt = 0
                            vicnt = 0
                            uscnt = 0
                            dpcnt = 0
                            ddpcnt = 0
                            acscnt = 0
                        Else
                            ' key and value are cleared before each call, so a line that
                            ' GetKeyAndValue rejects cannot leave text from the previous line in
                            ' them.
                            key = ""
                            value = ""
                            ' When GetKeyAndValue returns False, the line is dropped with no error
                            ' and the parser stays in state 1.
                            If (GetKeyAndValue(aline, key, value) = True) Then
                                ' Only the key is trimmed here. The value keeps its spaces until a
                                ' branch trims it, splits it or parses it.
                                key = TrimString(key)
                                ' Keys are compared case-sensitively, and an unrecognised key is
                                ' ignored without error. A scalar key given twice keeps the later
                                ' value.
                                If (key.Equals("Class") = True) Then
                                    ' Read never clears header fields. A header key that is absent
                                    ' from the file keeps whatever value INVInfo held before the
                                    ' call.
                                    INVInfo.InvClass = TrimString(value)
                                ElseIf (key.Equals("ClassSub") = True) Then
                                    ' ClassSub is stored as trimmed text, like Class, and its
                                    ' content is not checked.
                                    INVInfo.InvClassSub = TrimString(value)
                                ElseIf (key.Equals("ClassCode") = True) Then
                                    ' ClassCode and RegionID are also taken as plain trimmed text.
                                    ' Nothing here checks their format.
                                    INVInfo.InvClassCode = TrimString(value)
                                ElseIf (key.Equals("RegionID") = True) Then
                                    INVInfo.RegionID = TrimString(value)
                                ElseIf (key.Equals("ModeSelect") = True) Then
                                    ' GetValueToList fills ModeSelect from the untrimmed value.
                                    ' Its result goes into ret but is not tested in this branch.
                                    ret = GetValueToList(value, INVInfo.ModeSelect)
                                ElseIf (key.Equals("SpecialFlag") = True) Then
                                    ' SpecialFlag is kept as trimmed text with no conversion at
                                    ' this point.
                                    INVInfo.SpecialFlag = TrimString(value)
                                ElseIf (key.Equals("InvTypeList") = True) Then
                                    '型式
                                    ret = GetValueToList(value, INVInfo.InvTypeList)
                                ElseIf (key.Equals("InvTypeListName") = True) Then
                                    ' InvTypeListName is filled by GetValueToDict rather than
                                    ' GetValueToList. As with the list keys, its result is not
                                    ' tested.
                                    ret = GetValueToDict(value, INVInfo.InvTypeListName)
                                ElseIf (key.Equals("PowerList") = True) Then
                                    '馬力(容量)
                                    ret = GetValueToList(value, INVInfo.PowerList)
                                    ' PowerListCmb is derived from the PowerList just read, so the
                                    ' list has to be parsed first.
                                    GetCombinationList(INVInfo.PowerList, INVInfo.PowerListCmb)
                                ElseIf (key.Equals("VoltageList") = True) Then
                                    '電圧
                                    ret = GetValueToList(value, INVInfo.VoltageList)
                                    ' VoltageListCmb is built with GetCombinationList2, not
                                    ' GetCombinationList as for PowerList.
                                    GetCombinationList2(INVInfo.VoltageList, INVInfo.VoltageListCmb)
                                ElseIf (key.Equals("TraceCycle") = True) Then
                                    ' TraceCycle and DisplayArea are assigned from trimmed text.
                                    ' Unlike TraceMax and TraceMin, they do not go through
                                    ' Double.Parse here.
                                    INVInfo.TraceCycle = TrimString(value)
                                ElseIf (key.Equals("DisplayArea") = True) Then
                                    INVInfo.DisplayArea = TrimString(value)
                                ElseIf (key.Equals("TraceMax") = True) Then
                                    ' With InvariantCulture the decimal separator is always "."
                                    ' whatever the Windows locale, so "12.5" gives 12.5. Text that
                                    ' does not parse throws FormatException and fails the whole
                                    ' load.
                                    INVInfo.TraceMax = Double.Parse(TrimString(value), System.Globalization.CultureInfo.InvariantCulture)
                                ElseIf (key.Equals("TraceMin") = True) Then
                                    ' TraceMin follows the same rules as TraceMax:
                                    ' InvariantCulture parsing, and text that is not a number ends
                                    ' the load with a FormatException.
                                    INVInfo.TraceMin = Double.Parse(TrimString(value), System.Globalization.CultureInfo.InvariantCulture)
                                ElseIf (key.Equals("SortCode") = True) Then
                                    '並び順
                                    ret = GetValueToList(value, INVInfo.SortCodeList)
                                ElseIf (key.Equals("InputCount") = True) Then
                                    ' InputCount and OutputCount are assigned straight from the
                                    ' trimmed value text, with no separate conversion check in
                                    ' this method.
                                    INVInfo.InputCount = TrimString(value)
                                ElseIf (key.Equals("OutputCount") = True) Then
                                    INVInfo.OutputCount = TrimString(value)
                                ElseIf (key.Equals("SFTModeSelect") = True) Then
                                    '安全機能
                                    slist = value.Split(","c)
                                    ' The value must be exactly "address,size"; any other field
                                    ' count throws. The "$" is stripped before StrHexToInt, so
                                    ' "$10" and "10" go through the same conversion. The field is
                                    ' not trimmed before the "$" test, so a space before "$" sends
                                    ' it down the branch that keeps the "$".
                                    If (IsNothing(slist) = False) Then
                                        ' SFTModeSelect needs exactly two comma-separated fields.
                                        ' For example, "$0200,2" converts "0200" into SFTAddress
                                        ' and takes "2" for SFTSize.
                                        If (slist.Length = 2) Then
                                            If (slist(0).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(0).Substring(1), INVInfo.SFTAddress)
                                                If (ret = False) Then
                                                    ' The exception message is the key name, so the
                                                    ' trace written in the Catch shows which key stopped
                                                    ' the load. Lines after this one are not read, and
                                                    ' MakeDictionary does not run.
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ' Substring(0) passes the whole field unchanged. A
                                                ' field without "$" therefore reaches StrHexToInt
                                                ' exactly as written, including any spaces around
                                                ' it.
                                                ret = StrHexToInt(slist(0).Substring(0), INVInfo.SFTAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            ' The size field is trimmed, unlike the address field,
                                            ' so "$0200, 2" still gives SFTSize "2".
                                            INVInfo.SFTSize = TrimString(slist(1))
                                        Else
                                            ' A field count other than two reaches this throw, for
                                            ' example "$0200" alone or "$0200,2,3".
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        Throw New ApplicationException(key)
                                    End If

                                ElseIf (key.Equals("SFTTargetID") = True) Then
                                    '安全機能対象機種コード一覧
                                    INVInfo.SFTTargetID = TrimString(value).Split(","c)

                                ElseIf (key.Equals("SFTTargetCode") = True) Then
                                    ' SFTTargetCode is parsed as a single Double. With this
                                    ' overload a comma counts as a thousands separator, so "1,5"
                                    ' reads as 15 instead of failing. Text that is not a number
                                    ' throws.
                                    INVInfo.SFTTargetCode = Double.Parse(TrimString(value), System.Globalization.CultureInfo.InvariantCulture)


                                ElseIf (key.Equals("SoftLockParams") = True) Then
                                    '###20130521-1 ここから
                                    ret = GetValueToList(value, INVInfo.SoftLockParams)
                                    '###20130521-1 ここまで
                                ElseIf (key.Equals("InputStatus") = True) Then
                                    '入力ステータス
                                    slist = value.Split(","c)
                                    ' InputStatus splits the untrimmed value. Spaces stay on each
                                    ' field, and the address and register fields reach the "$"
                                    ' test and StrHexToInt with those spaces still in place.
                                    If (IsNothing(slist) = False) Then
                                        ' Exactly four fields: address, data size, register
                                        ' number, coil number. Any other count, or an address or
                                        ' register that does not convert, throws.
                                        If (slist.Length = 4) Then
                                            If (slist(0).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(0).Substring(1), INVInfo.InputAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(0).Substring(0), INVInfo.InputAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            ' The data-size field is only trimmed, never
                                            ' converted, so any text is accepted for it.
                                            INVInfo.InputDataSize = TrimString(slist(1))
                                            ' The register field, field 2, gets the same "$"
                                            ' handling as the address, and its result goes to
                                            ' InputRegisterNo.
                                            If (slist(2).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(2).Substring(1), INVInfo.InputRegisterNo)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(2).Substring(0), INVInfo.InputRegisterNo)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            ' The coil number is assigned from trimmed text
                                            ' without a separate conversion check, like the data
                                            ' size.
                                            INVInfo.InputCoilNo = TrimString(slist(3))
                                        Else
                                            ' A value such as "$0100,2,$0010", with three fields,
                                            ' fails here. So does any value with five or more
                                            ' fields.
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("OutputStatus") = True) Then
                                    '出力ステータス
                                    slist = value.Split(","c)
                                    If (IsNothing(slist) = False) Then
                                        ' Same four-field layout as InputStatus: address, data
                                        ' size, register number, coil number.
                                        If (slist.Length = 4) Then
                                            ' OutputStatus writes only the Output members and
                                            ' never the Input ones. InputStatus and OutputStatus
                                            ' can therefore appear in either order without
                                            ' overwriting each other.
                                            If (slist(0).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(0).Substring(1), INVInfo.OutputAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(0).Substring(0), INVInfo.OutputAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            INVInfo.OutputDataSize = TrimString(slist(1))
                                            If (slist(2).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(2).Substring(1), INVInfo.OutputRegisterNo)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(2).Substring(0), INVInfo.OutputRegisterNo)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            INVInfo.OutputCoilNo = TrimString(slist(3))
                                        Else
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("InputTerminalItems") = True) Then
                                    ' InputTerminalItems, InputTerminals and InputStrings are
                                    ' separate keys, each parsed on its own line. Nothing here
                                    ' checks that their lists are the same length.
                                    ret = GetValueToList(value, INVInfo.InputTerminalItems)
                                ElseIf (key.Equals("InputTerminals") = True) Then
                                    ret = GetValueToList(value, INVInfo.InputTerminals)
                                ElseIf (key.Equals("InputStrings") = True) Then
                                    '入力端子名称
                                    ret = GetValueToList(value, INVInfo.InputStrings)
                                    ' The three-argument GetCombinationList derives IValues and
                                    ' IStrings from InputStrings. It has to run after the line
                                    ' above has filled InputStrings from the current value.
                                    GetCombinationList(INVInfo.InputStrings, INVInfo.IValues, INVInfo.IStrings)
                                ElseIf (key.Equals("OutputTerminalItems") = True) Then
                                    ret = GetValueToList(value, INVInfo.OutputTerminalItems)
                                ElseIf (key.Equals("OutputTerminals") = True) Then
                                    ret = GetValueToList(value, INVInfo.OutputTerminals)
                                ElseIf (key.Equals("OutputStrings") = True) Then
                                    '出力端子名称
                                    ret = GetValueToList(value, INVInfo.OutputStrings)
                                    ' The output side works the same way: OValues and OStrings are
                                    ' derived from the OutputStrings just read, so the order of
                                    ' the two calls matters here too.
                                    GetCombinationList(INVInfo.OutputStrings, INVInfo.OValues, INVInfo.OStrings)
                                ElseIf (key.Equals("RunStatus") = True) Then
                                    '運転ステータス
                                    slist = value.Split(","c)
                                    If (IsNothing(slist) = False) Then
                                        ' Seven or eight fields: address, data size, stop code,
                                        ' forward code, reverse code, register number, coil
                                        ' number, and an optional zero-speed value. With seven
                                        ' fields RunZeroSpeed keeps whatever value it had before.
                                        If (slist.Length = 7 Or slist.Length = 8) Then
                                            ' For example, "$0300,2,0,1,2,$0030,5" has seven
                                            ' fields and fills everything except RunZeroSpeed.
                                            ' Adding ",10" as an eighth field also sets
                                            ' RunZeroSpeed from "10".
                                            If (slist(0).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(0).Substring(1), INVInfo.RunAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(0).Substring(0), INVInfo.RunAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            ' The data size and the stop, forward and reverse
                                            ' codes are assigned from trimmed text. None of them
                                            ' is converted or range-checked here.
                                            INVInfo.RunDataSize = TrimString(slist(1))
                                            INVInfo.StopCode = TrimString(slist(2))
                                            INVInfo.RunFWCode = TrimString(slist(3))
                                            INVInfo.RunRVCode = TrimString(slist(4))
                                            ' Field 5, the register number, gets the same "$"
                                            ' handling as field 0 and fills RunRegisterNo.
                                            If (slist(5).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(5).Substring(1), INVInfo.RunRegisterNo)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(5).Substring(0), INVInfo.RunRegisterNo)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            INVInfo.RunCoilNo = TrimString(slist(6))
                                            If (slist.Length = 8) Then
                                                ' This is the only place RunZeroSpeed is written,
                                                ' and only when the value has eight fields.
                                                INVInfo.RunZeroSpeed = TrimString(slist(7))
                                            End If
                                        Else
                                            ' Six or nine fields, or any count other than seven or
                                            ' eight, end the load here with "RunStatus" as the
                                            ' message.
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("AlarmStatus") = True) Then
                                    'アラームステータス
                                    slist = value.Split(","c)
                                    If (IsNothing(slist) = False) Then
                                        ' Exactly five fields: address, data size, alarm code,
                                        ' register number, coil number.
                                        If (slist.Length = 5) Then
                                            ' For example, "$0400,2,1,$0040,3" fills AlarmAddress,
                                            ' AlarmDataSize from "2", AlarmCode from "1",
                                            ' AlarmRegisterNo and AlarmCoilNo from "3".
                                            If (slist(0).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(0).Substring(1), INVInfo.AlarmAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(0).Substring(0), INVInfo.AlarmAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            INVInfo.AlarmDataSize = TrimString(slist(1))
                                            INVInfo.AlarmCode = TrimString(slist(2))
                                            ' Here the register number is field 3, not field 2 as
                                            ' in InputStatus, because the alarm code occupies
                                            ' field 2.
                                            If (slist(3).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(3).Substring(1), INVInfo.AlarmRegisterNo)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(3).Substring(0), INVInfo.AlarmRegisterNo)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            INVInfo.AlarmCoilNo = TrimString(slist(4))
                                        Else
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("ResetAddress") = True) Then
                                    'リセット指令
                                    value = TrimString(value)
                                    ' ResetAddress is the only status key whose whole value is
                                    ' trimmed before Split, so spaces before the first field and
                                    ' after the last are already gone.
                                    slist = value.Split(","c)
                                    If (IsNothing(slist) = False) Then
                                        ' Exactly five fields: address, size, data, register
                                        ' number, coil number. Only the first field is trimmed
                                        ' before its "$" test; the fourth is not.
                                        If (slist.Length = 5) Then
                                            ' The first field is trimmed again on its own, which
                                            ' also removes a space before the first comma. "$0500
                                            ' ,2,1,$0050,1" therefore still converts the address.
                                            slist(0) = TrimString(slist(0))
                                            If (slist(0).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(0).Substring(1), INVInfo.ResetAddress)
                                                If (ret = False) Then
                                                    ' On a failed conversion the field is set to 0
                                                    ' before throwing, so after this failure
                                                    ' ResetAddress reads 0; the load still fails.
                                                    INVInfo.ResetAddress = 0
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(0).Substring(0), INVInfo.ResetAddress)
                                                If (ret = False) Then
                                                    INVInfo.ResetAddress = 0
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            ' ResetSize and ResetData are assigned from trimmed
                                            ' text without conversion.
                                            INVInfo.ResetSize = TrimString(slist(1))
                                            INVInfo.ResetData = TrimString(slist(2))
                                            ' Because the register field is not trimmed, in
                                            ' "$0500,2,1, $0050,1" the fourth field starts with a
                                            ' space. It fails the "$" test and reaches StrHexToInt
                                            ' with the "$" still in it.
                                            If (slist(3).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(3).Substring(1), INVInfo.ResetRegisterNo)
                                                If (ret = False) Then
                                                    ' As with the address, a failed register conversion
                                                    ' sets ResetRegisterNo to 0 before the throw.
                                                    INVInfo.ResetRegisterNo = 0
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(3).Substring(0), INVInfo.ResetRegisterNo)
                                                If (ret = False) Then
                                                    INVInfo.ResetRegisterNo = 0
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            INVInfo.ResetCoilNo = TrimString(slist(4))
                                        Else
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("EndianFlag") = True) Then
                                    'エンディアンフラグ(True : ビッグ, False : リトル)
                                    ret = StrToBool(value, INVInfo.EndianFlag)
                                    ' If StrToBool rejects the EndianFlag value, the load stops
                                    ' with "EndianFlag" as the exception message.
                                    If (ret = False) Then
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("TripPoint") = True) Then
                                    'トリップポイント
                                    slist = value.Split(","c)
                                    If (IsNothing(slist) = False) Then
                                        ' Exactly two fields: address, size.
                                        If (slist.Length = 2) Then
                                            If (slist(0).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(0).Substring(1), INVInfo.TripPointAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(0).Substring(0), INVInfo.TripPointAddress)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            ' TripPointSize is assigned from trimmed text. Only
                                            ' the address goes through StrHexToInt.
                                            INVInfo.TripPointSize = TrimString(slist(1))
                                        Else
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("TripPointID") = True) Then
                                    ' TripPointID keeps the whole trimmed value as one string.
                                    ' TripID, below, is split at each comma into an array, and the
                                    ' parts after the first keep any spaces that follow a comma.
                                    INVInfo.TripPointID = TrimString(value)
                                ElseIf (key.Equals("TripID") = True) Then
                                    '前処理No.のID(code,code,code)
                                    INVInfo.TripID = TrimString(value).Split(","c)
                                ElseIf (key.Equals("AddressPartition") = True) Then
                                    '###20110617-1 管理パラメーターのアドレス境界値を設定 ここから
                                    value = TrimString(value)
                                    ' A single value; the leading "$" is optional and stripped
                                    ' before conversion.
                                    If (value.StartsWith("$") = True) Then
                                        ret = StrHexToInt(value.Substring(1), INVInfo.AddressPartition)
                                        If (ret = False) Then
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        ret = StrHexToInt(value.Substring(0), INVInfo.AddressPartition)
                                        If (ret = False) Then
                                            Throw New ApplicationException(key)
                                        End If
                                    End If
                                    '###20110617-1 管理パラメーターのアドレス境界値を設定 ここまで
                                ElseIf (key.Equals("SetFrequency") = True) Then
                                    '###20110713-1 都市スピコン対応 （周波数設定(Hz)レジスタ対応） ここから
                                    slist = value.Split(","c)
                                    ' SetFrequency splits the untrimmed value. A value without a
                                    ' comma is taken as the one-field name form, so any single
                                    ' value, even a number such as "60", goes into
                                    ' SetFrequencyName.
                                    If (IsNothing(slist) = False) Then
                                        ' Two forms. One field stores a name and zeroes every
                                        ' numeric field. Five fields are register, size, decimal
                                        ' places, min and max, and the name is cleared. For
                                        ' example "$0100,2,1,0.0,60.0" gives Size 2, DecimalPlaces
                                        ' 1, Min 0 and Max 60. Any other count throws.
                                        If (slist.Length = 1) Then
                                            ' In the name form the numeric members are all set to
                                            ' 0, so nothing from an earlier register-form line
                                            ' remains.
                                            INVInfo.SetFrequencyName = TrimString(slist(0))
                                            INVInfo.SetFrequencyRegisterNo = 0
                                            INVInfo.SetFrequencySize = 0
                                            INVInfo.SetFrequencyDecimalPlaces = 0
                                            INVInfo.SetFrequencyMinValue = 0
                                            INVInfo.SetFrequencyMaxValue = 0
                                        ElseIf (slist.Length = 5) Then
                                            ' In the register form the name is set to Nothing, so
                                            ' after this branch SetFrequencyName never holds a
                                            ' name left from an earlier line.
                                            INVInfo.SetFrequencyName = Nothing
                                            If (slist(0).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(0).Substring(1), INVInfo.SetFrequencyRegisterNo)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(0).Substring(0), INVInfo.SetFrequencyRegisterNo)
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                            ' Size and decimal places go to StrToInt without
                                            ' TrimString. A conversion that StrToInt rejects
                                            ' throws with "SetFrequency" as the message.
                                            ret = StrToInt(slist(1), INVInfo.SetFrequencySize)
                                            If (ret = False) Then
                                                Throw New ApplicationException(key)
                                            End If
                                            ret = StrToInt(slist(2), INVInfo.SetFrequencyDecimalPlaces)
                                            If (ret = False) Then
                                                Throw New ApplicationException(key)
                                            End If
                                            ' These fields are not trimmed, but this Double.Parse
                                            ' overload accepts leading and trailing white space.
                                            INVInfo.SetFrequencyMinValue = Double.Parse(slist(3), System.Globalization.CultureInfo.InvariantCulture)
                                            ' The maximum is not compared with the minimum, so the
                                            ' pair is stored exactly as given, even when the
                                            ' maximum is the smaller.
                                            INVInfo.SetFrequencyMaxValue = Double.Parse(slist(4), System.Globalization.CultureInfo.InvariantCulture)
                                        Else
                                            ' Two, three or four fields, or more than five, end
                                            ' the load here.
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        Throw New ApplicationException(key)
                                    End If
                                    '###20110713-1 都市スピコン対応 （周波数設定(Hz)レジスタ対応） ここまで

                                    'F_MODBUS対応
                                ElseIf (key.Equals("AdditionalConnectingCondition") = True) Then
                                    '追加接続条件
                                    ret = GetValueToList(value, INVInfo.AdditionalConnectingCondition)

                                ElseIf (key.Equals("ConnectingInhibitMessage") = True) Then
                                    '通信ダイアログ表示文字列リスト
                                    ret = GetValueToList(value, INVInfo.ConnectingInhibitMessage)

                                ElseIf (key.Equals("HelpForUse") = True) Then
                                    'ヘルプファイルの設定値
                                    INVInfo.HelpForUse = value

                                ElseIf (key.Equals("ClassID") = True) Then
                                    'ClassIDの設定値
                                    INVInfo.InvClassID = value

                                End If
                            End If
                        End If
                    ' Every key from here on applies to ParamInfo(j), the parameter opened by the
                    ' last "[parameter]".
                    Case 2
                        '[Parameter]からパラメータへ
                        If aline.Equals("[parameter]") Then
                            ' k is already 2 at this point; the assignment keeps the parser in the
                            ' parameter section.
                            k = 2
                            ' j is the zero-based index of the new parameter. For example, the
                            ' third "[parameter]" in the file sets j to 2 and grows ParamInfo to
                            ' three elements.
                            j += 1
                            ' Each further "[parameter]" adds one element and keeps the earlier
                            ' ones. ReDim Preserve copies the whole array each time, so the load
                            ' cost grows with the square of the parameter count.
                            ReDim Preserve INVInfo.ParamInfo(0 To j)
                            ' The counters go back to 0 so the first condition key of the new
                            ' parameter starts fresh arrays instead of appending at the previous
                            ' parameter's count.
                            lpcnt = 0
                            ucnt = 0
                            mncnt = 0
                            mxcnt = 0
                            vicnt = 0
                            uscnt = 0
                            dpcnt = 0
                            ddpcnt = 0
                            ' A parameter with no Scale line reads 0.
                            INVInfo.ParamInfo(j).Scale = 0
                            ' acscnt is reset last, but still before any key of the new parameter
                            ' is read, so its place among the resets has no effect.
                            acscnt = 0

                        Else
                            ' As in Case 1, key and value are cleared before GetKeyAndValue so
                            ' that a rejected line carries nothing over.
                            key = ""
                            value = ""
                            ' A line that GetKeyAndValue rejects is skipped silently, and the
                            ' current parameter stays open for the lines that follow.
                            If (GetKeyAndValue(aline, key, value) = True) Then
                                key = TrimString(key)
                                ' Unrecognised parameter keys are ignored without error.
                                If (key.Equals("GroupName") = True) Then
                                    ' Text keys of a parameter are stored trimmed. A second line
                                    ' with the same key inside one parameter overwrites the first.
                                    INVInfo.ParamInfo(j).GroupName = TrimString(value)
                                ElseIf (key.Equals("Identifier") = True) Then
                                    INVInfo.ParamInfo(j).Identifier = TrimString(value)
                                ElseIf (key.Equals("Name") = True) Then
                                    INVInfo.ParamInfo(j).Name = TrimString(value)
                                ElseIf (key.Equals("Description") = True) Then
                                    INVInfo.ParamInfo(j).Description = TrimString(value)
                                ElseIf (key.Equals("Address") = True) Then
                                    ' Address is trimmed before its "$" test, so " $0100" is
                                    ' handled like "$0100". The untrimmed status fields in the
                                    ' header section do not get this.
                                    value = TrimString(value)
                                    If (value.StartsWith("$") = True) Then
                                        ' The converted address is written straight into
                                        ' ParamInfo(j).Address. A failure throws with "Address" as
                                        ' the message.
                                        ret = StrHexToInt(value.Substring(1), INVInfo.ParamInfo(j).Address)
                                        If (ret = False) Then
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        ret = StrHexToInt(value.Substring(0), INVInfo.ParamInfo(j).Address)
                                        If (ret = False) Then
                                            Throw New ApplicationException(key)
                                        End If
                                    End If
                                ElseIf (key.Equals("RegisterNo") = True) Then
                                    ' RegisterNo is also trimmed before the "$" test, so spacing
                                    ' around the value does not change which branch is taken.
                                    value = TrimString(value)
                                    If (value.StartsWith("$") = True) Then
                                        ' RegisterNoSpecification holds the conversion result, so
                                        ' it is True only for a parameter whose RegisterNo line
                                        ' converted; a failure throws rather than leaving it
                                        ' False.
                                        INVInfo.ParamInfo(j).RegisterNoSpecification = StrHexToInt(value.Substring(1), INVInfo.ParamInfo(j).RegisterNo)
                                        If (INVInfo.ParamInfo(j).RegisterNoSpecification = False) Then
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        INVInfo.ParamInfo(j).RegisterNoSpecification = StrHexToInt(value.Substring(0), INVInfo.ParamInfo(j).RegisterNo)
                                        If (INVInfo.ParamInfo(j).RegisterNoSpecification = False) Then
                                            Throw New ApplicationException(key)
                                        End If
                                    End If
                                ElseIf (key.Equals("CoilNo") = True) Then
                                    value = TrimString(value)
                                    If (value.StartsWith("$") = True) Then
                                        ' CoilNoSpecification works the same way as
                                        ' RegisterNoSpecification.
                                        INVInfo.ParamInfo(j).CoilNoSpecification = StrHexToInt(value.Substring(1), INVInfo.ParamInfo(j).CoilNo)
                                        If (INVInfo.ParamInfo(j).CoilNoSpecification = False) Then
                                            Throw New ApplicationException(key)
                                        End If
                                    Else
                                        INVInfo.ParamInfo(j).CoilNoSpecification = StrHexToInt(value.Substring(0), INVInfo.ParamInfo(j).CoilNo)
                                        If (INVInfo.ParamInfo(j).CoilNoSpecification = False) Then
                                            Throw New ApplicationException(key)
                                        End If
                                    End If
                                ElseIf (key.Equals("TripPointToAddress") = True) Then
                                    ' The array is sized to the field count, so "$10,$20,$30"
                                    ' gives three elements. Each field is trimmed before its "$"
                                    ' test, and one bad field aborts the load. A second
                                    ' TripPointToAddress line replaces the array.
                                    slist = value.Split(","c)
                                    If (IsNothing(slist) = False) Then
                                        ' ReDim without Preserve replaces any TripPointToAddress
                                        ' array this parameter already had, sizing it to the new
                                        ' field count.
                                        ReDim INVInfo.ParamInfo(j).TripPointToAddress(0 To slist.Length - 1)
                                        For i = 0 To slist.Length - 1
                                            ' Each field is trimmed on its own, so in "$10, $20"
                                            ' both fields lose their "$" before conversion, even
                                            ' though the second one followed a space.
                                            slist(i) = TrimString(slist(i))
                                            If (slist(i).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(i).Substring(1), INVInfo.ParamInfo(j).TripPointToAddress(i))
                                                If (ret = False) Then
                                                    ' One bad element ends the load. The array keeps the
                                                    ' size set above, with only the elements before the
                                                    ' bad one converted.
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(i).Substring(0), INVInfo.ParamInfo(j).TripPointToAddress(i))
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                        Next
                                    End If
                                ElseIf (key.Equals("TripPointToRegisterNo") = True) Then
                                    ' Same layout and rules as TripPointToAddress.
                                    slist = value.Split(","c)
                                    If (IsNothing(slist) = False) Then
                                        ' Like TripPointToAddress, a second TripPointToRegisterNo
                                        ' line replaces the earlier array instead of extending it.
                                        ReDim INVInfo.ParamInfo(j).TripPointToRegisterNo(0 To slist.Length - 1)
                                        For i = 0 To slist.Length - 1
                                            slist(i) = TrimString(slist(i))
                                            If (slist(i).StartsWith("$") = True) Then
                                                ret = StrHexToInt(slist(i).Substring(1), INVInfo.ParamInfo(j).TripPointToRegisterNo(i))
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            Else
                                                ret = StrHexToInt(slist(i).Substring(0), INVInfo.ParamInfo(j).TripPointToRegisterNo(i))
                                                If (ret = False) Then
                                                    Throw New ApplicationException(key)
                                                End If
                                            End If
                                        Next
                                    End If
                                ElseIf (key.Equals("Size") = True) Then
                                    ' Size goes to StrToInt without TrimString, so whether spaces
                                    ' around the number are accepted depends on StrToInt.
                                    ret = StrToInt(value, INVInfo.ParamInfo(j).Size)
                                    If (ret = False) Then
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("DecimalPlaces") = True) Then
                                    '###20110613-2 Decimal Placesは文字列で出力しないよう変更 ここから
                                    If (dpcnt = 0) Then
                                        ' Repeated DecimalPlaces lines in one parameter
                                        ' accumulate. The first one ReDims, dropping anything
                                        ' left; later ones use ReDim Preserve.
                                        ' DecimalPlacesCondition(n) holds the trimmed text and
                                        ' DecimalPlacesConditionPart(n) its split parts, so both
                                        ' arrays stay the same length; three lines give indices 0
                                        ' to 2. The condition keys below follow the same pattern
                                        ' with their own counters.
                                        ReDim INVInfo.ParamInfo(j).DecimalPlacesCondition(dpcnt)
                                        ReDim INVInfo.ParamInfo(j).DecimalPlacesConditionPart(dpcnt)
                                    Else
                                        ' ReDim Preserve grows both arrays by one slot per line.
                                        ' For example, the third DecimalPlaces line resizes each
                                        ' from two elements to three and writes index 2.
                                        ReDim Preserve INVInfo.ParamInfo(j).DecimalPlacesCondition(dpcnt)
                                        ReDim Preserve INVInfo.ParamInfo(j).DecimalPlacesConditionPart(dpcnt)
                                    End If
                                    ' The stored condition text is trimmed, but GetValueToList
                                    ' below receives the untrimmed value for the parts.
                                    INVInfo.ParamInfo(j).DecimalPlacesCondition(dpcnt) = TrimString(value)
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).DecimalPlacesConditionPart(dpcnt).parts)
                                    dpcnt += 1
                                    '###20110613-2 Decimal Placesは文字列で出力しないよう変更 ここまで
                                ElseIf (key.Equals("DisplayDecimalPlaces") = True) Then
                                    '###20110613-2 Decimal Placesは文字列で出力しないよう変更 ここから
                                    If (ddpcnt = 0) Then
                                        ' DisplayDecimalPlaces keeps its own counter, ddpcnt, so
                                        ' its lines build up independently of DecimalPlaces even
                                        ' when the two keys alternate.
                                        ReDim INVInfo.ParamInfo(j).DisplayDecimalPlacesCondition(ddpcnt)
                                        ReDim INVInfo.ParamInfo(j).DisplayDecimalPlacesConditionPart(ddpcnt)
                                    Else
                                        ReDim Preserve INVInfo.ParamInfo(j).DisplayDecimalPlacesCondition(ddpcnt)
                                        ReDim Preserve INVInfo.ParamInfo(j).DisplayDecimalPlacesConditionPart(ddpcnt)
                                    End If
                                    INVInfo.ParamInfo(j).DisplayDecimalPlacesCondition(ddpcnt) = TrimString(value)
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).DisplayDecimalPlacesConditionPart(ddpcnt).parts)
                                    ' After the parameter's last line, ddpcnt equals the number of
                                    ' DisplayDecimalPlaces lines, which is also the length of both
                                    ' arrays.
                                    ddpcnt += 1
                                    '###20110613-2 Decimal Placesは文字列で出力しないよう変更 ここまで
                                ElseIf (key.Equals("Scale") = True) Then
                                    ' Parsed with InvariantCulture; a value that is not a number
                                    ' throws and fails the load.
                                    INVInfo.ParamInfo(j).Scale = Double.Parse(value, System.Globalization.CultureInfo.InvariantCulture)
                                ElseIf (key.Equals("ChangePointValue") = True) Then
                                    'ChangePointValueの読込み
                                    INVInfo.ParamInfo(j).ChangePointValue = TrimString(value)
                                ElseIf (key.Equals("DisplayKind") = True) Then
                                    INVInfo.ParamInfo(j).DisplayKind = TrimString(value)
                                ElseIf (key.Equals("ValueStrings") = True) Then
                                    ' ValueStrings is parsed from the untrimmed value. The next
                                    ' line then derives Values and Strings from it, so the two
                                    ' calls must stay in this order.
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).ValueStrings)
                                    GetCombinationList(INVInfo.ParamInfo(j).ValueStrings, INVInfo.ParamInfo(j).Values, INVInfo.ParamInfo(j).Strings)
                                ElseIf (key.Equals("ValueHelp") = True) Then
                                    'データ設定値ヘルプ
                                    listA = New String() {}
                                    ' listA and intary are new for each ValueHelp line, so earlier
                                    ' lines do not carry over; only the string half of the split
                                    ' is stored in ValueHelp.
                                    intary = New Integer() {}
                                    ' GetValueToList fills listA from the untrimmed ValueHelp
                                    ' value.
                                    ret = GetValueToList(value, listA)
                                    ' Of the two outputs, only the string half reaches the
                                    ' parameter, as ValueHelp; intary is replaced on the next
                                    ' ValueHelp line.
                                    GetCombinationList(listA, intary, INVInfo.ParamInfo(j).ValueHelp)
                                ElseIf (key.Equals("ListRelationID") = True) Then
                                    'ListRelationIDの読込み
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).ListRelationID)
                                ElseIf (key.Equals("Visible") = True) Then
                                    ' StrToBool must succeed, or the load fails; RTE,
                                    ' InverterProperty and MonitorFlag follow the same rule.
                                    ret = StrToBool(value, INVInfo.ParamInfo(j).Visible)
                                    If (ret = False) Then
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("AccessType") = True) Then
                                    ' AccessType is stored before it is checked. An unrecognised
                                    ' value is therefore kept in the field even though the load
                                    ' then fails.
                                    INVInfo.ParamInfo(j).AccessType = TrimString(value)
                                    ' The comparison ignores case, while AccessType keeps the
                                    ' spelling from the file. "ReadWrite" allows writing,
                                    ' "ReadOnly" does not, and anything else throws.
                                    If (INVInfo.ParamInfo(j).AccessType.ToUpperInvariant() = "ReadWrite".ToUpperInvariant()) Then
                                        ' For example, "readwrite" and "READWRITE" both match here
                                        ' and set Write to True.
                                        INVInfo.ParamInfo(j).Write = True
                                    ElseIf (INVInfo.ParamInfo(j).AccessType.ToUpperInvariant() = "ReadOnly".ToUpperInvariant()) Then
                                        INVInfo.ParamInfo(j).Write = False
                                    Else
                                        ' A value such as "Read" or "WriteOnly" ends the load with
                                        ' "AccessType" as the exception message.
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("RTE") = True) Then
                                    ' RTE follows the same StrToBool rule as Visible: a value
                                    ' StrToBool rejects throws.
                                    ret = StrToBool(value, INVInfo.ParamInfo(j).RTE)
                                    If (ret = False) Then
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("InverterProperty") = True) Then
                                    'インバータプロパティの読込み
                                    ret = StrToBool(value, INVInfo.ParamInfo(j).InverterProperty)
                                    If (ret = False) Then
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("DefaultValue") = True) Then
                                    ' The value is not trimmed, but this Double.Parse overload
                                    ' accepts surrounding spaces and thousands separators, so "
                                    ' 1,000 " reads as 1000.
                                    INVInfo.ParamInfo(j).DefaultValue = Double.Parse(value, System.Globalization.CultureInfo.InvariantCulture)
                                    ' DefaultValue seeds UserValue and UserDisp only while
                                    ' UserDisp is Nothing, so a value already there is kept. A
                                    ' second DefaultValue line in the same parameter changes
                                    ' DefaultValue only.
                                    If (IsNothing(INVInfo.ParamInfo(j).UserDisp) = True) Then
                                        ' After this, UserValue equals DefaultValue and UserDisp
                                        ' holds its text form.
                                        INVInfo.ParamInfo(j).UserValue = INVInfo.ParamInfo(j).DefaultValue
                                        ' Formatted with InvariantCulture, so 0.5 is stored as
                                        ' "0.5" on any locale.
                                        INVInfo.ParamInfo(j).UserDisp = INVInfo.ParamInfo(j).DefaultValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                                    End If
                                ElseIf (key.Equals("DefCondition") = True) Then
                                    ' DefCondition builds up with lpcnt in the same way as
                                    ' DecimalPlaces with dpcnt: the first line starts fresh arrays
                                    ' and later lines are appended.
                                    If (lpcnt = 0) Then
                                        ReDim INVInfo.ParamInfo(j).DefCondition(lpcnt)
                                        ReDim INVInfo.ParamInfo(j).DefConditionPart(lpcnt)
                                    Else
                                        ReDim Preserve INVInfo.ParamInfo(j).DefCondition(lpcnt)
                                        ReDim Preserve INVInfo.ParamInfo(j).DefConditionPart(lpcnt)
                                    End If
                                    INVInfo.ParamInfo(j).DefCondition(lpcnt) = TrimString(value)
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).DefConditionPart(lpcnt).parts)
                                    ' After the parameter's last line, lpcnt equals the number of
                                    ' DefCondition lines.
                                    lpcnt += 1
                                ElseIf (key.Equals("Unit") = True) Then
                                    '###20110613-1 Unitのlist設定記述に対応 ここから
                                    If (uscnt = 0) Then
                                        ' The first Unit line of a parameter also sets Unit
                                        ' itself; later Unit lines are only added to
                                        ' UnitCondition.
                                        INVInfo.ParamInfo(j).Unit = TrimString(value)
                                        ' Unit takes the trimmed text of the first Unit line only.
                                        ReDim INVInfo.ParamInfo(j).UnitCondition(uscnt)
                                        ReDim INVInfo.ParamInfo(j).UnitConditionPart(uscnt)
                                    Else
                                        ReDim Preserve INVInfo.ParamInfo(j).UnitCondition(uscnt)
                                        ReDim Preserve INVInfo.ParamInfo(j).UnitConditionPart(uscnt)
                                    End If
                                    INVInfo.ParamInfo(j).UnitCondition(uscnt) = TrimString(value)
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).UnitConditionPart(uscnt).parts)
                                    ' For example, the lines "Unit=Hz" and "Unit=%" in one
                                    ' parameter leave Unit as "Hz" and UnitCondition as {"Hz",
                                    ' "%"}.
                                    uscnt += 1
                                    '###20110613-1 Unitのlist設定記述に対応 ここまで
                                ElseIf (key.Equals("RelationID") = True) Then
                                    'RelationIDの読込み
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).RelationID)
                                ElseIf (key.Equals("UserCondition") = True) Then
                                    ' UserCondition builds up with ucnt in the same way as the
                                    ' other condition keys.
                                    If (ucnt = 0) Then
                                        ReDim INVInfo.ParamInfo(j).UserCondition(ucnt)
                                        ReDim INVInfo.ParamInfo(j).UserConditionPart(ucnt)
                                    Else
                                        ReDim Preserve INVInfo.ParamInfo(j).UserCondition(ucnt)
                                        ReDim Preserve INVInfo.ParamInfo(j).UserConditionPart(ucnt)
                                    End If
                                    INVInfo.ParamInfo(j).UserCondition(ucnt) = TrimString(value)
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).UserConditionPart(ucnt).parts)
                                    ucnt += 1
                                    'MinCondition
                                ElseIf (key.Equals("MinCondition") = True) Then
                                    ' MinCondition uses its own counter, mncnt, so its array
                                    ' length is independent of MaxCondition.
                                    If (mncnt = 0) Then
                                        ReDim INVInfo.ParamInfo(j).MinCondition(mncnt)
                                        ReDim INVInfo.ParamInfo(j).MinConditionPart(mncnt)
                                    Else
                                        ReDim Preserve INVInfo.ParamInfo(j).MinCondition(mncnt)
                                        ReDim Preserve INVInfo.ParamInfo(j).MinConditionPart(mncnt)
                                    End If
                                    INVInfo.ParamInfo(j).MinCondition(mncnt) = TrimString(value)
                                    'Minの値を文字列配列に格納
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).MinConditionPart(mncnt).parts)
                                    mncnt += 1
                                ElseIf (key.Equals("MaxCondition") = True) Then
                                    ' MaxCondition builds up with mxcnt, parallel to MinCondition
                                    ' but counted separately.
                                    If (mxcnt = 0) Then
                                        ReDim INVInfo.ParamInfo(j).MaxCondition(mxcnt)
                                        ReDim INVInfo.ParamInfo(j).MaxConditionPart(mxcnt)
                                    Else
                                        ReDim Preserve INVInfo.ParamInfo(j).MaxCondition(mxcnt)
                                        ReDim Preserve INVInfo.ParamInfo(j).MaxConditionPart(mxcnt)
                                    End If
                                    INVInfo.ParamInfo(j).MaxCondition(mxcnt) = TrimString(value)
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).MaxConditionPart(mxcnt).parts)
                                    mxcnt += 1
                                ElseIf (key.Equals("VisibleCondition") = True) Then
                                    ' VisibleCondition is separate from the Visible flag. Reading
                                    ' one of these keys does not change the other.
                                    If (vicnt = 0) Then
                                        ReDim INVInfo.ParamInfo(j).VisibleCondition(vicnt)
                                        ReDim INVInfo.ParamInfo(j).VisibleConditionPart(vicnt)
                                    Else
                                        ReDim Preserve INVInfo.ParamInfo(j).VisibleCondition(vicnt)
                                        ReDim Preserve INVInfo.ParamInfo(j).VisibleConditionPart(vicnt)
                                    End If
                                    INVInfo.ParamInfo(j).VisibleCondition(vicnt) = TrimString(value)
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).VisibleConditionPart(vicnt).parts)
                                    vicnt += 1
                                ElseIf (key.Equals("PermissionValue") = True) Then

                                    ' An empty value leaves PermissionValue as it was. Otherwise
                                    ' there is one Double per field, so "0,1,5" gives {0, 1, 5}; a
                                    ' field that is not a number throws.
                                    If (String.IsNullOrEmpty(value) = False) Then
                                        ' The split value is not trimmed, but Double.Parse accepts
                                        ' spaces around each number, so "0, 1, 5" works. An empty
                                        ' field, as in "0,,5", throws a FormatException.
                                        Dim listStr As String() = value.Split(","c)
                                        ' A later PermissionValue line replaces the earlier array
                                        ' instead of appending to it.
                                        ReDim INVInfo.ParamInfo(j).PermissionValue(0 To listStr.Length - 1)
                                        For i = 0 To listStr.Length - 1
                                            INVInfo.ParamInfo(j).PermissionValue(i) = Double.Parse(listStr(i), System.Globalization.CultureInfo.InvariantCulture)
                                        Next
                                    End If

                                ElseIf (key.Equals("LockTarget") = True) Then
                                    ' LockTarget, LockTargetMulti and SFTFlag are filled by
                                    ' GetValueToList from the untrimmed value, and the result in
                                    ' ret is not tested.
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).LockTarget)
                                ElseIf (key.Equals("LockTargetMulti") = True) Then
                                    ' ##2013.07.08 Ver1.5.8①_2
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).LockTargetMulti)
                                ElseIf (key.Equals("SFTFlag") = True) Then
                                    ' 自動判別
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).SFTFlag)
                                ElseIf (key.Equals("MonitorFlag") = True) Then
                                    ' MonitorFlag must convert through StrToBool. It is
                                    ' independent of the MonitorCondition lines.
                                    ret = StrToBool(value, INVInfo.ParamInfo(j).MonitorFlag)
                                    If (ret = False) Then
                                        Throw New ApplicationException(key)
                                    End If
                                ElseIf (key.Equals("MonitorCondition") = True) Then
                                    ' MonitorCondition builds up with acscnt, following the same
                                    ' first-ReDim, then-Preserve pattern as the other condition
                                    ' keys.
                                    If (acscnt = 0) Then
                                        ReDim INVInfo.ParamInfo(j).MonitorCondition(acscnt)
                                        ReDim INVInfo.ParamInfo(j).MonitorConditionPart(acscnt)
                                    Else
                                        ReDim Preserve INVInfo.ParamInfo(j).MonitorCondition(acscnt)
                                        ReDim Preserve INVInfo.ParamInfo(j).MonitorConditionPart(acscnt)
                                    End If
                                    INVInfo.ParamInfo(j).MonitorCondition(acscnt) = TrimString(value)
                                    ret = GetValueToList(value, INVInfo.ParamInfo(j).MonitorConditionPart(acscnt).parts)
                                    acscnt += 1
                                ElseIf (key.Equals("EditValueConvertion") = True) Then
                                    'EditValueConvertion
                                    INVInfo.ParamInfo(j).EditValueConvertion = TrimString(value)

                                ElseIf (key.Equals("InvValueConvertion") = True) Then
                                    'InvValueConvertion
                                    INVInfo.ParamInfo(j).InvValueConvertion = TrimString(value)

                                End If
                            End If
                        End If
                End Select
            End While

            ' MakeDictionary runs once, after the last line, so it sees the complete ParamInfo; if
            ' it throws, Read returns False.
            MakeDictionary()

            ' Read can only return False through a thrown exception. The values GetValueToList
            ' leaves in ret along the way are overwritten here, so a list that does not convert
            ' does not by itself fail the load.
            ret = True
        Catch e As Exception
            ' The exception message and stack trace are joined by a carriage return and logged at
            ' Information level, the same level as the missing-file message.
            SharedResource.trace.TraceEvent(System.Diagnostics.TraceEventType.Information, 0, e.Message + vbCr + e.StackTrace)
            ' Nothing is rolled back. Every INVInfo field assigned before the failing line keeps
            ' its new value, and ParamInfo holds the parameters read up to that point.
            ret = False
        Finally
            ' Runs on both success and failure, so the file is released even when a key throws.
            If (fp IsNot Nothing) Then
                ' fp is still Nothing when the StreamReader constructor itself threw, so Close
                ' runs only for a reader that was opened.
                fp.Close()
            End If
        End Try

        ' Apart from the missing-file return before the Try, this is the only exit: True after a
        ' full read and MakeDictionary, False after any exception.
        Return (ret)
    End Function

#End Region

End Class
