' Loads a trace configuration INI file for one device and checks that it is complete. Read builds
' the file path from the install path and the parent's file prefix, opens a TraceIniFile and
' passes each section's keys to the matching Load method. The Load methods parse each key's
' comma-separated text into Key_ objects and store them in Section_ objects. IsValid then runs
' each section's own IsValid plus cross-section rules. Parse or validation failures are shown in a
' message box, written to the trace log and raised through the DTM events, and Read returns False.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Globalization
Imports Draviria.Inverter.Trace.TraceIniFile
Imports Draviria.DtmCustomInterface.Tools

Namespace Trace

    ''' <summary>
    ''' Trace情報保持クラス
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    <ComVisible(False)> _
    Public Class InvTraceInfoClass

#Region "メンバー定数(パラメータに規定されている文字列等)"

        ''' <summary>トレースモード：単発トレース</summary>
        ''' <remarks>「単発トレース」時に割り当てられた値</remarks>
        Public Const TRACEMODE_SINGLE As Integer = 0
        ''' <summary>トレースモード：反転トレース</summary>
        ''' <remarks>「反転トレース」時に割り当てられた値</remarks>
        Public Const TRACEMODE_AUTO As Integer = 1
        ''' <summary>トレースモード：ローリングトレース</summary>
        ''' <remarks>「ローリングトレース」時に割り当てられた値</remarks>
        Public Const TRACEMODE_ROLL As Integer = 2

        ''' <summary>SourceType: Aパラメーター</summary>
        ''' <remarks>アナログ・デジタルトレース選択で「Aパラメータ」選択時にパラメータファイルに記述される値</remarks>
        Public Const SOURCETYPE_A_PARAMETER As Integer = 0
        ''' <summary>SourceType: RAM アクセス</summary>
        ''' <remarks>アナログトレース選択で「RAM アクセス」選択時にパラメータファイルに記述される値</remarks>
        Public Const SOURCETYPE_A_RAM As Integer = 1

        ''' <summary>Type: BYTE(1バイト符号なし整数)</summary>
        ''' <remarks>Type欄に記述される文字列</remarks>
        Public Const TYPE_BYTE As String = "BYTE"
        ''' <summary>Type: WORD(2バイト符号なし整数)</summary>
        ''' <remarks>Type欄に記述される文字列</remarks>
        Public Const TYPE_WORD As String = "WORD"
        ''' <summary>Type: DWORD(4バイト符号なし整数)</summary>
        ''' <remarks>Type欄に記述される文字列</remarks>
        Public Const TYPE_DWORD As String = "DWORD"
        ''' <summary>Type: CHAR(1バイト符号あり整数)</summary>
        ''' <remarks>Type欄に記述される文字列</remarks>
        Public Const TYPE_CHAR As String = "CHAR"
        ''' <summary>Type: SHORT(2バイト符号あり整数)</summary>
        ''' <remarks>Type欄に記述される文字列</remarks>
        Public Const TYPE_SHORT As String = "SHORT"
        ''' <summary>Type: LONG(4バイト符号あり整数)</summary>
        ''' <remarks>Type欄に記述される文字列</remarks>
        Public Const TYPE_LONG As String = "LONG"

        ''' <summary>Endian: ビッグエンディアン</summary>
        ''' <remarks>Endian欄に記述される文字列</remarks>
        Public Const ENDIAN_BIG As String = "B"
        ''' <summary>Endian: リトルエンディアン</summary>
        ''' <remarks>Endian欄に記述される文字列</remarks>
        Public Const ENDIAN_LITTLE As String = "L"

#End Region

#Region "Private定数"

        ''' <summary>
        ''' Separator placed between the file-name suffix and the exception message in the
        ''' read-error trace text.
        ''' </summary>
        Private Const SPACE As String = " "

        ''' <summary>
        ''' Path relative to SharedResource.installPath. Read appends it directly, so installPath is
        ''' expected to end with a path separator.
        ''' </summary>
        Private Const TRACEFILE_PATH As String = "Data\Trace\"
        ''' <summary>
        ''' Suffix appended to the parent's file prefix. For example, prefix "ABC" gives
        ''' "&lt;installPath&gt;Data\Trace\ABC_TraceConfig.ini".
        ''' </summary>
        Private Const TRACEFILE_NAME As String = "_TraceConfig.ini"

#End Region

