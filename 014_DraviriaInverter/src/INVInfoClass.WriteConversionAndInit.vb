' Loads an inverter's parameter definitions from .isf files and keeps the parameter table,
' INVInfo.ParamInfo, consistent: turning values into bytes for writing, recomputing defaults,
' limits, visibility and units from conditions, and checking whether an online device may connect.
' InitBasical must run first, because it clears the data, reads the base file through fpath and
' Read, and then the language file through upfpath and UpRead. InitCapacity, InitRegion, InitMode,
' InitModbus and ReadMode each point upfpath at another file and call UpRead again. InitCapacity
' and InitRegion then rebuild the dictionary. InitValue recomputes every parameter and then checks
' addresses. CreateHierarchy builds the dependency relations that TopPriorityLv, UpperTier,
' LowerTier and IsRelationLoop read.
#Region " Imports "
Imports System.IO
Imports Draviria.InvStParamInfo
Imports Draviria.DeviceUtility
Imports Draviria.DtmCustomInterface.SimpleConfigManager
Imports System.Globalization
Imports HMCInvLogicalTreeViewer.DeviceParamInfo
#End Region

#Const TRACE = 1

Partial Public Class INVInfoClass
#Region " Enumerations & Structures "

    ' for dependent relations
#End Region

#Region " Change WriteData "
    ''' <summary>
    ''' Change Write Data
    ''' 
    ''' DataとEndianを指定して、バイトデータに変換します。
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="dbl">変換するデータ</param>
    ''' <param name="sz">データ長</param>
    ''' <param name="endian">Endian指定</param>
    ''' <param name="owtdt">Out 変換したbyteデータ</param>
    ''' <returns>True:成功 False:失敗</returns>
    ''' <remarks></remarks>
    Public Function ChangeWriteData(ByVal id As String, ByVal dbl As Double, ByVal sz As Integer, ByRef owtdt As Byte(), ByVal endian As Boolean) As Boolean
        Try
            Dim mltp As Double
            Dim inxn As Integer
            Dim dec As Double
            Dim dta As Double
            Dim utmp As Double

            ' Looks the parameter up in the instance held by mFdtInterfaceImpl.InvInfoCls, not in
            ' Me. This is the only difference from ChangeWriteData_EX apart from the Long casts
            ' below.
            inxn = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(id)
            ' dec scales the value to its raw integer form. For example, DecimalPlaces 2 gives dec
            ' 100, so dbl 12.34 becomes dta 1234.
            dec = 10 ^ mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).DecimalPlaces

            If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).Scale <> 0 Then
                utmp = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).Scale
            Else
                utmp = 1
            End If
            mltp = 1
            ' With mltp fixed at 1, the raw value is just dbl times dec. The Scale read above does
            ' not enter the result.
            dta = dbl * dec / mltp
            owtdt = Nothing
            ' sz picks the byte width. Size 1 gets a one-element buffer, a fixed endian flag of
            ' True and a change point of 0, whatever the parameter says.
            If sz = 1 Then
                ReDim owtdt(0)
                GlobalModule.Int16ToByte(dta, owtdt, True, 0)
            ElseIf sz = 2 Then
                ' The signed converter is used when the parameter can go negative or has a nonzero
                ' change point. For example, MinValue -100 selects Int16ToByte, while MinValue 0
                ' with ChangePointValue 0 selects UInt16ToByte. The same rule repeats for 4 and 8
                ' bytes.
                If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).MinValue < 0 Or mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).ChangePointValue <> 0 Then
                    GlobalModule.Int16ToByte(dta, owtdt, endian, CType(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).ChangePointValue, Long))
                Else
                    GlobalModule.UInt16ToByte(dta, owtdt, endian, CType(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).ChangePointValue, Long))
                End If
            ElseIf sz = 4 Then
                If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).MinValue < 0 Or mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).ChangePointValue <> 0 Then
                    GlobalModule.Int32ToByte(dta, owtdt, endian, CType(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).ChangePointValue, Long))
                Else
                    GlobalModule.UInt32ToByte(dta, owtdt, endian, CType(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).ChangePointValue, Long))
                End If
            ElseIf sz = 8 Then
                If mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).MinValue < 0 Or mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).ChangePointValue <> 0 Then
                    GlobalModule.Int64ToByte(dta, owtdt, endian, CType(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).ChangePointValue, Long))
                Else
                    GlobalModule.UInt64ToByte(dta, owtdt, endian, CType(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(inxn).ChangePointValue, Long))
                End If
            Else
                ' Any size other than 1, 2, 4 or 8 fails, and owtdt stays Nothing.
                Return False
            End If

            Return True
        Catch ex As Exception
            ' Any exception, including a negative index from GetParamInfoIndex for an unknown id,
            ' is traced here and reported as False.
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Change Write Data
    ''' 
    ''' DataとEndianを指定して、バイトデータに変換します。
    ''' 未定義のデバイス型式用に追加／Engライセンス無印用の「EX」を追加
    ''' </summary>
    ''' <param name="id"></param>
    ''' <param name="dbl">変換するデータ</param>
    ''' <param name="sz">データ長</param>
    ''' <param name="endian">Endian指定</param>
    ''' <param name="owtdt">Out 変換したbyteデータ</param>
    ''' <returns>True:成功 False:失敗</returns>
    ''' <remarks></remarks>
    Public Function ChangeWriteData_EX(ByVal id As String, ByVal dbl As Double, ByVal sz As Integer, ByRef owtdt As Byte(), ByVal endian As Boolean) As Boolean
        Try
            Dim mltp As Double
            Dim inxn As Integer
            Dim dec As Double
            Dim dta As Double
            Dim utmp As Double

            ' Looks the parameter up in this instance's own INVInfo. The change point goes to the
            ' converters without an explicit cast to Long.
            inxn = Me.GetParamInfoIndex(id)
            dec = 10 ^ Me.INVInfo.ParamInfo(inxn).DecimalPlaces

            If Me.INVInfo.ParamInfo(inxn).Scale <> 0 Then
                utmp = Me.INVInfo.ParamInfo(inxn).Scale
            Else
                utmp = 1
            End If
            mltp = 1
            ' Same scaling as ChangeWriteData. For example, DecimalPlaces 1 and dbl 5.5 give dta
            ' 55.
            dta = dbl * dec / mltp
            owtdt = Nothing
            If sz = 1 Then
                ReDim owtdt(0)
                GlobalModule.Int16ToByte(dta, owtdt, True, 0)
            ElseIf sz = 2 Then
                ' Chooses signed or unsigned output with the same rule as ChangeWriteData: a
                ' negative MinValue or a nonzero ChangePointValue means signed.
                If Me.INVInfo.ParamInfo(inxn).MinValue < 0 Or Me.INVInfo.ParamInfo(inxn).ChangePointValue <> 0 Then
                    GlobalModule.Int16ToByte(dta, owtdt, endian, Me.INVInfo.ParamInfo(inxn).ChangePointValue)
                Else
                    GlobalModule.UInt16ToByte(dta, owtdt, endian, Me.INVInfo.ParamInfo(inxn).ChangePointValue)
                End If
            ElseIf sz = 4 Then
                If Me.INVInfo.ParamInfo(inxn).MinValue < 0 Or Me.INVInfo.ParamInfo(inxn).ChangePointValue <> 0 Then
                    GlobalModule.Int32ToByte(dta, owtdt, endian, Me.INVInfo.ParamInfo(inxn).ChangePointValue)
                Else
                    GlobalModule.UInt32ToByte(dta, owtdt, endian, Me.INVInfo.ParamInfo(inxn).ChangePointValue)
                End If
            ElseIf sz = 8 Then
                If Me.INVInfo.ParamInfo(inxn).MinValue < 0 Or Me.INVInfo.ParamInfo(inxn).ChangePointValue <> 0 Then
                    GlobalModule.Int64ToByte(dta, owtdt, endian, Me.INVInfo.ParamInfo(inxn).ChangePointValue)
                Else
                    GlobalModule.UInt64ToByte(dta, owtdt, endian, Me.INVInfo.ParamInfo(inxn).ChangePointValue)
                End If
            Else
                ' Unsupported sizes return False and leave owtdt as Nothing.
                Return False
            End If

            Return True
        Catch ex As Exception
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message + ex.StackTrace)
            Return False
        End Try
    End Function
