' Loads an inverter definition from the text file at upfpath into INVInfo and returns True on
' success or when the file does not exist, or False when a line fails to parse. UpRead reads the
' file line by line and moves through three modes. Lines are ignored until "[Inverter]". After
' that, header keys fill device-wide fields of INVInfo. Each "[parameter]" line then starts a
' block whose keys fill one INVInfo.ParamInfo entry, chosen by the block's Identifier. Helpers of
' the class do the key and value splitting, hex conversion and list splitting, and MakeDictionary
' runs only after every line has been read.
Option Strict Off
Option Explicit On


Imports Jigfdt.fdt100
Imports System.Configuration.Install
Imports System.IO
Imports System.Windows.Forms
Imports Draviria.DeviceSchema
Imports Draviria.MotorProgrammingInfo
Imports System.Globalization
Imports System.Drawing

Partial Public Class INVInfoClass
#Region "プライベート関数"

    '****************************************************************************************************************
    '機能：UP読込み
    '戻値：成功した場合 True、失敗した場合 False
    '****************************************************************************************************************
    Public Function UpRead() As Boolean
        ' Every runtime error below, such as a failed CInt, CByte, CUInt or Double.Parse or an
        ' out-of-range array index, jumps to ErrorHandler, as do the explicit GoTo checks. There
        ' is no Resume, so reading stops at the first bad line and fields already written to
        ' INVInfo keep their new values.
        On Error GoTo ErrorHandler

        Dim data() As String
        Dim code As String
        Dim value As String
        ' Declared at function scope and left Nothing until the file is opened, so ErrorHandler
        ' can tell whether there is a stream to close.
        Dim sr As IO.StreamReader

        If System.IO.File.Exists(upfpath) Then

            ' -1 means no parameter is selected yet. Every parameter key is guarded by a 0 <=
            ' ListIndex < ParamInfo.Length check, so keys that arrive before an Identifier line
            ' are silently dropped.
            Dim ListIndex As Integer = -1
            ' Each counter is the next free slot in one condition array of the current parameter,
            ' for example DecimalIndex for DecimalPlacesCondition. At 0, the next line of that key
            ' recreates the array instead of growing it. The counters are reset only on a
            ' "[parameter]" line, so one Identifier per block is expected.
            Dim DecimalIndex As Integer = 0
            Dim DefIndex As Integer = 0
            Dim UnitIndex As Integer = 0
            Dim UserCondIndex As Integer = 0
            Dim MinCondIndex As Integer = 0
            Dim MaxCondIndex As Integer = 0
            Dim VisibleCondIndex As Integer = 0
            Dim MonitorCondIndex As Integer = 0
            Dim DisplayDecimalIndex As Integer = 0

            ' Encoding.Unicode reads UTF-16 little-endian text, and this StreamReader constructor
            ' still honours a byte order mark at the start of the file.
            sr = New IO.StreamReader(upfpath, System.Text.Encoding.Unicode)
            ' 0 means before the [Inverter] header, 1 means inverter-wide keys and 2 means
            ' parameter blocks. The mode only moves forward, so header keys placed after the first
            ' [parameter] line are not read as header keys.
            Dim mode As Integer = 0
            ' Loop index shared by the TripPointToAddress, TripPointToRegisterNo and
            ' PermissionValue loops.
            Dim i As Integer
            While sr.EndOfStream = False
                ' EndOfStream is tested first, so ReadLine returns a line here and not Nothing.
                Dim line As String = sr.ReadLine()
                ' The "!" test runs on the raw line before trimming, so only a "!" in the first
                ' column marks a comment. An indented "!" line is processed like any other line.
                If line.StartsWith("!") Then
                    'コメント行なので、読み飛ばします
                    code = ""
                Else
                    ' Spaces and NUL characters are stripped from both ends so that padded lines
                    ' still match the section headers exactly. Tabs are not removed.
                    line = line.Trim(" "c, Chr(0))
                    If (mode = 0) Then
                        ' Headers are matched with ordinal, case-sensitive Equals. A file starting
                        ' with "[inverter]" stays in mode 0, loads nothing and still returns True.
                        If (line.Equals("[Inverter]")) Then
                            mode = 1
                        End If
                    ElseIf (mode = 1) Then
                        ' Entering the first parameter block resets the current index and all
                        ' condition counters, the same reset that each later block gets in mode 2.
                        If (line.Equals("[parameter]")) Then
                            mode = 2
                            ListIndex = -1
                            DefIndex = 0
                            UnitIndex = 0
                            UserCondIndex = 0
                            MinCondIndex = 0
                            MaxCondIndex = 0
                            VisibleCondIndex = 0
                            DecimalIndex = 0
                            DisplayDecimalIndex = 0
                            MonitorCondIndex = 0
                        Else
                            code = ""
                            value = ""
                            ' GetKeyAndValue fills code and value from the line. When it returns
                            ' False the line is skipped without error, and keys not listed below
                            ' are ignored the same way.
                            If (GetKeyAndValue(line, code, value)) Then
                                ' Keys are compared with case-sensitive Equals after trimming.
                                ' Most values are trimmed per key, but HelpForUse and ClassID are
                                ' stored exactly as returned.
                                code = TrimString(code)
                                If (code.Equals("Class")) Then
                                    INVInfo.InvClass = TrimString(value)
                                ElseIf (code.Equals("ClassSub")) Then
                                    INVInfo.InvClassSub = TrimString(value)
                                ElseIf (code.Equals("RegionID")) Then
                                    INVInfo.RegionID = TrimString(value)
                                ElseIf (code.Equals("ModeSelect")) Then
                                    ' GetValueToList fills the list passed as its second argument
                                    ' from the value text. Every list-valued key below uses it the
                                    ' same way.
                                    GetValueToList(value, INVInfo.ModeSelect)
                                ElseIf (code.Equals("SpecialFlag")) Then
                                    ' CBool accepts "True" or "False" in any letter case. Text it
                                    ' cannot convert raises an error that fails the whole read.
                                    INVInfo.SpecialFlag = CBool(TrimString(value))
                                ElseIf (code.Equals("InvTypeList")) Then
                                    GetValueToList(value, INVInfo.InvTypeList)
                                ElseIf (code.Equals("InvTypeListName")) Then
                                    ' InvTypeListName is filled through GetValueToDict rather than
                                    ' a list.
                                    GetValueToDict(value, INVInfo.InvTypeListName)
                                ElseIf (code.Equals("PowerList")) Then
                                    GetValueToList(value, INVInfo.PowerList)
                                    ' The combination list is built from PowerList right after the
                                    ' list is filled, so PowerListCmb follows the last PowerList
                                    ' line read.
                                    GetCombinationList(INVInfo.PowerList, INVInfo.PowerListCmb)
                                ElseIf (code.Equals("VoltageList")) Then
                                    GetValueToList(value, INVInfo.VoltageList)
                                    ' Same pattern as PowerList, except that VoltageListCmb is
                                    ' built by GetCombinationList2.
                                    GetCombinationList2(INVInfo.VoltageList, INVInfo.VoltageListCmb)
                                ElseIf (code.Equals("TraceCycle")) Then
                                    ' CInt rejects non-numeric text with an error that fails the
                                    ' read.
                                    INVInfo.TraceCycle = CInt(TrimString(value))
                                ElseIf (code.Equals("DisplayArea")) Then
                                    INVInfo.DisplayArea = CInt(TrimString(value))
                                ElseIf (code.Equals("TraceMax")) Then
                                    ' InvariantCulture makes "0.5" parse as one half whatever the
                                    ' machine's regional decimal separator is.
                                    INVInfo.TraceMax = Double.Parse(TrimString(value), CultureInfo.InvariantCulture)
                                ElseIf (code.Equals("TraceMin")) Then
                                    INVInfo.TraceMin = Double.Parse(TrimString(value), CultureInfo.InvariantCulture)
                                ElseIf (code.Equals("SortCode")) Then
                                    ' The key is SortCode, but the list is stored in SortCodeList.
                                    GetValueToList(value, INVInfo.SortCodeList)
                                ElseIf (code.Equals("InputCount")) Then
                                    INVInfo.InputCount = CInt(TrimString(value))
                                ElseIf (code.Equals("OutputCount")) Then
                                    INVInfo.OutputCount = CInt(TrimString(value))

                                ElseIf (code.Equals("SFTModeSelect")) Then
                                    ' SFTModeSelect must hold exactly two comma-separated fields:
                                    ' address and size. "$0100,2" passes "0100" to StrHexToInt and
                                    ' sets SFTSize to 2.
                                    data = value.Split(CChar(","))
                                    ' A missing or extra field fails the read, so both "$0100"
                                    ' alone and "$0100,2,3" are rejected.
                                    If (IsNothing(data) = True) OrElse (data.Length <> 2) Then
                                        GoTo ErrorHandler
                                    Else
                                        ' Here the "$" is only stripped. Text without it goes to
                                        ' StrHexToInt unchanged, so "$0100" and "0100" give the
                                        ' same address. data(0) is tested untrimmed, so a space
                                        ' before "$" keeps the "$" in the text passed on.
                                        If data(0).StartsWith("$") = True Then
                                            ' StrHexToInt is given the target field and reports
                                            ' success as a Boolean. False jumps to ErrorHandler.
                                            If (StrHexToInt(data(0).Substring(1), INVInfo.SFTAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(0).Substring(0), INVInfo.SFTAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        ' CByte raises an overflow for sizes outside 0 to 255,
                                        ' which also fails the read.
                                        INVInfo.SFTSize = CByte(TrimString(data(1)))
                                    End If
                                ElseIf (code.Equals("SFTTargetID")) Then
                                    ' Only the whole value is trimmed before splitting, so " A, B"
                                    ' becomes {"A", " B"} and the second ID keeps its leading
                                    ' space.
                                    INVInfo.SFTTargetID = TrimString(value).Split(CChar(","))
                                ElseIf (code.Equals("SFTTargetCode")) Then
                                    ' SFTTargetCode is read as a Double with the invariant
                                    ' culture.
                                    INVInfo.SFTTargetCode = Double.Parse(TrimString(value), CultureInfo.InvariantCulture)
                                ElseIf (code.Equals("SoftLockParams")) Then
                                    GetValueToList(value, INVInfo.SoftLockParams)

                                ElseIf (code.Equals("InputStatus")) Then
                                    ' InputStatus needs four fields. Address and register number
                                    ' are hex texts with an optional "$", handled as for
                                    ' SFTModeSelect. The data size is a byte and the coil number
                                    ' is a decimal CUInt. "$2000,1,$10,5" passes "2000" and "10"
                                    ' to StrHexToInt, sets size 1 and sets coil 5.
                                    data = value.Split(CChar(","))
                                    If (IsNothing(data) = True) OrElse (data.Length <> 4) Then
                                        GoTo ErrorHandler
                                    Else
                                        If data(0).StartsWith("$") = True Then
                                            If (StrHexToInt(data(0).Substring(1), INVInfo.InputAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(0).Substring(0), INVInfo.InputAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        INVInfo.InputDataSize = CByte(TrimString(data(1)))
                                        ' The register number in data(2) uses the same
                                        ' optional-"$" hex handling as the address.
                                        If data(2).StartsWith("$") = True Then
                                            If (StrHexToInt(data(2).Substring(1), INVInfo.InputRegisterNo) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(2).Substring(0), INVInfo.InputRegisterNo) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        ' CUInt reads the coil number as decimal text.
                                        INVInfo.InputCoilNo = CUInt(TrimString(data(3)))
                                    End If
                                ElseIf (code.Equals("OutputStatus")) Then
                                    ' OutputStatus uses the same four-field layout as InputStatus
                                    ' and fills the Output fields.
                                    data = value.Split(CChar(","))
                                    If (IsNothing(data) = True) OrElse (data.Length <> 4) Then
                                        GoTo ErrorHandler
                                    Else
                                        If data(0).StartsWith("$") = True Then
                                            If (StrHexToInt(data(0).Substring(1), INVInfo.OutputAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(0).Substring(0), INVInfo.OutputAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        INVInfo.OutputDataSize = CByte(TrimString(data(1)))
                                        If data(2).StartsWith("$") = True Then
                                            If (StrHexToInt(data(2).Substring(1), INVInfo.OutputRegisterNo) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(2).Substring(0), INVInfo.OutputRegisterNo) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        INVInfo.OutputCoilNo = CUInt(TrimString(data(3)))
                                    End If
                                ElseIf (code.Equals("InputTerminalItems")) Then
                                    GetValueToList(value, INVInfo.InputTerminalItems)
                                ElseIf (code.Equals("InputTerminals")) Then
                                    GetValueToList(value, INVInfo.InputTerminals)
                                ElseIf (code.Equals("InputStrings")) Then
                                    GetValueToList(value, INVInfo.InputStrings)
                                    ' After the list is filled, GetCombinationList is called with
                                    ' it and two output arrays, IValues and IStrings.
                                    GetCombinationList(INVInfo.InputStrings, INVInfo.IValues, INVInfo.IStrings)
                                ElseIf (code.Equals("OutputTerminalItems")) Then
                                    GetValueToList(value, INVInfo.OutputTerminalItems)
                                ElseIf (code.Equals("OutputTerminals")) Then
                                    GetValueToList(value, INVInfo.OutputTerminals)
                                ElseIf (code.Equals("OutputStrings")) Then
                                    GetValueToList(value, INVInfo.OutputStrings)
                                    ' Same as InputStrings, filling OValues and OStrings from
                                    ' OutputStrings.
                                    GetCombinationList(INVInfo.OutputStrings, INVInfo.OValues, INVInfo.OStrings)

                                ElseIf (code.Equals("RunStatus")) Then
                                    data = value.Split(CChar(","))
                                    ' RunStatus accepts seven or eight fields: hex address, data
                                    ' size, the StopCode, RunFWCode and RunRVCode bytes, hex
                                    ' register number, decimal coil number, and an optional eighth
                                    ' field. And here is a non-short-circuit Boolean And, so both
                                    ' length tests run.
                                    If (IsNothing(data) = True) OrElse ((data.Length <> 7) And (data.Length <> 8)) Then
                                        GoTo ErrorHandler
                                    Else
                                        If data(0).StartsWith("$") = True Then
                                            If (StrHexToInt(data(0).Substring(1), INVInfo.RunAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(0).Substring(0), INVInfo.RunAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        INVInfo.RunDataSize = CByte(TrimString(data(1)))
                                        INVInfo.StopCode = CByte(TrimString(data(2)))
                                        INVInfo.RunFWCode = CByte(TrimString(data(3)))
                                        INVInfo.RunRVCode = CByte(TrimString(data(4)))
                                        ' RunRegisterNo in data(5) uses the same optional-"$" hex
                                        ' handling as the address.
                                        If data(5).StartsWith("$") = True Then
                                            If (StrHexToInt(data(5).Substring(1), INVInfo.RunRegisterNo) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(5).Substring(0), INVInfo.RunRegisterNo) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        INVInfo.RunCoilNo = CUInt(TrimString(data(6)))
                                        ' The eighth field is required and stored as RunZeroSpeed
                                        ' only when IsSpecifiedType is true for the combined
                                        ' InvType.SJP1 Or InvType.WJC1 value. Otherwise seven
                                        ' fields are enough and an eighth is ignored.
                                        If (mFdtInterfaceImpl.IsSpecifiedType(InvType.SJP1 Or InvType.WJC1) = True) Then
                                            If (data.Length <> 8) Then
                                                GoTo ErrorHandler
                                            Else
                                                INVInfo.RunZeroSpeed = CByte(TrimString(data(7)))
                                            End If
                                        End If
                                    End If
                                ElseIf (code.Equals("AlarmStatus")) Then
                                    data = value.Split(CChar(","))
                                    ' AlarmStatus needs exactly five fields: hex address, data
                                    ' size, the AlarmCode byte, hex register number and decimal
                                    ' coil number.
                                    If (IsNothing(data) = True) OrElse (data.Length <> 5) Then
                                        GoTo ErrorHandler
                                    Else
                                        If data(0).StartsWith("$") = True Then
                                            If (StrHexToInt(data(0).Substring(1), INVInfo.AlarmAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(0).Substring(0), INVInfo.AlarmAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        INVInfo.AlarmDataSize = CByte(TrimString(data(1)))
                                        INVInfo.AlarmCode = CByte(TrimString(data(2)))
                                        If data(3).StartsWith("$") = True Then
                                            If (StrHexToInt(data(3).Substring(1), INVInfo.AlarmRegisterNo) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(3).Substring(0), INVInfo.AlarmRegisterNo) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        INVInfo.AlarmCoilNo = CUInt(TrimString(data(4)))
                                    End If
                                ElseIf (code.Equals("ResetAddress")) Then
                                    ' Unlike the other status keys, the whole value and then its
                                    ' first field are trimmed before the "$" test, so " $10" is
                                    ' still read as "10". The register field data(3) is not
                                    ' trimmed.
                                    value = TrimString(value)
                                    data = value.Split(CChar(","))
                                    If (IsNothing(data) = True) OrElse (data.Length <> 5) Then
                                        GoTo ErrorHandler
                                    Else
                                        data(0) = TrimString(data(0))
                                        If data(0).StartsWith("$") = True Then
                                            If (StrHexToInt(data(0).Substring(1), INVInfo.ResetAddress) = False) Then
                                                ' On a failed hex conversion the field is set back
                                                ' to UInteger.MinValue, which is 0, before leaving,
                                                ' so ResetAddress reads 0 after this failure.
                                                INVInfo.ResetAddress = UInteger.MinValue
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(0).Substring(0), INVInfo.ResetAddress) = False) Then
                                                INVInfo.ResetAddress = UInteger.MinValue
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        ' ResetSize is read as an Integer and ResetData as a Long,
                                        ' so ResetData can hold values beyond the Integer range.
                                        INVInfo.ResetSize = CInt(TrimString(data(1)))
                                        INVInfo.ResetData = CLng(TrimString(data(2)))
                                        ' ResetRegisterNo in data(3) is also set back to 0 when
                                        ' its conversion fails.
                                        If data(3).StartsWith("$") = True Then
                                            If (StrHexToInt(data(3).Substring(1), INVInfo.ResetRegisterNo) = False) Then
                                                INVInfo.ResetRegisterNo = UInteger.MinValue
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(3).Substring(0), INVInfo.ResetRegisterNo) = False) Then
                                                INVInfo.ResetRegisterNo = UInteger.MinValue
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        INVInfo.ResetCoilNo = CUInt(TrimString(data(4)))
                                    End If

                                ElseIf (code.Equals("EndianFlag")) Then
                                    ' StrToBool receives the raw, untrimmed value and the target
                                    ' flag. A False result fails the read.
                                    If (StrToBool(value, INVInfo.EndianFlag) = False) Then
                                        GoTo ErrorHandler
                                    End If

                                ElseIf (code.Equals("TripPoint")) Then
                                    ' TripPoint needs two fields, a hex address and a byte size,
                                    ' parsed the same way as SFTModeSelect.
                                    data = value.Split(CChar(","))
                                    If (IsNothing(data) = True) OrElse (data.Length <> 2) Then
                                        GoTo ErrorHandler
                                    Else
                                        If data(0).StartsWith("$") = True Then
                                            If (StrHexToInt(data(0).Substring(1), INVInfo.TripPointAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        Else
                                            If (StrHexToInt(data(0).Substring(0), INVInfo.TripPointAddress) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                        End If
                                        INVInfo.TripPointSize = CByte(TrimString(data(1)))
                                    End If
                                ElseIf (code.Equals("TripPointID")) Then
                                    INVInfo.TripPointID = TrimString(value)
                                ElseIf (code.Equals("TripID")) Then
                                    ' Split like SFTTargetID, so each piece keeps any space after
                                    ' its comma.
                                    INVInfo.TripID = TrimString(value).Split(CChar(","))
                                ElseIf (code.Equals("AddressPartition")) Then
                                    ' A single hex value with an optional "$". The value is
                                    ' trimmed first, so surrounding spaces do not hide the prefix.
                                    value = TrimString(value)
                                    If value.StartsWith("$") = True Then
                                        If (StrHexToInt(value.Substring(1), INVInfo.AddressPartition) = False) Then
                                            GoTo ErrorHandler
                                        End If
                                    Else
                                        If (StrHexToInt(value.Substring(0), INVInfo.AddressPartition) = False) Then
                                            GoTo ErrorHandler
                                        End If
                                    End If
                                ElseIf (code.Equals("SetFrequency")) Then
                                    ' SetFrequency accepts two forms, chosen by field count. One
                                    ' field, such as "F001", stores only a name and zeroes the
                                    ' register, size, decimals and limits. Five fields, such as
                                    ' "$1001,2,2,0.00,400.00", clear the name, pass "1001" to
                                    ' StrHexToInt and set size 2, 2 decimal places and limits 0
                                    ' and 400. Any other count fails the read.
                                    data = value.Split(CChar(","))
                                    If (IsNothing(data) = True) Then
                                        GoTo ErrorHandler
                                    Else
                                        If data.Length = 1 Then
                                            INVInfo.SetFrequencyName = TrimString(data(0))
                                            ' The numeric fields are zeroed so that a name-only
                                            ' line does not keep numbers from an earlier
                                            ' five-field line.
                                            INVInfo.SetFrequencyRegisterNo = 0UI
                                            INVInfo.SetFrequencySize = 0
                                            INVInfo.SetFrequencyDecimalPlaces = CByte(0)
                                            INVInfo.SetFrequencyMinValue = 0.0
                                            INVInfo.SetFrequencyMaxValue = 0.0
                                        ElseIf data.Length = 5 Then
                                            ' The name is cleared in the five-field form, so only
                                            ' the data of the form read last remains.
                                            INVInfo.SetFrequencyName = Nothing
                                            If data(0).StartsWith("$") = True Then
                                                If (StrHexToInt(data(0).Substring(1), INVInfo.SetFrequencyRegisterNo) = False) Then
                                                    GoTo ErrorHandler
                                                End If
                                            Else
                                                If (StrHexToInt(data(0).Substring(0), INVInfo.SetFrequencyRegisterNo) = False) Then
                                                    GoTo ErrorHandler
                                                End If
                                            End If
                                            ' StrToInt receives the raw field text and reports
                                            ' success. False fails the read.
                                            If (StrToInt(data(1), INVInfo.SetFrequencySize) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                            If (StrToInt(data(2), INVInfo.SetFrequencyDecimalPlaces) = False) Then
                                                GoTo ErrorHandler
                                            End If
                                            ' The limits are parsed untrimmed. Double.Parse with
                                            ' its default number style accepts surrounding white
                                            ' space, and InvariantCulture fixes "." as the decimal
                                            ' point.
                                            INVInfo.SetFrequencyMinValue = Double.Parse(data(3), CultureInfo.InvariantCulture)
                                            INVInfo.SetFrequencyMaxValue = Double.Parse(data(4), CultureInfo.InvariantCulture)
                                        Else
                                            GoTo ErrorHandler
                                        End If
                                    End If

                                ElseIf (code.Equals("AdditionalConnectingCondition")) Then
                                    ' AdditionalConnectingCondition and ConnectingInhibitMessage
                                    ' are plain lists filled by GetValueToList.
                                    GetValueToList(value, INVInfo.AdditionalConnectingCondition)
                                ElseIf (code.Equals("ConnectingInhibitMessage")) Then
                                    GetValueToList(value, INVInfo.ConnectingInhibitMessage)
                                ElseIf code.Equals("HelpForUse") Then
                                    ' Stored untrimmed, exactly as GetKeyAndValue returned it.
                                    INVInfo.HelpForUse = value

                                ElseIf code.Equals("ClassID") Then
                                    INVInfo.InvClassID = value
                                End If
                            End If
                        End If
                    ElseIf (mode = 2) Then
                        ' Each later "[parameter]" line starts a new block. No parameter is
                        ' selected until its Identifier arrives, and every condition counter
                        ' starts from 0 again.
                        If (line.Equals("[parameter]")) Then
                            mode = 2
                            ListIndex = -1
                            DefIndex = 0
                            UnitIndex = 0
                            UserCondIndex = 0
                            MinCondIndex = 0
                            MaxCondIndex = 0
                            VisibleCondIndex = 0
                            DecimalIndex = 0
                            DisplayDecimalIndex = 0
                            MonitorCondIndex = 0
                        Else
                            code = ""
                            value = ""
                            If (GetKeyAndValue(line, code, value)) Then
                                code = TrimString(code)
                                If (code.Equals("GroupName")) Then
                                    ' Like every parameter key, GroupName is kept only when
                                    ' ListIndex points at an existing ParamInfo entry.
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        INVInfo.ParamInfo(ListIndex).GroupName = TrimString(value)
                                    End If
                                ElseIf (code.Equals("Identifier")) Then
                                    ' GetParamInfoIndex maps the identifier to an index. An index
                                    ' inside the array reuses that entry and keeps the values it
                                    ' already has. An index at or past the end grows ParamInfo
                                    ' with ReDim Preserve to ListIndex + 1 elements. With 3
                                    ' entries and index 5, the array grows to 6 and entries 3 and
                                    ' 4 stay default. A negative index makes every following key
                                    ' of the block be ignored.
                                    ListIndex = GetParamInfoIndex(TrimString(value))
                                    If (ListIndex >= INVInfo.ParamInfo.Length) Then
                                        ReDim Preserve INVInfo.ParamInfo(ListIndex)
                                        ' Identifier is written only for a newly added entry. A
                                        ' reused entry keeps the identifier it already has.
                                        INVInfo.ParamInfo(ListIndex).Identifier = TrimString(value)
                                    End If
                                ElseIf (code.Equals("Name")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        INVInfo.ParamInfo(ListIndex).Name = TrimString(value)
                                    End If
                                ElseIf (code.Equals("Description")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        INVInfo.ParamInfo(ListIndex).Description = TrimString(value)
                                    End If

                                ElseIf (code.Equals("Address")) Then
                                    ' A "$" prefix selects hex: "$1F" becomes "&H1F" and CUInt
                                    ' gives 31. Without it the text is read as decimal, so "1F"
                                    ' raises an error. This differs from the header keys, where
                                    ' both forms go to StrHexToInt.
                                    value = TrimString(value)
                                    If (value.StartsWith("$")) Then
                                        If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                            INVInfo.ParamInfo(ListIndex).Address = CUInt("&H" & Right(value, value.Length - 1))
                                        End If
                                    Else
                                        If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                            INVInfo.ParamInfo(ListIndex).Address = CUInt(value)
                                        End If
                                    End If
                                ElseIf (code.Equals("RegisterNo")) Then
                                    value = TrimString(value)
                                    If (value.StartsWith("$")) Then
                                        If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                            INVInfo.ParamInfo(ListIndex).RegisterNo = CUInt("&H" & Right(value, value.Length - 1))
                                            ' RegisterNoSpecification records that the block gave
                                            ' a register number, and it is set in both the hex and
                                            ' the decimal branch.
                                            INVInfo.ParamInfo(ListIndex).RegisterNoSpecification = True
                                        End If
                                    Else
                                        If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                            INVInfo.ParamInfo(ListIndex).RegisterNo = CUInt(value)
                                            INVInfo.ParamInfo(ListIndex).RegisterNoSpecification = True
                                        End If
                                    End If
                                ElseIf (code.Equals("CoilNo")) Then
                                    value = TrimString(value)
                                    If (value.StartsWith("$")) Then
                                        If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                            INVInfo.ParamInfo(ListIndex).CoilNo = CUInt("&H" & Right(value, value.Length - 1))
                                            ' CoilNoSpecification is set in both branches, the
                                            ' same way as for RegisterNo.
                                            INVInfo.ParamInfo(ListIndex).CoilNoSpecification = True
                                        End If
                                    Else
                                        If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                            INVInfo.ParamInfo(ListIndex).CoilNo = CUInt(value)
                                            INVInfo.ParamInfo(ListIndex).CoilNoSpecification = True
                                        End If
                                    End If
                                ElseIf (code.Equals("TripPointToAddress")) Then
                                    ' The comma list is converted item by item: each item is
                                    ' trimmed, then read as hex when it starts with "$" and as
                                    ' decimal otherwise. "$10, 20" gives {16, 20}.
                                    data = value.Split(CChar(","))
                                    If (Not IsNothing(data)) Then
                                        ' The array is recreated with one slot per item, dropping
                                        ' values from any earlier line. If no entry is selected it
                                        ' is not created, and the loop still trims the items but
                                        ' stores nothing.
                                        If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then ReDim INVInfo.ParamInfo(ListIndex).TripPointToAddress(0 To data.Length - 1)
                                        For i = 0 To data.Length - 1
                                            data(i) = TrimString(data(i))
                                            If (data(i).StartsWith("$")) Then
                                                If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                                    INVInfo.ParamInfo(ListIndex).TripPointToAddress(i) = CUInt("&H" & Right(data(i), data(i).Length - 1))
                                                End If
                                            Else
                                                If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                                    INVInfo.ParamInfo(ListIndex).TripPointToAddress(i) = CUInt(data(i))
                                                End If
                                            End If
                                        Next
                                    End If
                                ElseIf (code.Equals("TripPointToRegisterNo")) Then
                                    ' Same per-item conversion as TripPointToAddress, stored in
                                    ' TripPointToRegisterNo.
                                    data = value.Split(CChar(","))
                                    If (Not IsNothing(data)) Then
                                        If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then ReDim INVInfo.ParamInfo(ListIndex).TripPointToRegisterNo(0 To data.Length - 1)
                                        For i = 0 To data.Length - 1
                                            data(i) = TrimString(data(i))
                                            If (data(i).StartsWith("$")) Then
                                                If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                                    INVInfo.ParamInfo(ListIndex).TripPointToRegisterNo(i) = CUInt("&H" & Right(data(i), data(i).Length - 1))
                                                End If
                                            Else
                                                If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                                    INVInfo.ParamInfo(ListIndex).TripPointToRegisterNo(i) = CUInt(data(i))
                                                End If
                                            End If
                                        Next
                                    End If
                                ElseIf (code.Equals("Size")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' Size is read with CInt after trimming.
                                        INVInfo.ParamInfo(ListIndex).Size = CInt(TrimString(value))
                                    End If
                                ElseIf (code.Equals("DecimalPlaces")) Then
                                    ' Each DecimalPlaces line adds one condition. The trimmed text
                                    ' goes into DecimalPlacesCondition, and the split parts go
                                    ' into .parts of the matching DecimalPlacesConditionPart slot.
                                    ' The first line of a block recreates both arrays with one
                                    ' slot; later lines grow them by one with ReDim Preserve.
                                    ' Three lines leave both arrays with three slots and
                                    ' DecimalIndex at 3.
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        If (DecimalIndex = 0) Then
                                            ' Without Preserve, the first condition of a block
                                            ' discards any arrays left from an earlier read of the
                                            ' same entry.
                                            ReDim INVInfo.ParamInfo(ListIndex).DecimalPlacesCondition(0 To DecimalIndex)
                                            ReDim INVInfo.ParamInfo(ListIndex).DecimalPlacesConditionPart(0 To DecimalIndex)
                                        Else
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).DecimalPlacesCondition(0 To DecimalIndex)
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).DecimalPlacesConditionPart(0 To DecimalIndex)
                                        End If
                                        INVInfo.ParamInfo(ListIndex).DecimalPlacesCondition(DecimalIndex) = TrimString(value)
                                        ' The untrimmed value is split into parts, while the
                                        ' stored condition text is the trimmed one.
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).DecimalPlacesConditionPart(DecimalIndex).parts)
                                        DecimalIndex = DecimalIndex + 1
                                    End If
                                ElseIf (code.Equals("DisplayDecimalPlaces")) Then
                                    ' DisplayDecimalPlaces grows one slot per line in the same way
                                    ' as DecimalPlaces, counted by DisplayDecimalIndex.
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        If (DisplayDecimalIndex = 0) Then
                                            ReDim INVInfo.ParamInfo(ListIndex).DisplayDecimalPlacesCondition(0 To DisplayDecimalIndex)
                                            ReDim INVInfo.ParamInfo(ListIndex).DisplayDecimalPlacesConditionPart(0 To DisplayDecimalIndex)
                                        Else
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).DisplayDecimalPlacesCondition(0 To DisplayDecimalIndex)
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).DisplayDecimalPlacesConditionPart(0 To DisplayDecimalIndex)
                                        End If
                                        INVInfo.ParamInfo(ListIndex).DisplayDecimalPlacesCondition(DisplayDecimalIndex) = TrimString(value)
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).DisplayDecimalPlacesConditionPart(DisplayDecimalIndex).parts)
                                        DisplayDecimalIndex = DisplayDecimalIndex + 1
                                    End If
                                ElseIf (code.Equals("Scale")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        INVInfo.ParamInfo(ListIndex).Scale = System.Convert.ToDouble(value, CultureInfo.InvariantCulture)
                                    End If
                                ElseIf code.Equals("ChangePointValue") Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' CLng allows values beyond the Integer range.
                                        INVInfo.ParamInfo(ListIndex).ChangePointValue = CLng(TrimString(value))
                                    End If
                                ElseIf code.Equals("DisplayKind") Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' DisplayKind is stored as trimmed text, with no check of
                                        ' its content here.
                                        INVInfo.ParamInfo(ListIndex).DisplayKind = TrimString(value)
                                    End If
                                ElseIf (code.Equals("ValueStrings")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' ValueStrings is kept as a list and also passed to
                                        ' GetCombinationList, which fills the entry's Values and
                                        ' Strings arrays.
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).ValueStrings)
                                        GetCombinationList(INVInfo.ParamInfo(ListIndex).ValueStrings, INVInfo.ParamInfo(ListIndex).Values, INVInfo.ParamInfo(ListIndex).Strings)
                                    End If
                                ElseIf (code.Equals("ValueHelp")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' vl and vv are throwaway arrays. Only the ValueHelp
                                        ' output of GetCombinationList is kept, and the integer
                                        ' part written to vv is discarded.
                                        Dim vl() As String = New String() {}
                                        Dim vv() As Integer = New Integer() {}
                                        GetValueToList(value, vl)
                                        GetCombinationList(vl, vv, INVInfo.ParamInfo(ListIndex).ValueHelp)
                                    End If
                                ElseIf (code.Equals("ListRelationID")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' ListRelationID is a plain list filled by GetValueToList.
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).ListRelationID)
                                    End If
                                    'インターフェース表示を追加
                                ElseIf (code.Equals("Visible")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' Converted with CBool. Text it cannot convert fails the
                                        ' whole read.
                                        INVInfo.ParamInfo(ListIndex).Visible = CBool(TrimString(value))
                                    End If
                                ElseIf (code.Equals("AccessType")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' AccessType is stored as written and then compared
                                        ' without regard to letter case. "readwrite" sets Write to
                                        ' True and "READONLY" sets it to False. Any other text
                                        ' fails the read, with AccessType already stored.
                                        INVInfo.ParamInfo(ListIndex).AccessType = TrimString(value)
                                        If (INVInfo.ParamInfo(ListIndex).AccessType.ToUpperInvariant = "ReadWrite".ToUpperInvariant) Then
                                            INVInfo.ParamInfo(ListIndex).Write = True
                                        ElseIf (INVInfo.ParamInfo(ListIndex).AccessType.ToUpperInvariant = "ReadOnly".ToUpperInvariant) Then
                                            INVInfo.ParamInfo(ListIndex).Write = False
                                        Else
                                            GoTo ErrorHandler
                                        End If
                                    End If
                                ElseIf (code.Equals("RTE")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' RTE and InverterProperty are Boolean flags converted
                                        ' with CBool, in the same way as Visible.
                                        INVInfo.ParamInfo(ListIndex).RTE = CBool(TrimString(value))
                                    End If
                                ElseIf (code.Equals("InverterProperty")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        INVInfo.ParamInfo(ListIndex).InverterProperty = CBool(TrimString(value))
                                    End If
                                ElseIf (code.Equals("DefaultValue")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' DefaultValue is always replaced. UserValue and UserDisp
                                        ' are seeded from it only while UserDisp is Nothing, so an
                                        ' entry that already has a display value keeps it, and
                                        ' only the first DefaultValue seeds a fresh entry.
                                        INVInfo.ParamInfo(ListIndex).DefaultValue = Double.Parse(TrimString(value), CultureInfo.InvariantCulture)
                                        If (IsNothing(INVInfo.ParamInfo(ListIndex).UserDisp)) Then
                                            INVInfo.ParamInfo(ListIndex).UserValue = Double.Parse(TrimString(value), CultureInfo.InvariantCulture)
                                            INVInfo.ParamInfo(ListIndex).UserDisp = TrimString(value)
                                        End If
                                    End If
                                ElseIf (code.Equals("DefCondition")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' DefCondition lines accumulate in the same way as
                                        ' DecimalPlaces, counted by DefIndex.
                                        If (DefIndex = 0) Then
                                            ReDim INVInfo.ParamInfo(ListIndex).DefCondition(0 To DefIndex)
                                            ReDim INVInfo.ParamInfo(ListIndex).DefConditionPart(0 To DefIndex)
                                        Else
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).DefCondition(0 To DefIndex)
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).DefConditionPart(0 To DefIndex)
                                        End If
                                        INVInfo.ParamInfo(ListIndex).DefCondition(DefIndex) = TrimString(value)
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).DefConditionPart(DefIndex).parts)
                                        DefIndex = DefIndex + 1
                                    End If
                                ElseIf (code.Equals("Unit")) Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' The first Unit line of a block also sets the plain Unit
                                        ' string. Every Unit line, including the first, is added
                                        ' to UnitCondition and UnitConditionPart, so two Unit
                                        ' lines give Unit equal to the first text plus two
                                        ' conditions.
                                        If (UnitIndex = 0) Then
                                            INVInfo.ParamInfo(ListIndex).Unit = TrimString(value)
                                            ReDim INVInfo.ParamInfo(ListIndex).UnitCondition(0 To UnitIndex)
                                            ReDim INVInfo.ParamInfo(ListIndex).UnitConditionPart(0 To UnitIndex)
                                        Else
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).UnitCondition(0 To UnitIndex)
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).UnitConditionPart(0 To UnitIndex)
                                        End If
                                        INVInfo.ParamInfo(ListIndex).UnitCondition(UnitIndex) = TrimString(value)
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).UnitConditionPart(UnitIndex).parts)
                                        UnitIndex = UnitIndex + 1
                                    End If
                                ElseIf code.Equals("RelationID") Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' RelationID is a plain list filled by GetValueToList.
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).RelationID)
                                    End If

                                ElseIf code.Equals("UserCondition") Then
                                    ' UserCondition lines accumulate in the same way as
                                    ' DecimalPlaces, counted by UserCondIndex.
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        If (UserCondIndex = 0) Then
                                            ReDim INVInfo.ParamInfo(ListIndex).UserCondition(0 To UserCondIndex)
                                            ReDim INVInfo.ParamInfo(ListIndex).UserConditionPart(0 To UserCondIndex)
                                        Else
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).UserCondition(0 To UserCondIndex)
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).UserConditionPart(0 To UserCondIndex)
                                        End If
                                        INVInfo.ParamInfo(ListIndex).UserCondition(UserCondIndex) = TrimString(value)
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).UserConditionPart(UserCondIndex).parts)
                                        UserCondIndex = UserCondIndex + 1
                                    End If

                                ElseIf code.Equals("MinCondition") Then
                                    ' MinCondition lines accumulate in the same way, counted by
                                    ' MinCondIndex.
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        If (MinCondIndex = 0) Then
                                            ReDim INVInfo.ParamInfo(ListIndex).MinCondition(0 To MinCondIndex)
                                            ReDim INVInfo.ParamInfo(ListIndex).MinConditionPart(0 To MinCondIndex)
                                        Else
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).MinCondition(0 To MinCondIndex)
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).MinConditionPart(0 To MinCondIndex)
                                        End If
                                        INVInfo.ParamInfo(ListIndex).MinCondition(MinCondIndex) = TrimString(value)
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).MinConditionPart(MinCondIndex).parts)
                                        MinCondIndex = MinCondIndex + 1
                                    End If
                                ElseIf code.Equals("MaxCondition") Then
                                    ' MaxCondition lines accumulate in the same way, counted by
                                    ' MaxCondIndex.
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        If (MaxCondIndex = 0) Then
                                            ReDim INVInfo.ParamInfo(ListIndex).MaxCondition(0 To MaxCondIndex)
                                            ReDim INVInfo.ParamInfo(ListIndex).MaxConditionPart(0 To MaxCondIndex)
                                        Else
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).MaxCondition(0 To MaxCondIndex)
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).MaxConditionPart(0 To MaxCondIndex)
                                        End If
                                        INVInfo.ParamInfo(ListIndex).MaxCondition(MaxCondIndex) = TrimString(value)
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).MaxConditionPart(MaxCondIndex).parts)
                                        MaxCondIndex = MaxCondIndex + 1
                                    End If
                                ElseIf code.Equals("VisibleCondition") Then
                                    ' VisibleCondition lines accumulate in the same way, counted
                                    ' by VisibleCondIndex.
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        If (VisibleCondIndex = 0) Then
                                            ReDim INVInfo.ParamInfo(ListIndex).VisibleCondition(0 To VisibleCondIndex)
                                            ReDim INVInfo.ParamInfo(ListIndex).VisibleConditionPart(0 To VisibleCondIndex)
                                        Else
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).VisibleCondition(0 To VisibleCondIndex)
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).VisibleConditionPart(0 To VisibleCondIndex)
                                        End If
                                        INVInfo.ParamInfo(ListIndex).VisibleCondition(VisibleCondIndex) = TrimString(value)
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).VisibleConditionPart(VisibleCondIndex).parts)
                                        VisibleCondIndex = VisibleCondIndex + 1
                                    End If
                                ElseIf code.Equals("PermissionValue") Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' An empty value leaves PermissionValue as it was.
                                        ' Otherwise the array is recreated with one Double per
                                        ' comma field, so "0,1,3" gives {0, 1, 3}. Any field
                                        ' Double.Parse cannot read fails the whole load.
                                        If (Not String.IsNullOrEmpty(value)) Then
                                            Dim retData() As String = value.Split(CChar(","))
                                            ReDim INVInfo.ParamInfo(ListIndex).PermissionValue(0 To retData.Length - 1)
                                            For i = 0 To retData.Length - 1
                                                INVInfo.ParamInfo(ListIndex).PermissionValue(i) = Double.Parse(retData(i), CultureInfo.InvariantCulture)
                                            Next
                                        End If
                                    End If
                                ElseIf code.Equals("LockTarget") Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' LockTarget, LockTargetMulti and SFTFlag are plain lists
                                        ' filled by GetValueToList.
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).LockTarget)
                                    End If

                                ElseIf code.Equals("LockTargetMulti") Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).LockTargetMulti)
                                    End If

                                ElseIf code.Equals("SFTFlag") Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).SFTFlag)
                                    End If

                                ElseIf code.Equals("MonitorFlag") Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' MonitorFlag is converted with CBool after trimming.
                                        INVInfo.ParamInfo(ListIndex).MonitorFlag = CBool(TrimString(value))
                                    End If
                                ElseIf code.Equals("MonitorCondition") Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then
                                        ' MonitorCondition lines accumulate in the same way as
                                        ' DecimalPlaces, counted by MonitorCondIndex.
                                        If (MonitorCondIndex = 0) Then
                                            ReDim INVInfo.ParamInfo(ListIndex).MonitorCondition(0 To MonitorCondIndex)
                                            ReDim INVInfo.ParamInfo(ListIndex).MonitorConditionPart(0 To MonitorCondIndex)
                                        Else
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).MonitorCondition(0 To MonitorCondIndex)
                                            ReDim Preserve INVInfo.ParamInfo(ListIndex).MonitorConditionPart(0 To MonitorCondIndex)
                                        End If
                                        INVInfo.ParamInfo(ListIndex).MonitorCondition(MonitorCondIndex) = TrimString(value)
                                        GetValueToList(value, INVInfo.ParamInfo(ListIndex).MonitorConditionPart(MonitorCondIndex).parts)
                                        MonitorCondIndex = MonitorCondIndex + 1
                                    End If
                                ElseIf code.Equals("EditValueConvertion") Then
                                    ' The conversion texts are stored trimmed, with no check of
                                    ' their content here.
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then INVInfo.ParamInfo(ListIndex).EditValueConvertion = TrimString(value)
                                ElseIf code.Equals("InvValueConvertion") Then
                                    If (0 <= ListIndex And ListIndex < INVInfo.ParamInfo.Length) Then INVInfo.ParamInfo(ListIndex).InvValueConvertion = TrimString(value)
                                End If
                            End If
                        End If
                    End If
                End If
            End While
            ' The result is set before the stream is closed and MakeDictionary runs. If either of
            ' them raises an error, ErrorHandler still turns the result into False.
            UpRead = True
            ' The stream is closed before MakeDictionary is called, so the file is released first.
            sr.Close()

            '辞書の作成
            Call MakeDictionary()

        Else
            ' A missing file is not treated as an error. INVInfo is left unchanged and True is
            ' returned, so a caller cannot tell it apart from a successful read by the result
            ' alone.
            UpRead = True
        End If

        ' Leaves before the handler label, so a successful run is not turned into False.
        Exit Function


ErrorHandler:
        ' sr is still Nothing when the error comes before the file is opened. If the error comes
        ' from MakeDictionary, the already closed stream is closed again here.
        If Not (sr Is Nothing) Then
            sr.Close()
        End If
        ' Returns False without rethrowing or reporting the error, so the caller gets no detail
        ' about which line failed.
        UpRead = False
    End Function

#End Region

End Class