#Region "Private部分クラス"

        ''' <summary>
        ''' Section names that Read's Select Case compares against
        ''' TraceIniFile.IniSection.sectionName. A section whose name matches none of them is
        ''' skipped silently.
        ''' </summary>
        Private Class Section
            Friend Const General As String = "GENERAL"
            Friend Const ChAnalogCommon As String = "CH_ANALOG_COMMON"
            Friend Const ChAnalogUnit As String = "CH_ANALOG_UNIT"
            ''' <summary>
            ''' The constant is named ChDigitalCommon, but its text is "CH_DIGITAL_UNIT", and Read
            ''' sends that section to LoadChDigitalUnit.
            ''' </summary>
            Friend Const ChDigitalCommon As String = "CH_DIGITAL_UNIT"
            Friend Const TriggerUnit As String = "TRIGGER_UNIT"
            Friend Const TriggerConv As String = "TRIGGER_CONV"
            Friend Const SamplingData As String = "SAMPLING_DATA"
        End Class

#End Region

#Region "部分クラス SECTION定義"

        ''' <summary>
        ''' Holds the keys of the single GENERAL section. LoadGeneral fills it, and both its own
        ''' IsValid and the outer IsValid read it. The outer IsValid also uses RegName_TraceCountA
        ''' and RegName_TraceCountD to decide whether every analog or digital unit must carry its
        ''' channel-enable register.
        ''' </summary>
        <ComVisible(False)> _
        Public Class Section_General
            ' キー名と値,ビットマスク
            Public Size_TraceBuff As Key_Size
            ''' <summary>
            ''' Register names are kept exactly as written after the "=". Key_Regname does no
            ''' trimming or splitting.
            ''' </summary>
            Public RegName_TraceEnable As Key_Regname
            Public RegName_TraceStart As Key_Regname
            Public RegName_TraceMode As Key_Regname
            Public RegName_TraceCycle As Key_Regname
            Public RegName_DebugMode As Key_Regname
            Public RegName_TraceCountA As Key_Regname
            Public RegName_TraceCountD As Key_Regname
            ''' <summary>
            ''' Optional key. If it is given, IsValid requires a non-empty register part before the
            ''' first comma.
            ''' </summary>
            Public RegName_Extra As Key_RegnameDispname

            Public Value_TraceEnable As Key_ValueBitmask
            Public Value_TraceDisable As Key_ValueBitmask
            Public Value_TraceStart As Key_ValueBitmask
            Public Value_TraceStop As Key_ValueBitmask
            ''' <summary>
            ''' Keyed by the third field (type) of each Value_TraceMode line, not by its value. This
            ''' lets several Value_TraceMode lines coexist as long as their type fields differ.
            ''' </summary>
            Public Value_TraceMode As Dictionary(Of Double, Key_ValueBitmaskType)
            Public Value_DebugMode_OFF As Key_ValueBitmask
            ''' <summary>
            ''' Keyed by the value field of each Value_DebugMode_ON line. Value_DebugMode_OFF is a
            ''' single entry.
            ''' </summary>
            Public Value_DebugMode_ON As Dictionary(Of Double, Key_ValueBitmask)

            ''' <summary>
            ''' Keyed by the id field of each Value_TraceCycle line.
            ''' </summary>
            Public Value_TraceCycle As Dictionary(Of Double, Key_IdValue)
            Public Scale_TraceCycle As Key_NumeratorDenominator

            Public Calc_PackSize As Key_Formula

            ''' <summary>
            ''' Every key starts as Nothing. IsValid treats Nothing as "key absent", so a missing
            ''' required key is detected only by that check.
            ''' </summary>
            Public Sub New()
                Size_TraceBuff = Nothing
                RegName_TraceEnable = Nothing
                RegName_TraceStart = Nothing
                RegName_TraceMode = Nothing
                RegName_TraceCycle = Nothing
                RegName_DebugMode = Nothing
                RegName_TraceCountA = Nothing
                RegName_TraceCountD = Nothing
                RegName_Extra = Nothing
                Value_TraceEnable = Nothing
                Value_TraceDisable = Nothing
                Value_TraceStart = Nothing
                Value_TraceStop = Nothing
                Value_TraceMode = Nothing
                Value_DebugMode_OFF = Nothing
                Value_DebugMode_ON = Nothing
                Value_TraceCycle = Nothing
                Scale_TraceCycle = Nothing
                Calc_PackSize = Nothing
            End Sub

            ''' <summary>
            ''' Returns False on the first required key that is still Nothing. Value_TraceEnable,
            ''' Value_TraceDisable, DebugMode, TraceCount and TraceCycle values are optional here.
            ''' </summary>
            Public Function IsValid() As Boolean
                ' 必須キーの存在チェック
                If Size_TraceBuff Is Nothing Then
                    Return False
                End If
                If RegName_TraceEnable Is Nothing Then
                    Return False
                End If
                If RegName_TraceStart Is Nothing Then
                    Return False
                End If
                If RegName_TraceMode Is Nothing Then
                    Return False
                End If
                If RegName_TraceCycle Is Nothing Then
                    Return False
                End If

                ' RegName_Extra is optional, but an entry with an empty register part, such as
                ' ",Label", is rejected.
                If RegName_Extra IsNot Nothing AndAlso String.IsNullOrEmpty(RegName_Extra.regname) Then
                    Return False
                End If

                ' Both sides of And are evaluated, and the check fails only when both start and
                ' stop are absent. Either one alone satisfies it.
                If Value_TraceStart Is Nothing And Value_TraceStop Is Nothing Then
                    Return False
                End If
                ' The dictionary is created lazily in LoadGeneral, so Nothing means no
                ' Value_TraceMode line was present at all.
                If Value_TraceMode Is Nothing Then
                    Return False
                End If
                ' Calc_PackSize is required. Its formula text has already had its outer quotes
                ' removed by Key_Formula.
                If Calc_PackSize Is Nothing Then
                    Return False
                End If

                Return True
            End Function

        End Class

        ''' <summary>
        ''' Holds the CH_ANALOG_COMMON section. Its three dictionaries stay Nothing until their
        ''' first key line is parsed, so any of them may be absent.
        ''' </summary>
        <ComVisible(False)> _
        Public Class Section_ChAnalogCommon
            ' キー名と値,ビットマスク
            Public Value_SourceA As Dictionary(Of Double, Key_RegnameValue)
            ''' <summary>
            ''' Keyed by the register name parsed from each Calc_SourceA line. Two lines with the
            ''' same register make Dictionary.Add throw during loading.
            ''' </summary>
            Public Calc_SourceA As Dictionary(Of String, Key_RegnameFormula)
            ''' <summary>
            ''' Keyed by register name, like Calc_SourceA.
            ''' </summary>
            Public Type_SourceA As Dictionary(Of String, Key_RegnameType)

            Public Sub New()
                Value_SourceA = Nothing
                Calc_SourceA = Nothing
                Type_SourceA = Nothing
            End Sub

            ''' <summary>
            ''' All three tables are optional. When a table exists, every entry must name a
            ''' register, and Type_SourceA entries must use one of the six TYPE_ strings.
            ''' </summary>
            Public Function IsValid() As Boolean
                If Value_SourceA IsNot Nothing Then
                    For Each dic As KeyValuePair(Of Double, Key_RegnameValue) In Value_SourceA
                        If String.IsNullOrEmpty(dic.Value.regname) Then
                            Return False
                        End If
                    Next
                End If

                If Calc_SourceA IsNot Nothing Then
                    For Each dic As KeyValuePair(Of String, Key_RegnameFormula) In Calc_SourceA
                        If String.IsNullOrEmpty(dic.Value.regname) Then
                            Return False
                        End If
                    Next
                End If

                If Type_SourceA IsNot Nothing Then
                    For Each dic As KeyValuePair(Of String, Key_RegnameType) In Type_SourceA
                        If String.IsNullOrEmpty(dic.Value.regname) Then
                            Return False
                        End If
                        ' The type is matched exactly against the TYPE_ constants, with no
                        ' trimming. "WORD" passes, while "word" or "WORD " returns False.
                        Select Case dic.Value.type
                            Case TYPE_BYTE, TYPE_CHAR, TYPE_WORD, TYPE_SHORT, TYPE_DWORD, TYPE_LONG
                                ' Nothing to do's
                            Case Else
                                Return False
                        End Select
                    Next
                End If

                Return True
            End Function

        End Class

        ''' <summary>
        ''' One instance is created per analog-unit section, so mSectChAnalogUnit holds one entry
        ''' for each such section in the order Read enumerates them.
        ''' </summary>
        <ComVisible(False)> _
        Public Class Section_ChAnalogUnit
            ' キー名と値,ビットマスク
            Public RegName_CH_EnableA As Key_Regname
            Public RegName_SourceA As Key_Regname
            Public RegName_SourceTypeA As Key_Regname
            Public RegName_RamAddrH As Key_Regname
            Public RegName_RamAddrL As Key_Regname
            Public RegName_RamType As Key_Regname
            ''' <summary>
            ''' Created empty here, so CheckRamAddr sees an empty list rather than Nothing when no
            ''' Range_RamAddr lines exist.
            ''' </summary>
            Public Range_RamAddr As List(Of Key_MinMax)

            Public Value_CH_EnableA As Key_ValueBitmask
            Public Value_CH_DisableA As Key_ValueBitmask
            ''' <summary>
            ''' Keyed by the type field of each line. IsValid allows at most two entries.
            ''' </summary>
            Public Value_SourceTypeA As Dictionary(Of Double, Key_ValueBitmaskType)
            ''' <summary>
            ''' Keyed by the value field of each Value_RamType line.
            ''' </summary>
            Public Value_RamType As Dictionary(Of Double, Key_ValueBitmaskStypeEndian)
            Public Value_RamDefaultType As Key_StypeEndian

            Public Sub New()
                RegName_CH_EnableA = Nothing
                RegName_SourceA = Nothing
                RegName_SourceTypeA = Nothing
                RegName_RamAddrH = Nothing
                RegName_RamAddrL = Nothing
                RegName_RamType = Nothing
                Range_RamAddr = New List(Of Key_MinMax)

                Value_CH_EnableA = Nothing
                Value_CH_DisableA = Nothing
                Value_SourceTypeA = New Dictionary(Of Double, Key_ValueBitmaskType)
                Value_RamType = New Dictionary(Of Double, Key_ValueBitmaskStypeEndian)
                Value_RamDefaultType = Nothing
            End Sub

            ''' <summary>
            ''' RegName_SourceA is the only key that must be present. RegName_CH_EnableA is optional
            ''' here, but the outer IsValid may require it depending on GENERAL's
            ''' RegName_TraceCountA.
            ''' </summary>
            Public Function IsValid() As Boolean
                ' 必須キーの存在チェック
                If RegName_CH_EnableA IsNot Nothing AndAlso String.IsNullOrEmpty(RegName_CH_EnableA.regname) Then
                    Return False
                End If
                If RegName_SourceA Is Nothing Then
                    Return False
                End If
                If String.IsNullOrEmpty(RegName_SourceA.regname) Then
                    Return False
                End If
                If Value_SourceTypeA IsNot Nothing Then
                    ' More than two source-type lines with different type fields make the unit
                    ' invalid.
                    If Value_SourceTypeA.Count > 2 Then
                        Return False
                    End If
                End If

                ' RAM情報の必須項目チェック
                If RegName_RamType IsNot Nothing Then
                    If Value_RamType.Count = 0 Then
                        Return False
                    End If
                    If Value_RamType IsNot Nothing AndAlso Value_RamType.Count > 0 Then
                        For Each dic As KeyValuePair(Of Double, Key_ValueBitmaskStypeEndian) In Value_RamType
                            If String.IsNullOrEmpty(dic.Value.type) Then
                                Return False
                            End If
                            If String.IsNullOrEmpty(dic.Value.endian) Then
                                Return False
                            End If
                        Next
                    End If

                End If
                ' The default RAM type is optional, but if it is present both of its fields must
                ' be non-empty.
                If Value_RamDefaultType IsNot Nothing Then
                    If String.IsNullOrEmpty(Value_RamDefaultType.type) Then
                        Return False
                    End If
                    If String.IsNullOrEmpty(Value_RamDefaultType.endian) Then
                        Return False
                    End If
                End If

                Return True
            End Function

            ''' <summary>
            ''' Returns True if value lies inside any Range_RamAddr entry, with both bounds
            ''' inclusive. For example, with ranges "$1000,$1FFF" and "$3000,$30FF", value 5000
            ''' (0x1388) is inside the first range, so the result is True, while 0x2000 returns
            ''' False. An empty list returns False.
            ''' </summary>
            Public Function CheckRamAddr(ByVal value As Double) As Boolean
                If Range_RamAddr Is Nothing And Range_RamAddr.Count <= 0 Then
                    Return False
                End If
                For Each chk As Key_MinMax In Range_RamAddr
                    If chk.CheckValue(value) = True Then
                        Return True
                    End If
                Next
                Return False
            End Function

        End Class

        ''' <summary>
        ''' Holds one digital-unit section. Every key is optional, but a register key that is
        ''' present must not be empty.
        ''' </summary>
        <ComVisible(False)> _
        Public Class Section_ChDigitalUnit
            ' キー名と値,ビットマスク
            Public RegName_CH_EnableD As Key_Regname
            Public RegName_SourceD_Input As Key_Regname
            Public RegName_SourceD_Output As Key_Regname
            Public RegName_DIO As Key_Regname

            Public Value_CH_EnableD As Key_ValueBitmask
            Public Value_CH_DisableD As Key_ValueBitmask
            Public Value_DIO_Input As Key_ValueBitmask
            Public Value_DIO_Output As Key_ValueBitmask

            Public Sub New()
                RegName_CH_EnableD = Nothing
                RegName_SourceD_Input = Nothing
                RegName_SourceD_Output = Nothing
                RegName_DIO = Nothing

                Value_CH_EnableD = Nothing
                Value_CH_DisableD = Nothing
                Value_DIO_Input = Nothing
                Value_DIO_Output = Nothing
            End Sub

            ''' <summary>
            ''' Only emptiness of register names is checked. The value/bitmask keys and RegName_DIO
            ''' are not validated.
            ''' </summary>
            Public Function IsValid() As Boolean
                If RegName_CH_EnableD IsNot Nothing AndAlso String.IsNullOrEmpty(RegName_CH_EnableD.regname) Then
                    Return False
                End If
                If RegName_SourceD_Input IsNot Nothing AndAlso String.IsNullOrEmpty(RegName_SourceD_Input.regname) Then
                    Return False
                End If
                If RegName_SourceD_Output IsNot Nothing AndAlso String.IsNullOrEmpty(RegName_SourceD_Output.regname) Then
                    Return False
                End If

                Return True
            End Function
        End Class

        ''' <summary>
        ''' One instance per TRIGGER_UNIT section. RegName_TriggerSelect is the only required key.
        ''' </summary>
        <ComVisible(False)> _
        Public Class Section_TriggerUnit
            ' キー名と値,ビットマスク
            Public RegName_TriggerSelect As Key_Regname
            Public RegName_TriggerLevel As Key_Regname
            Public RegName_TriggerActionA As Key_Regname
            Public RegName_TriggerActionD As Key_Regname

            ''' <summary>
            ''' Keyed by the value field (first field) of each Item_TriggerSelect line.
            ''' </summary>
            Public Item_TriggerSelect As Dictionary(Of Double, Key_ValueBitmaskType)

            Public Sub New()
                RegName_TriggerSelect = Nothing
                RegName_TriggerLevel = Nothing
                RegName_TriggerActionA = Nothing
                RegName_TriggerActionD = Nothing

                Item_TriggerSelect = Nothing
            End Sub

            Public Function IsValid() As Boolean
                ' 必須キーの存在チェック
                If RegName_TriggerSelect Is Nothing Then
                    Return False
                End If
                Return True
            End Function

        End Class

        ''' <summary>
        ''' Holds the single TRIGGER_CONV section. The condition and pre-trigger registers are both
        ''' required.
        ''' </summary>
        <ComVisible(False)> _
        Public Class Section_TriggerConv
            ' キー名と値,ビットマスク
            Public RegName_TriggerCondition As Key_Regname
            Public RegName_PreTrigger As Key_Regname
            ''' <summary>
            ''' Created empty in the constructor and keyed by register name, so two RegName_Extra
            ''' lines with the same register make Dictionary.Add throw during loading.
            ''' </summary>
            Public RegName_Extra As Dictionary(Of String, Key_RegnameDispname)

            Public Sub New()
                RegName_TriggerCondition = Nothing
                RegName_PreTrigger = Nothing
                RegName_Extra = New Dictionary(Of String, Key_RegnameDispname)
            End Sub

            ''' <summary>
            ''' Each extra entry must have a non-empty register part. Display names are not checked.
            ''' </summary>
            Public Function IsValid() As Boolean
                If RegName_TriggerCondition Is Nothing Then
                    Return False
                End If
                If RegName_PreTrigger Is Nothing Then
                    Return False
                End If

                For Each dic As KeyValuePair(Of String, Key_RegnameDispname) In RegName_Extra
                    If String.IsNullOrEmpty(dic.Value.regname) Then
                        Return False
                    End If
                Next

                Return True
            End Function

        End Class

        ''' <summary>
        ''' Keeps the SAMPLING_DATA items in the order their keys were enumerated. The list mixes
        ''' Key_Item_DataA, Key_Item_DataD and Key_Item_Dummy objects, so consumers must test each
        ''' element's type.
        ''' </summary>
        <ComVisible(False)> _
        Public Class Section_SamplingData
            ' キー名と値,ビットマスク
            Public itemList As List(Of Object)

            Public Sub New()
                itemList = New List(Of Object)
            End Sub

            ''' <summary>
            ''' Each item type has its own rule: analog items need endian and opt, digital items
            ''' need opt, and dummy items need a size of at least 1. Objects of any other type pass
            ''' without checks.
            ''' </summary>
            Public Function IsValid() As Boolean
                For Each obj As Object In itemList
                    If TypeOf (obj) Is Key_Item_DataA Then
                        Dim dataA As Key_Item_DataA = obj
                        ' Or evaluates both tests, and a missing field in either position rejects
                        ' the item. For example, "0,2,L" leaves opt empty and fails.
                        If String.IsNullOrEmpty(dataA.endian) Or String.IsNullOrEmpty(dataA.opt) Then
                            Return False
                        End If
                    ElseIf TypeOf (obj) Is Key_Item_DataD Then
                        Dim dataD As Key_Item_DataD = obj
                        If String.IsNullOrEmpty(dataD.opt) Then
                            Return False
                        End If
                    ElseIf TypeOf (obj) Is Key_Item_Dummy Then
                        Dim dummy As Key_Item_Dummy = obj
                        If dummy.size < 1 Then
                            Return False
                        End If
                    End If
                Next
                Return True
            End Function
        End Class

#End Region

#Region "部分クラス KEY定義"

        ''' <summary>
        ''' The buffer size parsed by LoadGeneral with the invariant culture, so "4096" or "4096.0"
        ''' is accepted regardless of the user's locale.
        ''' </summary>
        Public Class Key_Size
            Public size As Double = 0
            Public Sub New(ByVal value As Double)
                size = value
            End Sub
        End Class

        ''' <summary>
        ''' Stores the key text unchanged, including any spaces or quotes.
        ''' </summary>
        Public Class Key_Regname
            Public regname As String = String.Empty
            Public Sub New(ByVal text As String)
                regname = text
            End Sub
        End Class

        ''' <summary>
        ''' Parses "register,display". For example, "TRG_X,Extra" gives regname "TRG_X" and dispname
        ''' "Extra". Fields after the second are ignored, and text without a comma leaves dispname
        ''' empty.
        ''' </summary>
        Public Class Key_RegnameDispname
            Public regname As String = String.Empty
            Public dispname As String = String.Empty
            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    regname = values(0)
                End If
                If values.Length > 1 Then
                    dispname = values(1)
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Parses "register,formula", where the formula may itself contain commas and may be
        ''' quoted.
        ''' </summary>
        Public Class Key_RegnameFormula
            Public regname As String = String.Empty
            Public formula As String = String.Empty
            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                Dim tmp As String = String.Empty
                ' No comma in the text: the whole text becomes the register name, with every
                ' leading and trailing double quote removed.
                If values.Length < 2 Then
                    If values.Length > 0 Then
                        regname = values(0)
                        tmp = regname.TrimStart(New Char() {ControlChars.Quote})
                        regname = tmp.TrimEnd(New Char() {ControlChars.Quote})
                    End If
                    If values.Length > 1 Then
                        ' 値の前後に…
                        If values(1)(0) = """" And values(1)(values(1).Length - 1) = """" Then
                            ' ◎前後を取り除く
                            values(1) = values(1).Substring(1, values(1).Length - 2)
                        End If
                        values(1).Replace("""""", """")
                        formula = values(1)
                        tmp = formula.TrimStart(New Char() {ControlChars.Quote})
                        formula = tmp.TrimEnd(New Char() {ControlChars.Quote})
                    End If
                Else     '  値内に"," があるケース
                    ' The text contains at least one comma, so it is split only at the first one
                    ' and later commas stay in the formula. For example, R1,"max(a,b)" gives
                    ' regname "R1" and formula "max(a,b)". Both parts are trimmed of whitespace
                    ' first and then of surrounding quotes.
                    Dim idx As Integer = text.IndexOf(",")
                    regname = text.Substring(0, idx).Trim
                    tmp = regname.TrimStart(New Char() {ControlChars.Quote})
                    regname = tmp.TrimEnd(New Char() {ControlChars.Quote})
                    formula = text.Substring(idx + 1, text.Length - idx - 1).Trim
                    tmp = formula.TrimStart(New Char() {ControlChars.Quote})
                    formula = tmp.TrimEnd(New Char() {ControlChars.Quote})
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Parses "register,type" without trimming. Section_ChAnalogCommon.IsValid later requires
        ''' type to equal one of the TYPE_ constants.
        ''' </summary>
        Public Class Key_RegnameType
            Public regname As String = String.Empty
            Public type As String = String.Empty
            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    regname = values(0)
                End If
                If values.Length > 1 Then
                    type = values(1)
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Parses "register,value". The value is hexadecimal when prefixed with "$" and decimal
        ''' otherwise; "ADC,$1F" gives value 31. Non-numeric or negative text makes Convert.ToUInt64
        ''' throw, and Read's catch reports that as a read error.
        ''' </summary>
        Public Class Key_RegnameValue
            Public regname As String = String.Empty
            Public value As Double = 0
            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    regname = values(0)
                End If
                If values.Length > 1 Then
                    If values(1).StartsWith("$") Then
                        ' The "$" is removed and the rest is parsed in base 16. The UInt64 result
                        ' is widened to Double, which is also the dictionary key type used by
                        ' LoadChAnalogCommon.
                        value = Convert.ToUInt64(values(1).Substring(1), 16)
                    Else
                        value = Convert.ToUInt64(values(1))
                    End If
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Parses "value,bitmask", where each field is hexadecimal with a "$" prefix or decimal
        ''' otherwise. A missing bitmask stays 0.
        ''' </summary>
        Public Class Key_ValueBitmask
            Public value As Double = 0
            Public bitmask As UInt64 = 0
            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    If values(0).StartsWith("$") Then
                        value = Convert.ToUInt64(values(0).Substring(1), 16)
                    Else
                        value = Convert.ToUInt64(values(0))
                    End If
                End If
                If values.Length > 1 Then
                    If values(1).StartsWith("$") Then
                        bitmask = Convert.ToUInt64(values(1).Substring(1), 16)
                    Else
                        bitmask = Convert.ToUInt64(values(1))
                    End If
                End If
            End Sub
            Public Function CheckValue(ByVal chkValue As Double) As Boolean
                ' Masks the checked value and compares the result with value. With "$10,$F0"
                ' (value 16, bitmask 240), 0x1A gives 0x1A And 0xF0 = 0x10 and returns True, while
                ' 0x2A gives 0x20 and returns False. With bitmask 0, only value 0 can match. CLng
                ' rounds a fractional chkValue to the nearest integer first.
                Return CDbl(CLng(chkValue) And CLng(bitmask)).Equals(value)
            End Function
        End Class

        ''' <summary>
        ''' Like Key_ValueBitmask, with a third decimal field, type. LoadGeneral and
        ''' LoadChAnalogUnit key their dictionaries by type, while LoadTriggerUnit keys by value.
        ''' </summary>
        Public Class Key_ValueBitmaskType
            Public value As Double = 0
            Public bitmask As UInt64 = 0
            Public type As UInt64 = 0

            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    If values(0).StartsWith("$") Then
                        value = Convert.ToUInt64(values(0).Substring(1), 16)
                    Else
                        ' A value without "$" is read as an invariant-culture Double, so
                        ' fractional text such as "0.5" is accepted here, unlike in
                        ' Key_ValueBitmask.
                        value = Convert.ToDouble(values(0), CultureInfo.InvariantCulture)
                    End If
                End If
                If values.Length > 1 Then
                    If values(1).StartsWith("$") Then
                        bitmask = Convert.ToUInt64(values(1).Substring(1), 16)
                    Else
                        bitmask = Convert.ToUInt64(values(1))
                    End If
                End If
                If values.Length > 2 Then
                    ' The type field is decimal only. A "$" prefix here makes Convert.ToUInt64
                    ' throw a FormatException.
                    type = Convert.ToUInt64(values(2))
                End If
            End Sub

            ''' <summary>
            ''' Same masking comparison as Key_ValueBitmask.CheckValue.
            ''' </summary>
            Public Function CheckValue(ByVal chkValue As Double) As Boolean
                Return CDbl(CLng(chkValue) And CLng(bitmask)).Equals(value)
            End Function

        End Class

        ''' <summary>
        ''' Parses "value,bitmask,type,endian" for a RAM type choice. The value is decimal only,
        ''' read as an invariant-culture Double. The bitmask accepts "$" hex. The type and endian
        ''' strings are stored as written.
        ''' </summary>
        Public Class Key_ValueBitmaskStypeEndian
            Public value As Double = 0
            Public bitmask As UInt64 = 0
            Public type As String = String.Empty
            Public endian As String = String.Empty

            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    value = Convert.ToDouble(values(0), CultureInfo.InvariantCulture)
                End If
                If values.Length > 1 Then
                    If values(1).StartsWith("$") Then
                        bitmask = Convert.ToUInt64(values(1).Substring(1), 16)
                    Else
                        bitmask = Convert.ToUInt64(values(1))
                    End If
                End If
                If values.Length > 2 Then
                    type = values(2)
                End If
                If values.Length > 3 Then
                    endian = values(3)
                End If
            End Sub

            ''' <summary>
            ''' Returns a boxed zero of the .NET type matching the type string: Byte, SByte, UInt16,
            ''' Int16, UInt32, or Int32 for LONG. An unrecognised type returns Nothing. The result
            ''' can be used as a typed template for the RAM value.
            ''' </summary>
            Public Function TypeObj() As Object
                Dim ret As Object = Nothing

                Select Case Me.type
                    Case InvTraceInfoClass.TYPE_BYTE
                        Dim v As New Byte
                        ret = v
                        ret = CByte(0)
                    Case TYPE_CHAR
                        Dim v As New SByte
                        ret = v
                        ret = CSByte(0)
                    Case TYPE_WORD
                        Dim v As New UInt16
                        ret = v
                        ret = CUShort(0)
                    Case TYPE_SHORT
                        Dim v As New Int16
                        ret = v
                        ret = CShort(0)
                    Case TYPE_DWORD
                        Dim v As New UInt32
                        ret = v
                        ret = CUInt(0)
                    Case TYPE_LONG
                        Dim v As New Int32
                        ret = v
                        ret = 0
                    Case Else
                        ret = Nothing
                End Select

                Return ret
            End Function

            ''' <summary>
            ''' Byte width of the type: 1 for BYTE and CHAR, 2 for WORD and SHORT, 4 for DWORD and
            ''' LONG. LONG is therefore 4 bytes here, not the 8 of VB's Long. An unknown type
            ''' returns 0.
            ''' </summary>
            Public Function TypeSize() As Integer
                Dim ret As Integer = 0
                Select Case Me.type
                    Case TYPE_BYTE, TYPE_CHAR
                        ret = 1
                    Case TYPE_WORD, TYPE_SHORT
                        ret = 2
                    Case TYPE_DWORD, TYPE_LONG
                        ret = 4
                    Case Else
                        ret = 0
                End Select
                Return ret
            End Function

            ''' <summary>
            ''' True only for the signed types CHAR, SHORT and LONG. An unknown type reports
            ''' unsigned.
            ''' </summary>
            Public Function TypeSign() As Boolean
                Dim ret As Boolean = False
                Select Case Me.type
                    Case TYPE_BYTE, TYPE_WORD, TYPE_DWORD
                        ret = False
                    Case TYPE_CHAR, TYPE_SHORT, TYPE_LONG
                        ret = True
                    Case Else
                        ret = False
                End Select
                Return ret
            End Function
        End Class

        ''' <summary>
        ''' Stores a formula, removing one pair of enclosing double quotes and turning each doubled
        ''' quote into a single one. For example, "a""b" (with its outer quotes) becomes a"b. Empty
        ''' text makes Chars(0) throw, which Read reports as a read error.
        ''' </summary>
        Public Class Key_Formula
            Public formula As String = String.Empty
            Public Sub New(ByVal text As String)
                formula = text
                If formula.Chars(0) = """" And formula.Chars(formula.Length - 1) = """" Then
                    ' ◎前後を取り除く
                    formula = formula.Substring(1, formula.Length - 2)
                End If
                formula = formula.Replace("""""", """")
            End Sub
        End Class

        ''' <summary>
        ''' Parses "id,value" as two invariant-culture Doubles. LoadGeneral keys Value_TraceCycle by
        ''' id, so ids must be unique within the section.
        ''' </summary>
        Public Class Key_IdValue
            Public id As Double = 0
            Public value As Double = 0

            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    id = Convert.ToDouble(values(0), CultureInfo.InvariantCulture)
                End If
                If values.Length > 1 Then
                    value = Convert.ToDouble(values(1), CultureInfo.InvariantCulture)
                End If
            End Sub

        End Class

        ''' <summary>
        ''' Parses "numerator,denominator". The denominator defaults to 1, so "5" alone gives 5/1,
        ''' while "1,1000" gives 1/1000.
        ''' </summary>
        Public Class Key_NumeratorDenominator
            Public numerator As Double = 0
            Public denominator As Double = 1

            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    numerator = Convert.ToDouble(values(0), CultureInfo.InvariantCulture)
                End If
                If values.Length > 1 Then
                    denominator = Convert.ToDouble(values(1), CultureInfo.InvariantCulture)
                End If
            End Sub

        End Class

        ''' <summary>
        ''' An inclusive address range "min,max", with each bound hexadecimal after "$" or decimal.
        ''' A missing max stays 0, so "$100" alone matches nothing above 0.
        ''' </summary>
        Public Class Key_MinMax
            Public min As Double = 0
            Public max As Double = 0
            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    If values(0).StartsWith("$") Then
                        min = Convert.ToUInt64(values(0).Substring(1), 16)
                    Else
                        min = Convert.ToUInt64(values(0))
                    End If
                End If
                If values.Length > 1 Then
                    If values(1).StartsWith("$") Then
                        max = Convert.ToUInt64(values(1).Substring(1), 16)
                    Else
                        max = Convert.ToUInt64(values(1))
                    End If
                End If
            End Sub
            ''' <summary>
            ''' Inclusive on both ends. With "$1000,$1FFF", 4096 and 8191 pass and 8192 fails.
            ''' </summary>
            Public Function CheckValue(ByVal chkValue As Double) As Boolean
                If min <= chkValue And chkValue <= max Then
                    Return True
                End If
                Return False
            End Function
        End Class

        ''' <summary>
        ''' Parses "type,endian", for example "WORD,B". Section_ChAnalogUnit.IsValid requires both
        ''' fields to be non-empty when this key is present.
        ''' </summary>
        Public Class Key_StypeEndian
            Public type As String = String.Empty
            Public endian As String = String.Empty
            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    type = values(0)
                End If
                If values.Length > 1 Then
                    endian = values(1)
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Parses an analog sampling item "ch,size,endian,opt". For example, "3,2,L,S" gives
        ''' channel 3, size 2, endian "L", opt "S". Non-integer ch or size text makes
        ''' Convert.ToInt32 throw.
        ''' </summary>
        Public Class Key_Item_DataA
            Public ch As Integer = 0
            Public size As Integer = 0
            Public endian As String = String.Empty
            Public opt As String = String.Empty
            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    ch = Convert.ToInt32(values(0))
                End If
                If values.Length > 1 Then
                    size = Convert.ToInt32(values(1))
                End If
                If values.Length > 2 Then
                    endian = values(2)
                End If
                If values.Length > 3 Then
                    opt = values(3)
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Parses a digital sampling item "ch,opt". Section_SamplingData.IsValid requires opt.
        ''' </summary>
        Public Class Key_Item_DataD
            Public ch As Integer = 0
            Public opt As String = String.Empty
            Public Sub New(ByVal text As String)
                Dim values As String() = text.Split(New Char() {","})
                If values.Length > 0 Then
                    ch = Convert.ToInt32(values(0))
                End If
                If values.Length > 1 Then
                    opt = values(1)
                End If
            End Sub
        End Class
        ''' <summary>
        ''' A padding item that carries only a size. Section_SamplingData.IsValid rejects a size
        ''' below 1.
        ''' </summary>
        Public Class Key_Item_Dummy
            Public size As Integer = 0
            Public Sub New(ByVal text As String)
                ' The whole key text must be an integer. Commas or other extra fields make
                ' Convert.ToInt32 throw.
                size = Convert.ToInt32(text)
            End Sub

            Public Sub New(ByVal value As Double)
                ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
                size = CInt(value)
            End Sub
        End Class

