' Builds the settings of one analog trace channel from the inverter's trace definition and its
' current parameter values, or copies or blanks them. The reading constructor hands a channel
' number to InitializeMember. It reads the channel-count register first, then the channel's enable
' register, then the source-type register, which chooses between a parameter source and a
' RAM-address source. It then fills size, sign, range, unit and legend for that source. Early
' exits leave isValid False, and only reaching the end of InitializeMember sets it True.
Imports System.Drawing
Imports Draviria.Inverter.Parameter

Namespace Trace.Data
    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class DataSettingChannel
        Public Const TYPE_UNKNOWN As Double = -1

        Public Enabled As Boolean
        ''' <summary>
        ''' Chooses whether the channel samples an inverter parameter or a raw RAM address, and so
        ''' which of Parameter or Address gets filled.
        ''' </summary>
        Public Target As DataTarget
        ''' <summary>
        ''' Register value naming the traced parameter; set only when Target is Parameter.
        ''' </summary>
        Public Parameter As Double
        ''' <summary>
        ''' RAM address built as the high register shifted left 16 bits plus the low register; set
        ''' only for the Address target.
        ''' </summary>
        Public Address As Double
        ''' <summary>
        ''' Raw RAM-type code from its register, read only for the Address target.
        ''' </summary>
        Public Type As Double
        ''' <summary>
        ''' Sample width in bytes: 1, 2 or 4 for the named types, otherwise the traced parameter's
        ''' own size.
        ''' </summary>
        Public DataSize As Double
        Public Sign As Boolean
        ''' <summary>
        ''' True means big-endian ("B") and False little-endian ("L"). Only the Address target
        ''' changes it, so other channels keep True.
        ''' </summary>
        Public Endian As Boolean = True
        Public Legend As String
        Public LineColor As Color
        Public Unit As String
        Public MinValue As Double
        Public MaxValue As Double
        Public DecimalPlaces As Short

        Private mIsValid As Boolean = False
        ''' <summary>
        ''' Set True only when the reading InitializeMember reaches its end. Copies carry the
        ''' source's flag, and callers may overwrite it.
        ''' </summary>
        Public Property isValid() As Boolean
            Get
                Return mIsValid
            End Get
            Set(ByVal value As Boolean)
                mIsValid = value
            End Set
        End Property

        ''' <summary>
        ''' Reads analog channel number from the inverter; number indexes SectChAnalogUnit and is
        ''' compared with the channel count.
        ''' </summary>
        Public Sub New(ByVal number As Integer, ByVal invTraceInfo As InvTraceInfoClass, ByVal dataAccess As DataAccess)
            Call InitializeMember(number, invTraceInfo, dataAccess)
        End Sub
        ''' <summary>
        ''' Field-by-field copy of newValue, including its validity flag; Nothing gives the blank,
        ''' invalid channel.
        ''' </summary>
        Public Sub New(ByVal newValue As DataSettingChannel)
            If (newValue Is Nothing) Then
                Call InitializeMember()
            Else
                With newValue
                    Enabled = .Enabled
                    Target = .Target
                    Parameter = .Parameter
                    Address = .Address
                    Type = .Type
                    DataSize = .DataSize
                    Sign = .Sign
                    Endian = .Endian
                    Legend = .Legend
                    LineColor = .LineColor
                    Unit = .Unit
                    MinValue = .MinValue
                    MaxValue = .MaxValue
                    DecimalPlaces = .DecimalPlaces
                    mIsValid = .isValid
                End With
            End If
        End Sub
        ''' <summary>
        ''' Blank channel with default values, marked invalid.
        ''' </summary>
        Public Sub New()
            Call InitializeMember()
            mIsValid = False
        End Sub

        '=========================================================================================
        '管理パラメータ取得
        '-----------------------------------------------------------------------------------------
        Private Sub InitializeMember(ByVal number As Integer, ByVal invTraceInfo As InvTraceInfoClass, ByVal dataAccess As DataAccess)
            ' Starting invalid means every Exit Sub below leaves the channel flagged as unusable.
            mIsValid = False

            Dim maxChannel As Integer
            Dim sectGeneral As InvTraceInfoClass.Section_General
            Dim paramInfoTbl As INVInfoClass.ParamInfoTbl
            Dim sectChAnalogUnit As InvTraceInfoClass.Section_ChAnalogUnit
            Dim targetFlag As Boolean
            Dim value As Double
            Dim bitmask As Double
            Dim address As Double
            Dim bitmask2 As Double

            ' One table is reused for every GetParam call, so each block must take its values
            ' before the next read overwrites them.
            paramInfoTbl = New INVInfoClass.ParamInfoTbl
            sectGeneral = invTraceInfo.SectGeneral

            '有効チャネル数の取得
            maxChannel = 0
            ' With a count register, its user value is clamped to the register's own range, e.g. 9
            ' with range 1..8 gives 8, and a failed read exits before Enabled is set. Without one,
            ' the number of defined analog units is the count.
            If (sectGeneral.RegName_TraceCountA IsNot Nothing) Then
                If (dataAccess.GetParam(sectGeneral.RegName_TraceCountA.regname, paramInfoTbl) = False) Then
                    Exit Sub
                Else
                    maxChannel = CInt(Math.Min(Math.Max(paramInfoTbl.UserValue, paramInfoTbl.MinValue), paramInfoTbl.MaxValue))
                End If
            Else
                maxChannel = invTraceInfo.SectChAnalogUnit.Count
            End If

            '有効フラグ
            sectChAnalogUnit = invTraceInfo.SectChAnalogUnit.Item(number)
            ' With an enable register, Enabled starts False and turns True only when the value
            ' equals the enable code; the disable code is checked last and wins. Without one,
            ' channels below maxChannel are enabled, e.g. a count of 4 enables numbers 0 to 3.
            If (sectChAnalogUnit.RegName_CH_EnableA IsNot Nothing) Then
                If (dataAccess.GetParam(sectChAnalogUnit.RegName_CH_EnableA.regname, paramInfoTbl) = False) Then
                    ' A failed read leaves the channel disabled and invalid.
                    Enabled = False
                    Exit Sub
                Else
                    Enabled = False
                    If (sectChAnalogUnit.Value_CH_EnableA IsNot Nothing) Then
                        If (paramInfoTbl.UserValue = sectChAnalogUnit.Value_CH_EnableA.value) Then
                            Enabled = True
                        End If
                    End If
                    If (sectChAnalogUnit.Value_CH_DisableA IsNot Nothing) Then
                        If (paramInfoTbl.UserValue = sectChAnalogUnit.Value_CH_DisableA.value) Then
                            Enabled = False
                        End If
                    End If
                End If
            Else
                If (number < maxChannel) Then
                    Enabled = True
                Else
                    Enabled = False
                End If
            End If

            '観測対象
            If (sectChAnalogUnit.RegName_SourceTypeA IsNot Nothing) Then
                If (dataAccess.GetParam(sectChAnalogUnit.RegName_SourceTypeA.regname, paramInfoTbl) = False) Then
                    Exit Sub
                End If

                ' The register value is masked with each entry's bitmask: key 0 selects Parameter,
                ' key 1 selects Address, e.g. value 18 with mask 240 gives 16, which must equal
                ' the entry's value. Key 1 is tested second, so a value matching both ends as
                ' Address; a value matching neither exits invalid.
                targetFlag = False
                If (sectChAnalogUnit.Value_SourceTypeA.ContainsKey(0)) Then
                    value = sectChAnalogUnit.Value_SourceTypeA(0).value
                    bitmask = sectChAnalogUnit.Value_SourceTypeA(0).bitmask
                    If ((CLng(paramInfoTbl.UserValue) And CLng(bitmask)) = value) Then
                        Target = DataTarget.Parameter
                        targetFlag = True
                    End If
                End If
                If (sectChAnalogUnit.Value_SourceTypeA.ContainsKey(1)) Then
                    address = sectChAnalogUnit.Value_SourceTypeA(1).value
                    bitmask2 = sectChAnalogUnit.Value_SourceTypeA(1).bitmask
                    If ((CLng(paramInfoTbl.UserValue) And CLng(bitmask2)) = address) Then
                        Target = DataTarget.Address
                        targetFlag = True
                    End If
                End If
                If (targetFlag = False) Then
                    Exit Sub
                End If
            Else
                ' Without a source-type register, the channel always traces a parameter.
                Target = DataTarget.Parameter
            End If

            '観測対象<パラメータ>
            If (Target = DataTarget.Parameter) Then
                ' The source register's user value identifies which parameter is traced.
                If (dataAccess.GetParam(sectChAnalogUnit.RegName_SourceA.regname, paramInfoTbl) = True) Then
                    Parameter = paramInfoTbl.UserValue

                    Dim paramInfoTbl2 As New INVInfoClass.ParamInfoTbl
                    ' Looks up the traced parameter's description from the register value; if that
                    ' gives no identifier, it retries with the source register's default value.
                    paramInfoTbl2 = dataAccess.mEditingInfo.GetRegToParam(paramInfoTbl.UserValue)
                    If (paramInfoTbl2.Identifier Is Nothing) Then
                        paramInfoTbl2 = dataAccess.mEditingInfo.GetRegToParam(paramInfoTbl.DefaultValue)
                    End If

                    ' A type entry for the parameter's identifier fixes size and sign by name:
                    ' BYTE and CHAR take 1 byte, WORD and SHORT 2, DWORD and LONG 4, and CHAR,
                    ' SHORT and LONG are signed. Any other name, or no entry, takes the
                    ' parameter's size and is signed only when its minimum is below zero.
                    If invTraceInfo.SectChAnalogCommon.Type_SourceA.ContainsKey(paramInfoTbl2.Identifier) Then
                        Select Case invTraceInfo.SectChAnalogCommon.Type_SourceA.Item(paramInfoTbl2.Identifier).type
                            Case "BYTE"
                                DataSize = 1
                                Sign = False
                            Case "CHAR"
                                DataSize = 1
                                Sign = True
                            Case "WORD"
                                DataSize = 2
                                Sign = False
                            Case "SHORT"
                                DataSize = 2
                                Sign = True
                            Case "DWORD"
                                DataSize = 4
                                Sign = False
                            Case "LONG"
                                DataSize = 4
                                Sign = True
                            Case Else
                                DataSize = paramInfoTbl2.Size
                                If (0.0 <= paramInfoTbl2.MinValue) Then
                                    Sign = False
                                Else
                                    Sign = True
                                End If
                        End Select
                    Else
                        DataSize = paramInfoTbl2.Size
                        If (0.0 <= paramInfoTbl2.MinValue) Then
                            Sign = False
                        Else
                            Sign = True
                        End If
                    End If

                    ' Unit, range and decimal places come from the traced parameter, not from the
                    ' source register.
                    Unit = paramInfoTbl2.Unit
                    MinValue = paramInfoTbl2.MinValue
                    MaxValue = paramInfoTbl2.MaxValue

                    Dim i As Integer = 0
                    ' Legend is the display string at the position in Values that matches the
                    ' current user value; with no match, Legend keeps whatever it held.
                    For Each val As Integer In paramInfoTbl.Values
                        If val = paramInfoTbl.UserValue Then
                            Legend = paramInfoTbl.Strings(i)
                            Exit For
                        End If
                        i += 1
                    Next
                    DecimalPlaces = CShort(paramInfoTbl2.DecimalPlaces)
                Else
                    ' A failed source read exits invalid, leaving size, unit and range unset.
                    Exit Sub
                End If
                '観測対象<アドレス>
            ElseIf (Target = DataTarget.Address) Then
                '16bit上位
                Dim paramH As Double = 0.0
                ' A missing register or failed read leaves that half at 0 without invalidating the
                ' channel, e.g. high 2 and low 100 give 2*65536+100 = 131172.
                If Not (sectChAnalogUnit.RegName_RamAddrH Is Nothing) Then
                    If (dataAccess.GetParam(sectChAnalogUnit.RegName_RamAddrH.regname, paramInfoTbl)) Then
                        paramH = (CLng(paramInfoTbl.UserValue) << 16)
                    End If
                End If
                '16bit下位
                Dim paramL As Double = 0.0
                If Not (sectChAnalogUnit.RegName_RamAddrL Is Nothing) Then
                    If (dataAccess.GetParam(sectChAnalogUnit.RegName_RamAddrL.regname, paramInfoTbl)) Then
                        paramL = paramInfoTbl.UserValue
                    End If
                End If
                'アドレス
                Address = paramH + paramL

                'データ型
                If Not (sectChAnalogUnit.RegName_RamType Is Nothing) Then
                    ' A failed read leaves Type unset but continues. The table's current user
                    ' value then selects the Value_RamType entry.
                    If (dataAccess.GetParam(sectChAnalogUnit.RegName_RamType.regname, paramInfoTbl)) Then
                        Type = paramInfoTbl.UserValue
                    End If
                End If

                'サイズ、符号、範囲、エンディアン
                Dim minVal As Double = 0F
                Dim maxVal As Double = 0F

                ' A known type name gives a fixed size, sign and full numeric range, e.g. SHORT
                ' gives 2 bytes, signed, -32768 to 32767. Any other name leaves DataSize and Sign
                ' unchanged and uses 0 to 65535.
                If sectChAnalogUnit.Value_RamType IsNot Nothing Then
                    If sectChAnalogUnit.Value_RamType.Count > 0 Then
                        If sectChAnalogUnit.Value_RamType.ContainsKey(paramInfoTbl.UserValue) Then
                            Select Case sectChAnalogUnit.Value_RamType(paramInfoTbl.UserValue).type
                                Case "BYTE"
                                    DataSize = 1
                                    Sign = False
                                    minVal = 0
                                    maxVal = 255
                                Case "CHAR"
                                    DataSize = 1
                                    Sign = True
                                    minVal = -128
                                    maxVal = 127
                                Case "WORD"
                                    DataSize = 2
                                    Sign = False
                                    minVal = 0
                                    maxVal = 65535
                                Case "SHORT"
                                    DataSize = 2
                                    Sign = True
                                    minVal = -32768
                                    maxVal = 32767
                                Case "DWORD"
                                    DataSize = 4
                                    Sign = False
                                    minVal = 0
                                    maxVal = 4294967295
                                Case "LONG"
                                    DataSize = 4
                                    Sign = True
                                    minVal = -2147483648
                                    maxVal = 2147483647
                                Case Else
                                    minVal = 0
                                    maxVal = 65535
                            End Select

                            ' The range is applied only when the type code is found in
                            ' Value_RamType; otherwise MinValue and MaxValue stay unset.
                            MinValue = minVal
                            MaxValue = maxVal

                            ' Any endian letter other than B or L exits invalid.
                            Select Case sectChAnalogUnit.Value_RamType(paramInfoTbl.UserValue).endian
                                Case "B"
                                    Endian = True
                                Case "L"
                                    Endian = False
                                Case Else
                                    Exit Sub
                            End Select
                        End If
                    End If
                End If

                ' Address channels carry no legend text.
                Legend = String.Empty
            Else
                Exit Sub
            End If

            ' Each channel that gets this far starts with a black trace line.
            LineColor = Color.Black

            mIsValid = True
        End Sub
        ''' <summary>
        ''' Resets every field except Endian to an empty, disabled, invalid state. Endian is not
        ''' touched, so a new instance keeps its initializer value True.
        ''' </summary>
        Private Sub InitializeMember()
            Enabled = False
            Target = DataTarget.Parameter
            Parameter = 0.0
            Address = 0.0
            Type = 0.0

            DataSize = 0.0
            Sign = False
            Legend = String.Empty
            LineColor = Color.Black
            Unit = String.Empty
            MinValue = 0.0
            MaxValue = 0.0
            DecimalPlaces = 0
            mIsValid = False
        End Sub
    End Class
End Namespace