#End Region

#Region " string compare with numeric part "
    ''' <summary>
    ''' Returns True when in1 should sort after in2. Each string is first ranked by the first
    ''' SortCodeList entry its text starts with, compared without regard to case. Strings with no
    ''' matching prefix rank after all prefixed ones.
    ''' </summary>
    Public Function StringCheck(ByVal in1 As String, ByVal in2 As String) As Boolean
        Dim idx1 As Integer
        Dim idx2 As Integer
        Dim i As Integer
        Dim s1Gtr As Boolean = False
        Dim c1 As Integer
        ' With no SortCodeList, both ranks stay 0, and ordering falls to the plain upper-cased
        ' string comparison.
        If Not IsNothing(INVInfo.SortCodeList) Then
            c1 = INVInfo.SortCodeList.Length
        Else
            c1 = 0
        End If
        ' Nothing is treated as an empty string, so the calls to StartsWith and ToUpperInvariant
        ' below cannot fail on a missing argument.
        If IsNothing(in1) Then
            in1 = ""
        End If
        If IsNothing(in2) Then
            in2 = ""
        End If
        If c1 > 0 Then
            ' detect ignore part
            idx1 = 0
            ' idx1 is the 1-based position of the first prefix in1 matches, or 0 for none. For
            ' example, with the list {"A","B"}, "b12" gets 2.
            For i = 0 To c1 - 1
                If in1.ToUpperInvariant.StartsWith(INVInfo.SortCodeList(i).ToUpperInvariant) Then
                    idx1 = i + 1
                    Exit For
                End If
            Next
            idx2 = 0
            For i = 0 To c1 - 1
                If in2.ToUpperInvariant.StartsWith(INVInfo.SortCodeList(i).ToUpperInvariant) Then
                    idx2 = i + 1
                    Exit For
                End If
            Next
        Else
            ' Without a sort list, both ranks are 0, so only the string comparison below decides.
            idx1 = 0
            idx2 = 0
        End If
        'Judge
        If idx2 <> 0 And (idx1 = 0 Or idx1 > idx2) Then
            'which one is without ignore part
            s1Gtr = True
        ElseIf idx1 = idx2 And in1.ToUpperInvariant > in2.ToUpperInvariant Then
            ' Equal ranks, including both 0, fall back to comparing the upper-cased strings. For
            ' example, with the list {"A","B"}: "B12" against "A3" gives ranks 2 and 1, so True;
            ' "X1" against "A3" gives 0 and 1, so True; "A3" against "X1" gives False.
            s1Gtr = True
        End If

        Return s1Gtr
    End Function
#End Region

#Region " Member List For Menu "
    ''' <summary>
    ''' Returns Nothing for parameters that are not shown as a menu. Otherwise it returns the menu
    ''' labels minus those already held as the current value of any parameter listed in
    ''' ListRelationID.
    ''' </summary>
    Public Function GetSelectableMenuLabelList(ByVal pn As String) As String()
        Dim ret As List(Of String) = New List(Of String)
        Dim inxn As Integer
        inxn = GetParamInfoIndex(pn)
        If INVInfo.ParamInfo(inxn).DisplayKind <> "Menu" And INVInfo.ParamInfo(inxn).DisplayKind <> "MenuOnly" Then
            Return Nothing
        End If
        Dim cur As INVInfoClass.ParamInfoTbl
        cur = INVInfo.ParamInfo(inxn)
        ret.AddRange(cur.GetMenuLabelList())

        ' take away invalid items which are defined with relation ID
        If Not IsNothing(cur.ListRelationID) Then
            ' Related ids that GetParamInfoIndex cannot resolve (a negative index) are skipped.
            ' For each resolved one, its current user value string is taken out of the choices.
            ' Remove drops only the first matching label.
            For Each rid As String In cur.ListRelationID
                Dim rinxn As Integer = GetParamInfoIndex(rid)
                If rinxn >= 0 Then
                    Dim rv As String = INVInfo.ParamInfo(rinxn).GetUserValueString()
                    If ret.Contains(rv) Then
                        ret.Remove(rv)
                    End If
                End If
            Next
        End If

        ' When every label has been removed, items(-1) yields a zero-length array, not Nothing.
        Dim items(ret.Count - 1) As String
        ret.CopyTo(items, 0)
        Return items
    End Function