#End Region

#Region "メンバー変数"

        ''' <summary>
        ''' The four single-instance sections stay Nothing until their section is loaded. IsValid
        ''' fails when any of them is still Nothing.
        ''' </summary>
        Private mSectGeneral As Section_General = Nothing
        Private mSectChAnalogCommon As Section_ChAnalogCommon = Nothing
        ''' <summary>
        ''' The three unit lists receive one entry per matching section and are created by
        ''' InitializeMember, so they are never Nothing after construction.
        ''' </summary>
        Private mSectChAnalogUnit As List(Of Section_ChAnalogUnit) = Nothing
        Private mSectChDigitalUnit As List(Of Section_ChDigitalUnit) = Nothing
        Private mSectTriggerUnit As List(Of Section_TriggerUnit) = Nothing
        Private mSectTriggerConv As Section_TriggerConv = Nothing
        Private mSectSamplingData As Section_SamplingData = Nothing
        ''' <summary>
        ''' The parent's FDT container, used only to send error messages. It stays Nothing when the
        ''' parameterless constructor is used.
        ''' </summary>
        Private mDtmEvents As Jigfdt.Fdt100.IDtmEvents

        ''' <summary>
        ''' Supplies SystemTag for the error messages sent through mDtmEvents.
        ''' </summary>
        Private mFdtInterfaceImpl As FdtInterfaceImpl = Nothing

        ''' <summary>
        ''' Prefix of the configuration file name, taken from the parent. When it is Nothing, Read
        ''' treats the device as having no trace file.
        ''' </summary>
        Private mFilePrefixName As String = String.Empty
        ''' <summary>
        ''' Set by Read to the full path it tried to open and appended to every error message, so it
        ''' stays empty if Read returns before building the path.
        ''' </summary>
        Private mFilePath As String = String.Empty

#End Region

#Region "Properties"

        ''' <summary>
        ''' Each setter replaces the whole section object. IsValid reads the backing fields
        ''' directly, so a replaced section is validated on the next call.
        ''' </summary>
        Public Property SectGeneral() As Section_General
            Get
                Return mSectGeneral
            End Get
            Set(ByVal value As Section_General)
                mSectGeneral = value
            End Set
        End Property

        Public Property SectChAnalogCommon() As Section_ChAnalogCommon
            Get
                Return mSectChAnalogCommon
            End Get
            Set(ByVal value As Section_ChAnalogCommon)
                mSectChAnalogCommon = value
            End Set
        End Property

        ''' <summary>
        ''' One entry per CH_ANALOG_UNIT section, in the order Read met them.
        ''' </summary>
        Public Property SectChAnalogUnit() As List(Of Section_ChAnalogUnit)
            Get
                Return mSectChAnalogUnit
            End Get
            Set(ByVal value As List(Of Section_ChAnalogUnit))
                mSectChAnalogUnit = value
            End Set
        End Property

        Public Property SectChDigitalUnit() As List(Of Section_ChDigitalUnit)
            Get
                Return mSectChDigitalUnit
            End Get
            Set(ByVal value As List(Of Section_ChDigitalUnit))
                mSectChDigitalUnit = value
            End Set
        End Property

        Public Property SectTriggerUnit() As List(Of Section_TriggerUnit)
            Get
                Return mSectTriggerUnit
            End Get
            Set(ByVal value As List(Of Section_TriggerUnit))
                mSectTriggerUnit = value
            End Set
        End Property

        Public Property SectTriggerConv() As Section_TriggerConv
            Get
                Return mSectTriggerConv
            End Get
            Set(ByVal value As Section_TriggerConv)
                mSectTriggerConv = value
            End Set
        End Property

        Public Property SectSamplingData() As Section_SamplingData
            Get
                Return mSectSamplingData
            End Get
            Set(ByVal value As Section_SamplingData)
                mSectSamplingData = value
            End Set
        End Property

        ''' <summary>
        ''' The path Read last built, whether or not the file existed.
        ''' </summary>
        Public ReadOnly Property FilePath() As String
            Get
                Return mFilePath
            End Get
        End Property

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Creates an instance with no parent. The unit lists exist, but the file prefix is empty
        ''' and the error-reporting references stay Nothing.
        ''' </summary>
        Public Sub New()
            InitializeMember()
        End Sub

        ''' <summary>
        ''' Copies the container, file prefix and parent reference before the lists are created.
        ''' Read and the error paths depend on these values.
        ''' </summary>
        Public Sub New(ByVal parent As FdtInterfaceImpl)
            mFdtInterfaceImpl = parent
            mDtmEvents = parent.FdtContainer
            mFilePrefixName = parent.FilePrefixName
            InitializeMember()
        End Sub

        ''' <summary>
        ''' Creates the three unit lists so the Load methods can append and IsValid can loop without
        ''' null checks. The single-instance sections are left Nothing.
        ''' </summary>
        Private Sub InitializeMember()
            mSectChAnalogUnit = New List(Of Section_ChAnalogUnit)
            mSectChDigitalUnit = New List(Of Section_ChDigitalUnit)
            mSectTriggerUnit = New List(Of Section_TriggerUnit)
        End Sub

#End Region

#Region "Publicメソッド"

        ''' <summary>
        ''' Returns True when there is nothing to read or when the file loads and validates, and
        ''' False after reporting a parse or validation error. Sections loaded before a failure stay
        ''' in the fields.
        ''' </summary>
        Public Function Read() As Boolean

            ' トレース情報がなければ無条件成功
            If mFilePrefixName Is Nothing Then
                ' No prefix means no trace configuration for this device, which counts as success
                ' without touching mFilePath.
                Return True
            End If

            Dim sb As New System.Text.StringBuilder
            sb.Append(SharedResource.installPath & TRACEFILE_PATH)
            sb.Append(mFilePrefixName & TRACEFILE_NAME)

            ' The path is kept in mFilePath before the existence check, so FilePath shows the
            ' expected location even when no file is found.
            mFilePath = sb.ToString
            If Not System.IO.File.Exists(mFilePath) Then
                ' A missing file is also success. IsValid is not run, so all single-instance
                ' sections remain Nothing.
                Return True
            End If

            ' Open sits outside the inner Try, so an exception from Open is not shown here. It
            ' passes through Finally, which still calls Close, and then reaches the caller.
            Dim inifile As New TraceIniFile

            Try
                ' INIファイルを開く
                inifile.Open(mFilePath)

                ' 各キーの値をチェックする
                Try
                    ' Sections are handled in the order Items.Keys yields them. Unit sections each
                    ' add a new entry, while a repeated single section such as GENERAL replaces
                    ' the previous one, so the last one wins.
                    For Each key As TraceIniFile.IniSection In inifile.Items.Keys
                        ' セクション毎に処理
                        Select Case key.sectionName
                            Case Section.General
                                LoadGeneral(key.sectionValues)
                            Case Section.ChAnalogCommon
                                LoadChAnalogCommon(key.sectionValues)
                            Case Section.ChAnalogUnit
                                LoadChAnalogUnit(key.sectionValues)
                            Case Section.ChDigitalCommon
                                LoadChDigitalUnit(key.sectionValues)
                            Case Section.TriggerUnit
                                LoadTriggerUnit(key.sectionValues)
                            Case Section.TriggerConv
                                LoadTriggerConv(key.sectionValues)
                            Case Section.SamplingData
                                LoadSamplingData(key.sectionValues)
                        End Select
                    Next
                    ' Validation runs only after every section has been loaded, because the
                    ' cross-section checks in IsValid need GENERAL together with the unit lists.
                    If IsValid() = False Then

                        ' The resource text is "title;body". Element 0 becomes the dialog caption
                        ' and element 1 the message, with literal "\n" sequences turned into line
                        ' breaks.
                        Dim memberString() As String = My.Resources.Strings.TraceConfigFileValueError.Split(New Char() {";"C})

                        Dim MessageText As String = memberString(1).Replace("\n", System.Environment.NewLine)
                        Dim fileName As String = " [" & mFilePath & "]"

                        ' The dialog shows the message without the path. The trace log and the DTM
                        ' error event both receive the message followed by " [path]".
                        MessageBox.Show(MessageText, memberString(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
                        SharedResource.trace.TraceEvent(TraceEventType.Error, 0, MessageText & fileName)

                        mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, MessageText & fileName)
                        Return False
                    End If
                Catch ex As Exception

                    Dim memberString() As String = My.Resources.Strings.TraceConfigFileReadError.Split(New Char() {";"C})

                    Dim MessageText As String = memberString(1).Replace("\n", System.Environment.NewLine)
                    Dim fileName As String = " [" & mFilePath & "]"

                    MessageBox.Show(MessageText, memberString(0), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    SharedResource.trace.TraceEvent(TraceEventType.Error, 0, MessageText & fileName & SPACE & ex.Message)
                    mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, MessageText & fileName & SPACE & ex.Message)
                    Return False
                End Try

            Finally
                'INIファイルを閉じる 
                inifile.Close()
            End Try

            ' Reached only when the file was opened, every section parsed, and IsValid returned
            ' True.
            Return True

        End Function

#End Region

#Region "Private"

        ''' <summary>
        ''' Validates the loaded configuration. It is public, so callers can re-check after
        ''' replacing sections through the properties. Any exception during the checks is reported
        ''' like a value error, and the method returns False.
        ''' </summary>
        Public Function IsValid() As Boolean
            Try
                ' GENERAL, CH_ANALOG_COMMON, TRIGGER_CONV and SAMPLING_DATA must each be present.
                ' Unit lists may be empty, and an empty list passes.
                If mSectGeneral Is Nothing Then
                    Return False
                Else
                    If mSectGeneral.IsValid() = False Then
                        Return False
                    End If
                End If
                If mSectChAnalogCommon Is Nothing Then
                    Return False
                Else
                    If mSectChAnalogCommon.IsValid() = False Then
                        Return False
                    End If
                End If
                For Each chAnalogUnit As Section_ChAnalogUnit In mSectChAnalogUnit
                    If chAnalogUnit.IsValid() = False Then
                        Return False
                    End If
                    ' When GENERAL names a TraceCountA register, every analog unit must name its
                    ' channel-enable register. Without TraceCountA, units may omit it.
                    ' mSectGeneral is known to be non-Nothing here from the earlier check.
                    If mSectGeneral.RegName_TraceCountA IsNot Nothing AndAlso chAnalogUnit.RegName_CH_EnableA Is Nothing Then
                        Return False
                    End If
                Next
                For Each chDigitalUnit As Section_ChDigitalUnit In mSectChDigitalUnit
                    If chDigitalUnit.IsValid() = False Then
                        Return False
                    End If
                    ' The same rule for digital units, driven by GENERAL's RegName_TraceCountD.
                    If mSectGeneral.RegName_TraceCountD IsNot Nothing AndAlso chDigitalUnit.RegName_CH_EnableD Is Nothing Then
                        Return False
                    End If
                Next
                For Each triggerUnit As Section_TriggerUnit In mSectTriggerUnit
                    If triggerUnit.IsValid() = False Then
                        Return False
                    End If
                Next
                If mSectTriggerConv Is Nothing Then
                    Return False
                Else
                    If mSectTriggerConv.IsValid() = False Then
                        Return False
                    End If
                End If
                If mSectSamplingData Is Nothing Then
                    Return False
                Else
                    If mSectSamplingData.IsValid() = False Then
                        Return False
                    End If
                End If
            Catch ex As Exception

                Dim memberString() As String = My.Resources.Strings.TraceConfigFileValueError.Split(New Char() {";"C})

                Dim MessageText As String = memberString(1).Replace("\n", System.Environment.NewLine)
                Dim fileName As String = " [" & mFilePath & "]"

                MessageBox.Show(MessageText, memberString(0), MessageBoxButtons.OK, MessageBoxIcon.Error)

                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, MessageText & fileName & " " & ex.Message)

                mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, MessageText & fileName & " " & ex.Message)
                Return False
            End Try

            Return True
        End Function

        ''' <summary>
        ''' Builds a fresh Section_General, so keys from an earlier GENERAL section are discarded.
        ''' Only the IniKey entries are enumerated. Each carries its own keyName and keyValue, and
        ''' unrecognised key names are ignored.
        ''' </summary>
        Private Sub LoadGeneral(ByVal values As IDictionary(Of IniKey, String))

            mSectGeneral = New Section_General()
            For Each k As TraceIniFile.IniKey In values.Keys
                Select Case k.keyName
                    Case "Size_TraceBuff"
                        mSectGeneral.Size_TraceBuff = New Key_Size(Convert.ToDouble(k.keyValue, CultureInfo.InvariantCulture))
                    ' The key name matched here is "RagName_TraceEnable" exactly. It is the only
                    ' key that fills RegName_TraceEnable, which Section_General.IsValid requires.
                    Case "RagName_TraceEnable"
                        mSectGeneral.RegName_TraceEnable = New Key_Regname(k.keyValue)
                    Case "RegName_TraceStart"
                        mSectGeneral.RegName_TraceStart = New Key_Regname(k.keyValue)
                    Case "RegName_TraceMode"
                        mSectGeneral.RegName_TraceMode = New Key_Regname(k.keyValue)
                    Case "RegName_TraceCycle"
                        mSectGeneral.RegName_TraceCycle = New Key_Regname(k.keyValue)
                    Case "RegName_DebugMode"
                        mSectGeneral.RegName_DebugMode = New Key_Regname(k.keyValue)
                    Case "RegName_TraceCountA"
                        mSectGeneral.RegName_TraceCountA = New Key_Regname(k.keyValue)
                    Case "RegName_TraceCountD"
                        mSectGeneral.RegName_TraceCountD = New Key_Regname(k.keyValue)
                    Case "RegName_Extra"
                        mSectGeneral.RegName_Extra = New Key_RegnameDispname(k.keyValue)


                    Case "Value_TraceEnable"
                        mSectGeneral.Value_TraceEnable = New Key_ValueBitmask(k.keyValue)
                    Case "Value_TraceDisable"
                        mSectGeneral.Value_TraceDisable = New Key_ValueBitmask(k.keyValue)
                    Case "Value_TraceStart"
                        mSectGeneral.Value_TraceStart = New Key_ValueBitmask(k.keyValue)
                    Case "Value_TraceStop"
                        mSectGeneral.Value_TraceStop = New Key_ValueBitmask(k.keyValue)
                    Case "Value_TraceMode"
                        If mSectGeneral.Value_TraceMode Is Nothing Then
                            mSectGeneral.Value_TraceMode = New Dictionary(Of Double, Key_ValueBitmaskType)
                        End If
                        Dim traceMode As New Key_ValueBitmaskType(k.keyValue)
                        ' Stored under the third field, type. For example, "$1,$3,1" (value 1,
                        ' bitmask 3, type 1) goes under key 1. A second line with the same type
                        ' makes Add throw, and Read reports that as a read error.
                        mSectGeneral.Value_TraceMode.Add(traceMode.type, traceMode)
                    Case "Value_DebugMode_OFF"
                        mSectGeneral.Value_DebugMode_OFF = New Key_ValueBitmask(k.keyValue)
                    Case "Value_DebugMode_ON"
                        If mSectGeneral.Value_DebugMode_ON Is Nothing Then
                            mSectGeneral.Value_DebugMode_ON = New Dictionary(Of Double, Key_ValueBitmask)
                        End If
                        Dim debugModeOn As New Key_ValueBitmask(k.keyValue)
                        ' Stored under its value, so each Value_DebugMode_ON line needs a distinct
                        ' value.
                        mSectGeneral.Value_DebugMode_ON.Add(debugModeOn.value, debugModeOn)
                    Case "Value_TraceCycle"
                        If mSectGeneral.Value_TraceCycle Is Nothing Then
                            mSectGeneral.Value_TraceCycle = New Dictionary(Of Double, Key_IdValue)
                        End If
                        Dim cycleValue As New Key_IdValue(k.keyValue)
                        ' Stored under its id. Duplicate ids throw during loading.
                        mSectGeneral.Value_TraceCycle.Add(cycleValue.id, cycleValue)

                    Case "Scale_TraceCycle"
                        mSectGeneral.Scale_TraceCycle = New Key_NumeratorDenominator(k.keyValue)

                    Case "Calc_PackSize"
                        mSectGeneral.Calc_PackSize = New Key_Formula(k.keyValue)

                End Select
            Next

        End Sub

        ''' <summary>
        ''' Replaces any earlier CH_ANALOG_COMMON data. Each of the three multi-line keys creates
        ''' its dictionary on first use, so an absent key leaves its table Nothing.
        ''' </summary>
        Private Sub LoadChAnalogCommon(ByVal values As IDictionary(Of IniKey, String))
            mSectChAnalogCommon = New Section_ChAnalogCommon()
            For Each k As TraceIniFile.IniKey In values.Keys
                Select Case k.keyName
                    Case "Value_SourceA"
                        If mSectChAnalogCommon.Value_SourceA Is Nothing Then
                            mSectChAnalogCommon.Value_SourceA = New Dictionary(Of Double, Key_RegnameValue)
                        End If
                        Dim SourceValue As New Key_RegnameValue(k.keyValue)
                        ' Keyed by the numeric value parsed from the second field, so two sources
                        ' with the same number cannot coexist.
                        mSectChAnalogCommon.Value_SourceA.Add(SourceValue.value, SourceValue)
                    Case "Calc_SourceA"
                        If mSectChAnalogCommon.Calc_SourceA Is Nothing Then
                            mSectChAnalogCommon.Calc_SourceA = New Dictionary(Of String, Key_RegnameFormula)
                        End If
                        Dim SourceFormula As New Key_RegnameFormula(k.keyValue)
                        mSectChAnalogCommon.Calc_SourceA.Add(SourceFormula.regname, SourceFormula)
                    Case "Type_SourceA"
                        If mSectChAnalogCommon.Type_SourceA Is Nothing Then
                            mSectChAnalogCommon.Type_SourceA = New Dictionary(Of String, Key_RegnameType)
                        End If
                        Dim SourceType As New Key_RegnameType(k.keyValue)
                        mSectChAnalogCommon.Type_SourceA.Add(SourceType.regname, SourceType)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Collects one analog unit. The object is appended only after all its keys are parsed, so
        ''' an exception partway through leaves the list without it.
        ''' </summary>
        Private Sub LoadChAnalogUnit(ByVal values As IDictionary(Of IniKey, String))
            Dim createObj As New Section_ChAnalogUnit

            For Each k As TraceIniFile.IniKey In values.Keys
                Select Case k.keyName

                    Case "RegName_CH_EnableA"
                        createObj.RegName_CH_EnableA = New Key_Regname(k.keyValue)
                    Case "RegName_SourceA"
                        createObj.RegName_SourceA = New Key_Regname(k.keyValue)
                    Case "RegName_SourceTypeA"
                        createObj.RegName_SourceTypeA = New Key_Regname(k.keyValue)
                    Case "RegName_RamAddrH"
                        createObj.RegName_RamAddrH = New Key_Regname(k.keyValue)
                    Case "RegName_RamAddrL"
                        createObj.RegName_RamAddrL = New Key_Regname(k.keyValue)
                    Case "RegName_RamType"
                        createObj.RegName_RamType = New Key_Regname(k.keyValue)
                    Case "Range_RamAddr"
                        If createObj.Range_RamAddr Is Nothing Then
                            createObj.Range_RamAddr = New List(Of Key_MinMax)
                        End If
                        ' Every Range_RamAddr line adds another range. CheckRamAddr accepts an
                        ' address inside any of them.
                        Dim minMax As New Key_MinMax(k.keyValue)
                        createObj.Range_RamAddr.Add(minMax)
                    Case "Value_CH_EnableA"
                        createObj.Value_CH_EnableA = New Key_ValueBitmask(k.keyValue)
                    Case "Value_CH_DisableA"
                        createObj.Value_CH_DisableA = New Key_ValueBitmask(k.keyValue)
                    Case "Value_SourceTypeA"
                        If createObj.Value_SourceTypeA Is Nothing Then
                            createObj.Value_SourceTypeA = New Dictionary(Of Double, Key_ValueBitmaskType)
                        End If
                        Dim objSouType As New Key_ValueBitmaskType(k.keyValue)
                        ' Keyed by type, matching how LoadGeneral keys Value_TraceMode.
                        createObj.Value_SourceTypeA.Add(objSouType.type, objSouType)
                    Case "Value_RamType"
                        If createObj.Value_RamType Is Nothing Then
                            createObj.Value_RamType = New Dictionary(Of Double, Key_ValueBitmaskStypeEndian)
                        End If
                        Dim stypeEndian As New Key_ValueBitmaskStypeEndian(k.keyValue)
                        ' Keyed by the first (value) field, which must therefore be unique within
                        ' the unit.
                        createObj.Value_RamType.Add(stypeEndian.value, stypeEndian)
                    Case "Value_RamDefaultType"
                        createObj.Value_RamDefaultType = New Key_StypeEndian(k.keyValue)
                End Select
            Next
            mSectChAnalogUnit.Add(createObj)

        End Sub

        ''' <summary>
        ''' Collects one digital unit and appends it after all its keys are parsed. Unrecognised
        ''' keys are ignored.
        ''' </summary>
        Private Sub LoadChDigitalUnit(ByVal values As IDictionary(Of IniKey, String))
            Dim createObj As New Section_ChDigitalUnit

            For Each k As TraceIniFile.IniKey In values.Keys
                Select Case k.keyName

                    Case "RegName_CH_EnableD"
                        createObj.RegName_CH_EnableD = New Key_Regname(k.keyValue)
                    Case "RegName_SourceD_Input"
                        createObj.RegName_SourceD_Input = New Key_Regname(k.keyValue)
                    Case "RegName_SourceD_Output"
                        createObj.RegName_SourceD_Output = New Key_Regname(k.keyValue)
                    Case "RegName_DIO"
                        createObj.RegName_DIO = New Key_Regname(k.keyValue)
                    Case "Value_CH_EnableD"
                        createObj.Value_CH_EnableD = New Key_ValueBitmask(k.keyValue)
                    Case "Value_CH_DisableD"
                        createObj.Value_CH_DisableD = New Key_ValueBitmask(k.keyValue)
                    Case "Value_DIO_Input"
                        createObj.Value_DIO_Input = New Key_ValueBitmask(k.keyValue)
                    Case "Value_DIO_Output"
                        createObj.Value_DIO_Output = New Key_ValueBitmask(k.keyValue)
                End Select
            Next

            mSectChDigitalUnit.Add(createObj)
        End Sub

        ''' <summary>
        ''' Collects one trigger unit. Item_TriggerSelect lines are keyed by their value field,
        ''' unlike the type-keyed tables in GENERAL and the analog units.
        ''' </summary>
        Private Sub LoadTriggerUnit(ByVal values As IDictionary(Of IniKey, String))
            Dim createObj As New Section_TriggerUnit

            For Each k As TraceIniFile.IniKey In values.Keys
                Select Case k.keyName
                    Case "RegName_TriggerSelect"
                        createObj.RegName_TriggerSelect = New Key_Regname(k.keyValue)
                    Case "RegName_TriggerLevel"
                        createObj.RegName_TriggerLevel = New Key_Regname(k.keyValue)
                    Case "RegName_TriggerActionA"
                        createObj.RegName_TriggerActionA = New Key_Regname(k.keyValue)
                    Case "RegName_TriggerActionD"
                        createObj.RegName_TriggerActionD = New Key_Regname(k.keyValue)
                    Case "Item_TriggerSelect"
                        If createObj.Item_TriggerSelect Is Nothing Then
                            createObj.Item_TriggerSelect = New Dictionary(Of Double, Key_ValueBitmaskType)
                        End If
                        Dim TriggerSelect As New Key_ValueBitmaskType(k.keyValue)
                        createObj.Item_TriggerSelect.Add(TriggerSelect.value, TriggerSelect)
                End Select
            Next

            mSectTriggerUnit.Add(createObj)
        End Sub

        ''' <summary>
        ''' Replaces any earlier TRIGGER_CONV data. The extra-register table is created by the
        ''' Section_TriggerConv constructor, so the Nothing check never fires for a freshly built
        ''' section.
        ''' </summary>
        Private Sub LoadTriggerConv(ByVal values As IDictionary(Of IniKey, String))
            mSectTriggerConv = New Section_TriggerConv()
            For Each k As TraceIniFile.IniKey In values.Keys
                Select Case k.keyName
                    Case "RegName_TriggerCondition"
                        mSectTriggerConv.RegName_TriggerCondition = New Key_Regname(k.keyValue)
                    Case "RegName_PreTrigger"
                        mSectTriggerConv.RegName_PreTrigger = New Key_Regname(k.keyValue)
                    Case "RegName_Extra"
                        If mSectTriggerConv.RegName_Extra Is Nothing Then
                            mSectTriggerConv.RegName_Extra = New Dictionary(Of String, Key_RegnameDispname)
                        End If
                        Dim dispname As New Key_RegnameDispname(k.keyValue)
                        ' Keyed by the register part, so two RegName_Extra lines naming the same
                        ' register throw during loading.
                        mSectTriggerConv.RegName_Extra.Add(dispname.regname, dispname)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Replaces any earlier SAMPLING_DATA list and adds items in key order. The resulting order
        ''' is what Section_SamplingData.itemList exposes.
        ''' </summary>
        Private Sub LoadSamplingData(ByVal values As IDictionary(Of IniKey, String))
            mSectSamplingData = New Section_SamplingData()
            For Each k As TraceIniFile.IniKey In values.Keys
                Select Case k.keyName
                    Case "Item_DataA"
                        Dim Item_DataA As New Key_Item_DataA(k.keyValue)
                        mSectSamplingData.itemList.Add(Item_DataA)
                    Case "Item_DataD"
                        Dim Item_DataD As New Key_Item_DataD(k.keyValue)
                        mSectSamplingData.itemList.Add(Item_DataD)
                    ' The dummy item key is matched as "Key_Item_Dummy", not "Item_Dummy". Its
                    ' text must be a plain integer size.
                    Case "Key_Item_Dummy"
                        Dim Item_Dummy As New Key_Item_Dummy(k.keyValue)
                        mSectSamplingData.itemList.Add(Item_Dummy)
                End Select
            Next
        End Sub

#End Region

    End Class

End Namespace