#End Region

#Region " Init "
    ''' <summary>
    ''' 基本①
    ''' </summary>
    ''' <param name="devname"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InitBasical(ByVal devname As String, ByVal language As String) As Boolean
        ' Returns the result of Read on the base file only. The outcome of the language file's
        ' UpRead is not reported.
        Dim ret As Boolean = False
        Dim initDevName As String  'ダウンロードファイルなど検索用凡例名
        ' Maps the device name to the file base name used for every .isf lookup in this region.
        initDevName = mFdtInterfaceImpl.SetIniCls.GetDevFileName(devname)
        ' Clears the existing data before reading, so values from a previously loaded device are
        ' not mixed with the new one.
        DataClear()
        fpath = SharedResource.installPath & "Data\" & initDevName & ".isf"
        ' language based file
        upfpath = SharedResource.installPath & "Data\" & initDevName & "_Region_" & language & ".isf"
        ret = Read()
        If ret = True Then
            UpRead()
        End If

        'ダウンロード機能用設定データコピー
        mFdtInterfaceImpl.mInvClass = INVInfo.InvClass
        mFdtInterfaceImpl.mInvClassSub = INVInfo.InvClassSub

        Return ret
    End Function
    ''' <summary>
    ''' 基本②
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitCapacity(ByVal devname As String, ByVal pwcd As Integer, ByVal vlcd As Integer)
        Dim initDevName As String  'ダウンロードファイルなど検索用凡例名
        Dim files() As String
        Dim volCmb As Integer
        Dim fileName As String
        Dim buf As String
        Dim capa As Integer
        Dim i As Integer
        Dim hit As Boolean
        Dim Idx As Integer
        Dim capaBuf As Integer
        initDevName = mFdtInterfaceImpl.SetIniCls.GetDevFileName(devname)

        ' volCmb starts as the power code and is reduced by the offset of the first matching
        ' voltage entry that the code exceeds. For example, pwcd 150 with a matching Offset of 100
        ' gives 50. If pwcd is not above the offset, the search continues to the next entry with
        ' the same ID.
        volCmb = pwcd
        'パワー・電圧コードによる拡張データをダウンロード
        For Each vtbl As INVInfoClass.ListCombinationTbl2 In Me.INVInfo.VoltageListCmb
            If vtbl.ID = vlcd Then
                If volCmb > (vtbl.Offset) Then
                    volCmb -= (vtbl.Offset)
                    Exit For
                End If
            End If
        Next


        ' Lists every "<base>_Capacity*.isf" in the Data folder. The loop below re-checks the
        ' prefix and the ".isf" suffix, so the remaining text is only the capacity number.
        files = Directory.GetFiles(SharedResource.installPath & "Data", initDevName & "_Capacity*.isf", SearchOption.TopDirectoryOnly)
        If Not IsNothing(files) Then
            Idx = -1
            capaBuf = -1
            For i = 0 To files.Length - 1
                hit = False
                fileName = Path.GetFileName(files(i))
                If Not IsNothing(fileName) Then
                    If fileName.StartsWith(initDevName & "_Capacity") = True _
                    AndAlso fileName.EndsWith(".isf") = True Then
                        buf = fileName.Replace(initDevName & "_Capacity", "")
                        buf = buf.Replace(".isf", "")
                        ' Names whose remainder is not an integer fail TryParse and are skipped.
                        hit = Integer.TryParse(buf, capa)
                    End If
                End If
                If hit Then
                    ' Keeps the largest capacity not above volCmb. For example, files for 22, 55
                    ' and 110 with volCmb 75 select 55, and volCmb 10 selects none.
                    If capa <= volCmb Then
                        If capaBuf < capa Then
                            capaBuf = capa
                            Idx = i
                        End If
                    End If
                End If
            Next
            ' When no file qualifies, Idx stays -1 and no capacity file is read.
            If 0 <= Idx Then
                upfpath = files(Idx)
                UpRead()
            End If
        End If

        ' The dictionary is rebuilt even when no capacity file was read.
        MakeDictionary()

    End Sub

    ''' <summary>
    ''' 地域毎
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitRegion(ByVal devname As String, ByVal region As Integer)
        Dim initDevName As String  '凡例名

        initDevName = mFdtInterfaceImpl.SetIniCls.GetDevFileName(devname)
        ' Region files are named by number with no separator. For example, region 2 gives
        ' "<base>_Region2.isf", unlike the "_Region_<language>" file read by InitBasical.
        upfpath = SharedResource.installPath & "Data\" & initDevName & "_Region" & region & ".isf"
        UpRead()

        MakeDictionary()

    End Sub

    ''' <summary>
    ''' モード選択用
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitMode(ByVal devname As String)
        Dim initDevName As String  '凡例名
        initDevName = mFdtInterfaceImpl.SetIniCls.GetDevFileName(devname)

        ' Only the first ModeSelect entry counts. Its id names the parameter whose current user
        ' value chooses the mode file. Nothing is read when ModeSelect is missing or empty.
        If IsNothing(INVInfo.ModeSelect) = False Then
            If INVInfo.ModeSelect.Length >= 1 Then
                Dim buf As String
                buf = INVInfo.ModeSelect(0)
                Dim index As Integer
                index = GetParamInfoIndex(buf)
                ' CInt rounds to the nearest integer, with halves going to the even number. For
                ' example, UserValue 1 gives "_Mode1.isf" and 2.5 gives "_Mode2.isf". This method
                ' does not rebuild the dictionary.
                upfpath = SharedResource.installPath & "Data\" & initDevName & "_Mode" & CInt(INVInfo.ParamInfo(index).UserValue) & ".isf"
                UpRead()
            End If
        End If

    End Sub

    ''' <summary>
    ''' ModbusRTU用
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub InitModbus(ByVal devname As String)
        Dim initDevName As String  '凡例名
        ' The Modbus file is read only when the protocol id equals one of three fixed identifiers,
        ' compared without regard to case. For any other protocol nothing changes.
        If String.Compare(mFdtInterfaceImpl.ProtocolId, "59629a40-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0 _
            Or String.Compare(mFdtInterfaceImpl.ProtocolId, "5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2", StringComparison.InvariantCultureIgnoreCase) = 0 _
            Or String.Compare(mFdtInterfaceImpl.ProtocolId, "59629a41-285f-11db-a98b-0800200c9a66", StringComparison.InvariantCultureIgnoreCase) = 0 Then

            initDevName = mFdtInterfaceImpl.SetIniCls.GetDevFileName(devname)
            upfpath = SharedResource.installPath & "Data\" & initDevName & "_Modbus.isf"
            UpRead()

        End If
    End Sub

    ''' <summary>
    ''' ReadMode
    ''' </summary>
    ''' <param name="sDeviceName">InitDeviceName</param>
    ''' <param name="dTypeCode">Device type</param>
    ''' <remarks></remarks>
    Public Function ReadMode(ByVal sDeviceName As String, ByVal dTypeCode As Double) As Boolean
        ' Unlike the Init methods, it takes the file base name as given without mapping it, and it
        ' returns the result of UpRead. CInt rounds the type code, so 3.0 gives "_Mode3.isf".
        Dim ret As Boolean = False

        upfpath = SharedResource.installPath & "Data\" & sDeviceName & "_Mode" & CInt(dTypeCode) & ".isf"
        ret = UpRead()

        Return ret
    End Function

#End Region

#Region " User Value ReComputation "
    ''' <summary>
    ''' Recomputes every parameter in index order. Each new DefaultValue is passed to the user, max
    ''' and min getters, so all three are based on the refreshed default rather than the old one.
    ''' </summary>
    Public Sub InitValue()

        ' SetValue runs before the loop, so the getters below work on the values it has set.
        SetValue()

        For i As Integer = 0 To INVInfo.ParamInfo.Length - 1
            INVInfo.ParamInfo(i).DefaultValue = GetDefValue(i, INVInfo.ParamInfo(i).DefaultValue)
            ' Parameters without UserFlag simply take the new default as their user value.
            ' Parameters with it are recomputed by GetUserValue.
            If INVInfo.ParamInfo(i).UserFlag = False Then
                INVInfo.ParamInfo(i).UserValue = INVInfo.ParamInfo(i).DefaultValue
            Else
                INVInfo.ParamInfo(i).UserValue = GetUserValue(i, INVInfo.ParamInfo(i).DefaultValue)
            End If
            INVInfo.ParamInfo(i).MaxValue = GetMaxValue(i, INVInfo.ParamInfo(i).DefaultValue)
            INVInfo.ParamInfo(i).MinValue = GetMinValue(i, INVInfo.ParamInfo(i).DefaultValue)
        Next

        'Modbus Change
        ParameterAddrCheck()

    End Sub

    ''' <summary>
    ''' Same sequence as InitValue, using the _EX variants of each getter.
    ''' </summary>
    Public Sub InitValue_EX()

        SetValue()

        For i As Integer = 0 To INVInfo.ParamInfo.Length - 1
            INVInfo.ParamInfo(i).DefaultValue = GetDefValue_EX(i, INVInfo.ParamInfo(i).DefaultValue)
            If INVInfo.ParamInfo(i).UserFlag = False Then
                INVInfo.ParamInfo(i).UserValue = INVInfo.ParamInfo(i).DefaultValue
            Else
                INVInfo.ParamInfo(i).UserValue = GetUserValue_EX(i, INVInfo.ParamInfo(i).DefaultValue)
            End If
            INVInfo.ParamInfo(i).MaxValue = GetMaxValue_EX(i, INVInfo.ParamInfo(i).DefaultValue)
            INVInfo.ParamInfo(i).MinValue = GetMinValue_EX(i, INVInfo.ParamInfo(i).DefaultValue)
        Next

        'Modbus Change
        ParameterAddrCheck()

    End Sub

    ''' <summary>
    ''' Re-evaluates one parameter's conditions in place. Unknown names return without any change.
    ''' </summary>
    Public Sub ReComputeValueWithCondition(ByVal pn As String)
        Dim td As Double
        Dim idx As Integer

        idx = GetParamInfoIndex(pn)
        If idx < 0 Then
            Return
        End If

        '小数点位置算出
        If Not IsNothing(INVInfo.ParamInfo(idx).DecimalPlacesCondition) _
        AndAlso INVInfo.ParamInfo(idx).IsDecimalPlacesAnalysis = True Then
            Dim DecimalPlaces As Double = GetPartsToDecimalPlaces(INVInfo.ParamInfo(idx).DecimalPlacesConditionPart, 0)
            INVInfo.ParamInfo(idx).DecimalPlaces = CType(DecimalPlaces, Integer)
        End If

        '小数点位置算出(用)
        If Not IsNothing(INVInfo.ParamInfo(idx).DisplayDecimalPlacesCondition) _
        AndAlso INVInfo.ParamInfo(idx).IsDisplayDecimalPlacesAnalysis = True Then
            Dim DecimalPlaces As Double = GetPartsToDecimalPlaces(INVInfo.ParamInfo(idx).DisplayDecimalPlacesConditionPart, 0)
            INVInfo.ParamInfo(idx).DisplayDecimalPlaces = CType(DecimalPlaces, Integer)
        End If

        td = INVInfo.ParamInfo(idx).DefaultValue
        Dim dec As Decimal = CType(10 ^ INVInfo.ParamInfo(idx).DecimalPlaces, Decimal)

        If Not IsNothing(INVInfo.ParamInfo(idx).DefCondition) AndAlso INVInfo.ParamInfo(idx).DefFlag Then
            td = GetPartsToValue(INVInfo.ParamInfo(idx).DefConditionPart, td)
            ' Truncates toward zero to DecimalPlaces rather than rounding. For example, 12.347
            ' with 2 places gives 12.34, and -12.347 gives -12.34.
            td = Decimal.Divide(Math.Truncate((Convert.ToDecimal((td)) * dec)), dec)
            ' DefValue and DefaultValue both receive the recomputed default, so later reads of
            ' either agree.
            INVInfo.ParamInfo(idx).DefValue = td
            INVInfo.ParamInfo(idx).DefaultValue = td
        End If
        If Not IsNothing(INVInfo.ParamInfo(idx).VisibleCondition) Then
            INVInfo.ParamInfo(idx).Visible = GetPartsToBool(INVInfo.ParamInfo(idx).VisibleConditionPart)
        End If
        If Not IsNothing(INVInfo.ParamInfo(idx).MonitorCondition) Then
            INVInfo.ParamInfo(idx).MonitorFlag = GetPartsToBool(INVInfo.ParamInfo(idx).MonitorConditionPart)
        End If
        If Not IsNothing(INVInfo.ParamInfo(idx).MinCondition) AndAlso INVInfo.ParamInfo(idx).MinFlag Then
            ' Min and max are evaluated with td, which is the freshly recomputed default when the
            ' default condition applied. Otherwise td is the stored DefaultValue.
            Dim mn As Double = GetPartsToValue(INVInfo.ParamInfo(idx).MinConditionPart, td)
            mn = Decimal.Divide(Math.Truncate((Convert.ToDecimal((mn)) * dec)), dec)
            INVInfo.ParamInfo(idx).MinValue = mn
        End If
        If Not IsNothing(INVInfo.ParamInfo(idx).MaxCondition) AndAlso INVInfo.ParamInfo(idx).MaxFlag Then
            Dim mx As Double = GetPartsToValue(INVInfo.ParamInfo(idx).MaxConditionPart, td)
            mx = Decimal.Divide(Math.Truncate((Convert.ToDecimal((mx)) * dec)), dec)
            INVInfo.ParamInfo(idx).MaxValue = mx
        End If

        'check a condition for Unit
        If Not IsNothing(INVInfo.ParamInfo(idx).UnitCondition) AndAlso INVInfo.ParamInfo(idx).IsUnitAnalysis = True Then
            Dim unit As String = GetPartsToUnit(INVInfo.ParamInfo(idx).UnitConditionPart)
            INVInfo.ParamInfo(idx).Unit = unit
        End If
    End Sub

    ''' <summary>
    ''' Returns 0 for an unknown name. A parameter without UserFlag or without UserCondition returns
    ''' its stored UserValue unchanged.
    ''' </summary>
    Public Function ResetUserValue(ByVal pn As String) As Double
        Dim idx As Integer

        idx = GetParamInfoIndex(pn)
        If idx < 0 Then
            Return 0
        End If

        If INVInfo.ParamInfo(idx).UserFlag = True Then
            If Not IsNothing(INVInfo.ParamInfo(idx).UserCondition) Then
                Dim td As Double = INVInfo.ParamInfo(idx).DefaultValue
                ' The user value is computed from the current DefaultValue and truncated to
                ' DecimalPlaces like the default. For example, 3.999 with 1 place gives 3.9.
                Dim us As Double = GetPartsToValue(INVInfo.ParamInfo(idx).UserConditionPart, td)
                Dim dec As Decimal = CType(10 ^ INVInfo.ParamInfo(idx).DecimalPlaces, Decimal)
                us = Decimal.Divide(Math.Truncate((Convert.ToDecimal((us)) * dec)), dec)
                INVInfo.ParamInfo(idx).UserValue = us
            End If
        End If

        Return INVInfo.ParamInfo(idx).UserValue
    End Function

    ''' <summary>
    ''' Turns each configured additional connecting condition, written as "address:...:value", into
    ''' an item holding the address and the third term. The middle term is not carried over. With no
    ''' conditions configured, it returns an empty list.
    ''' </summary>
    Public Function AdditionalCondition() As IList(Of INVInfoClass.AdditionalConditionItem)
        Dim lst As New List(Of INVInfoClass.AdditionalConditionItem)
        Dim s, ss As String
        Dim item As INVInfoClass.AdditionalConditionItem
        Dim terms As String()

        If IsNothing(INVInfo.AdditionalConnectingCondition) Then
            Return lst
        End If

        For Each s In INVInfo.AdditionalConnectingCondition
            ss = s

            terms = ss.Split(New Char() {":"c})
            Dim Address As String = ""
            Dim Value As String = ""
            If terms.Length > 0 Then
                Address = terms(0)

                ' A leading "$" marks a hex address, which is stored as a decimal string. For
                ' example, "$1A" becomes "26". Text that is not hex, or that exceeds FFFF, throws
                ' from Convert.ToUInt16.
                If Address.StartsWith("$") = True Then
                    Address = Convert.ToUInt16(terms(0).Substring(1), 16).ToString
                End If

            End If
            ' Entries with fewer than three terms get an empty value.
            If terms.Length > 2 Then
                Value = terms(2)
            End If
            item = New INVInfoClass.AdditionalConditionItem(Address, String.Empty, Value)
            lst.Add(item)
        Next

        Return lst
    End Function

    ''' <summary>追加接続条件項目を返す。</summary>
    ''' <returns>接続を阻害する追加条件項目</returns>
    ''' <param name="typecode">オフラインデバイスの機種コード</param>
    ''' <param name="value">オンラインデバイスの値。</param>
    ''' <remarks>ニュアンスが現状と逆であると判断されたため、修正</remarks>
    Public Function IsConnectable(ByVal typecode As UInt16, ByVal value As List(Of INVInfoClass.AdditionalConditionItem)) As Integer
        ' Result codes: 0 means connectable, 2 means the type code differs, and otherwise it is
        ' the first nonzero result from DetermineMatch.
        Dim ret As Integer = 0

        ' The type code is checked before any additional condition, so a code mismatch always
        ' returns 2.
        If typecode <> INVInfo.InvClassCode Then
            ' type code mismatch
            ret = 2
            Return ret
        End If

        If IsNothing(INVInfo.AdditionalConnectingCondition) Then
            ret = 0
            Return ret
        End If
        Dim terms As String()
        For Each ss As String In INVInfo.AdditionalConnectingCondition
            terms = ss.Split(New Char() {":"c})
            ' Entries without at least one colon are ignored. Any nonzero result is treated as
            ' True and ends the scan.
            If terms.Length > 1 Then
                ret = DetermineMatch(terms, value)
                If ret Then
                    Exit For
                End If
            End If
        Next

        Return ret
    End Function

    ''' <summary>
    ''' Applies DetermineMatch to caller-supplied local conditions. It returns 1 when there are
    ''' none, otherwise the first nonzero result, or 0 when nothing blocks the connection.
    ''' </summary>
    Public Function IsConnectableCheck(ByVal LocalValue() As String, ByVal OnlineValue As IList(Of INVInfoClass.AdditionalConditionItem)) As Integer
        Dim ret As Integer = 0

        If IsNothing(LocalValue) Then
            ret = 1
            Return ret
        End If
        Dim terms As String()
        For Each ss As String In LocalValue
            terms = ss.Split(New Char() {":"c})
            ret = DetermineMatch(terms, OnlineValue)
            If ret Then
                Return ret
            End If
        Next

        Return ret
    End Function

    ''' <summary>追加の接続条件にマッチするものがあるか逆判定する。</summary>
    ''' <param name="terms">接続条件の項目をコロンで分割した配列</param>
    ''' <param name="conditionList">追加条件リスト</param>
    ''' <returns>一致条件が一つもなければ0以外を返す。</returns>
    Private Function DetermineMatch(ByVal terms() As String, _
                                    ByVal conditionList As List(Of INVInfoClass.AdditionalConditionItem) _
                                    ) As Integer

        Dim ret As Integer = 0
        For Each cond As INVInfoClass.AdditionalConditionItem In conditionList
            If terms.Length > 1 Then
                Dim bb As String = terms(0)
                ' Normalises a "$" hex address to decimal, the same way AdditionalCondition does,
                ' so it can match cond.Address.
                If bb.StartsWith("$") = True Then
                    bb = Convert.ToUInt16(terms(0).Substring(1), 16).ToString
                End If
                If bb = cond.Address Then
                    If terms.Length > 2 Then
                        ' Three or more terms mean an ordered comparison with operator terms(2).
                        ' Fewer terms mean a plain string equality test on the value.
                        If (String.IsNullOrEmpty(cond.Value) Xor String.IsNullOrEmpty(terms(1))) Then
                            ' either one is empty and the other is not
                            ret = 1
                        Else
                            ' The online value is parsed as hex. The local value drops its first
                            ' character before hex parsing, so it is expected to carry a leading
                            ' marker such as "$".
                            Dim conv1 As Integer = Convert.ToUInt16(cond.Value, 16).ToString
                            Dim conv2 As Integer = Convert.ToUInt16(terms(1).Substring(1), 16).ToString
                            ' For "<", an online value at or above the local one blocks. For
                            ' example, local "$0005" against online "0003" passes, while online
                            ' "0007" gives 2. For ">", the test is reversed. Any other operator
                            ' always blocks.
                            If terms(2) = "<" Then
                                ' for '>' option
                                If conv1 >= conv2 Then
                                    ret = 2
                                End If
                            ElseIf terms(2) = ">" Then
                                ' for '<' option
                                If conv1 <= conv2 Then
                                    ret = 2
                                End If
                            Else
                                ret = 2
                            End If
                        End If
                    Else
                        ' Two-term entries compare the raw strings exactly, so "$0A" and "$0a"
                        ' differ.
                        If (String.IsNullOrEmpty(cond.Value) Xor String.IsNullOrEmpty(terms(1))) Then
                            ' either one is empty and the other is not
                            ret = 1
                        ElseIf cond.Value <> terms(1) Then
                            ret = 2
                        End If
                    End If
                End If
            End If
            If ret Then
                Return ret
            End If
        Next

        Return ret
    End Function

#End Region

#Region " INVIsConnect "
    ''' <summary>
    ''' Also accepts the byte-swapped code, but only for a device whose name contains a specific
    ''' version marker or a device of one specific type. For example, value &amp;H1234 is also tried
    ''' as &amp;H3412.
    ''' </summary>
    Public Function CompareInvTypeCodeEx(ByVal value As UInt16) As Boolean
        Dim rv As Boolean = False

        'Ver3.xが下位互換するための処理
        Dim stBytes As Byte() = BitConverter.GetBytes(value)
        ' Reversing the two bytes swaps them whatever the machine's byte order, so v2 is value
        ' with its high and low bytes exchanged.
        Array.Reverse(stBytes)
        Dim v2 As UInt16 = BitConverter.ToUInt16(stBytes, 0)

        If value = INVInfo.InvClassCode Then
            rv = True
        End If
        If v2 = INVInfo.InvClassCode And mFdtInterfaceImpl.DeviceName.Contains("WJ200(Ver.3.x,3.xE)") Then
            rv = True
        ElseIf v2 = INVInfo.InvClassCode And mFdtInterfaceImpl.IsSpecifiedType(InvType.WJC1) Then
            rv = True
        End If
        Return rv
    End Function
#End Region

#Region "ConnectingInhibitMessage"
    ''' <summary>
    ''' Builds the message for a 1-based reason code from an entry "ResourceKey:arg1:arg2...". The
    ''' key is resolved in the UI culture, and the remaining terms become the format arguments.
    ''' Codes of 0 or below, or past the end of the list, give an empty string.
    ''' </summary>
    Default Public ReadOnly Property ConnectingInhibitMessage(ByVal reason As Integer) As String
        Get
            Dim msg As String = String.Empty
            Dim uiculture As CultureInfo = My.Application.UICulture
            Dim idx As Integer = reason - 1
            If Not IsNothing(INVInfo.ConnectingInhibitMessage) AndAlso idx >= 0 AndAlso INVInfo.ConnectingInhibitMessage.Length > idx Then
                'Format (ResourceKey:Arg1) 
                'The MessageFormat option is available
                Dim terms As String() = INVInfo.ConnectingInhibitMessage(idx).Split(New Char() {":"c})
                Dim msgTemplate As String = My.Resources.Strings.ResourceManager.GetString(terms(0), uiculture)
                ' An entry without a colon yields a zero-length argument array, so the template is
                ' formatted with no arguments.
                Dim args(terms.Length - 2) As String
                Array.Copy(terms, 1, args, 0, terms.Length - 1)
                msg = String.Format(msgTemplate, args)
            End If
            Return msg
        End Get
    End Property
#End Region

#Region " Internal Hierarchy "
    ''' <summary>
    ''' Holds the level that CreateHierarchy resets to 0 before tracing the relations.
    ''' </summary>
    Public ReadOnly Property TopPriorityLv() As Integer
        Get
            Return topPriorityLevel
        End Get
    End Property

    ''' <summary>
    ''' The getter always builds a new array from the current relations, and an empty one when there
    ''' are none. Assigning to the property has no effect.
    ''' </summary>
    Public Property XmlSerialize() As INVInfoClass.RelationalProperty()
        Get
            Dim rp As INVInfoClass.RelationalProperty() = New INVInfoClass.RelationalProperty() {}
            If relations.Count > 0 Then
                Array.Resize(rp, relations.Count)
                relations.Values.CopyTo(rp, 0)
            End If
            Return rp
        End Get
        Set(ByVal value As INVInfoClass.RelationalProperty())
        End Set
    End Property

    ''' <summary>
    ''' 影響先項目をコレクションとして返す。
    ''' </summary>
    ''' <param name="name"></param>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property UpperTier(ByVal name As String) As String()
        Get
            ' Returns a new array copied from the relation's upper members, so changing the result
            ' does not change the relation.
            Dim val(-1) As String
            Array.Resize(val, relations(name).UpperMembers.Count)
            relations(name).UpperMembers.CopyTo(val, 0)
            Return val
        End Get
    End Property

    ''' <summary>
    ''' 影響を受ける項目(被従属、維持パラメータ)をコレクションとして返す。
    ''' </summary>
    ''' <param name="name"></param>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property LowerTier(ByVal name As String) As String()
        Get
            ' Returns a new array copied from the relation's lower members, so changing the result
            ' does not change the relation.
            Dim val(-1) As String
            Array.Resize(val, relations(name).LowerMembers.Count)
            relations(name).LowerMembers.CopyTo(val, 0)
            Return val
        End Get
    End Property

    ''' <summary>
    ''' 依存関係にループがあればtrue
    ''' </summary>
    ''' <param name="name"></param>
    ''' <value></value>
    ''' <returns></returns>
    Public ReadOnly Property IsRelationLoop(ByVal name As String) As Boolean
        Get
            Return relations(name).IsLoop
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the hierarchy from scratch: it resets the top level, reloads the relational data
    ''' and starts a fresh trace stack. Each of the three trace passes covers every relation before
    ''' the next pass starts, and sorting and loop ids are assigned last.
    ''' </summary>
    Public Sub CreateHierarchy()
        topPriorityLevel = 0
        InitRelationalData()
        tracePath = New Stack(Of INVInfoClass.RelationalProperty)
        For Each rel As INVInfoClass.RelationalProperty In relations.Values
            TraceRelationLoop(rel)
        Next
        For Each rel As INVInfoClass.RelationalProperty In relations.Values
            TraceRelationAffecting(rel)
        Next
        For Each rel As INVInfoClass.RelationalProperty In relations.Values
            TraceRelationLevel(rel)
        Next
        SortMemberListAndSetLoopId()
    End Sub
#End Region

End Class
