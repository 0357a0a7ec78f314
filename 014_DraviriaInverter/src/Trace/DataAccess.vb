' Reads, writes and controls trace capture on a connected inverter, and decodes the captured bytes
' into per-sample value and signal arrays. Register names, bit values, channel units and the
' sampling-line layout come from mInvTraceInfo. Parameter metadata and cached values live in
' mEditingInfo, a working copy that UpdateParam pushes back to the shared interface. ReadOnline,
' WriteOnline and WriteOnlineWithBitmask are the only paths to the device, and ReadSetting,
' WriteSetting and the start/stop methods are ordered sequences of those calls. Each start method
' recomputes mUnitSize, which GetTraceData needs to cut the received buffer into lines, so a start
' call must come before data is fetched.
Imports System.Xml
Imports NationalInstruments.UI
Imports NationalInstruments.UI.WindowsForms
Imports Jigfdt.Fdt100
Imports Draviria.Inverter.PdnParser
Imports Draviria.Inverter.InvInfo
Imports Draviria.Inverter.Trace.Data

Namespace Trace

    ''' <summary>
    ''' Class access data's trace from inverter.
    ''' </summary>
    Public Class DataAccess

        ''' <summary>
        ''' Total sample slots per cycle that GetTraceData divides among the data and signal
        ''' channels to size each read request. Changing it changes how many lines one GetTraceData
        ''' call asks the device for.
        ''' </summary>
        Private Const SAMPLECOUNT_PER_CYCLE As UInt16 = 256
        ''' <summary>
        ''' Working copy of the parameter table, filled from the interface's table in the
        ''' constructor. ReadOnline, WriteOnline and SetValue store values here, and UpdateParam
        ''' copies it back to the interface. ReadOnline and WriteOnline look up indexes in the
        ''' interface's table but apply them here, so both tables must keep the same parameter
        ''' order.
        ''' </summary>
        Public mEditingInfo As INVInfoClass
        ''' <summary>
        ''' Trace register map taken from the interface. It holds register names, value/bitmask
        ''' pairs, the per-channel and per-trigger units, and the sampling-data layout that
        ''' GetTraceData walks item by item.
        ''' </summary>
        Public mInvTraceInfo As InvTraceInfoClass
        ''' <summary>
        ''' Flag raised outside this class. StartTrace and StartTrace2nd show the trace-mode update
        ''' message once, after the mode write, and then clear it.
        ''' </summary>
        Public HasDisplayMessage As Boolean

        ''' <summary>
        ''' Connection tagged "Main" from the interface's online list. The constructor chooses it
        ''' and TimerOnlineStatus chooses it again; every device read, write and trace command goes
        ''' through it.
        ''' </summary>
        Dim mDtmCommunication As DtmCommunication = Nothing
        ''' <summary>
        ''' Bytes per sample line. StartTrace, StartTrace2nd and StartReadData set it through
        ''' CalcUnitSize. GetTraceData splits the received buffer by it and returns False while it
        ''' is still 0.
        ''' </summary>
        Dim mUnitSize As UInt16 = 0
        Dim mSampleCountPerTrigger As UInt16 = 0
#Region "[ Property ]"
        ''' <summary>
        ''' True only when a connection was found and it reports Online. ReadOnline and WriteOnline
        ''' refuse to touch the device otherwise.
        ''' </summary>
        Public ReadOnly Property IsConnect() As Boolean
            Get
                If mDtmCommunication Is Nothing Then
                    Return False
                Else
                    If Not mDtmCommunication.Online Then
                        Return False
                    End If
                End If
                Return True
            End Get
        End Property
        Public ReadOnly Property UnitSize() As UInt16
            Get
                Return mUnitSize
            End Get
        End Property
        Public ReadOnly Property SampleCountPerTrigger() As UInt16
            Get
                Return mSampleCountPerTrigger
            End Get
        End Property
#End Region

#Region "[ Instance ]"
        ''' <summary>
        ''' Keeps the interface, builds mEditingInfo as a copy of the interface's current parameter
        ''' table, takes its trace map, and selects the connection tagged "Main". If no connection
        ''' carries that tag, mDtmCommunication stays Nothing until TimerOnlineStatus finds one.
        ''' </summary>
        Public Sub New(ByVal fdtInterface As FdtInterfaceImpl)
            mFdtInterface = fdtInterface
            mEditingInfo = New INVInfoClass(fdtInterface)
            mEditingInfo.DataCopy(fdtInterface.InvInfoCls)
            mInvTraceInfo = fdtInterface.InvTraceInfo

            ' The loop does not stop at the first match, so when several connections carry the
            ' "Main" tag, the last one enumerated is kept.
            For Each dtmCom As DtmCommunication In mFdtInterface.OnlineList.Values
                If dtmCom.Tag = "Main" Then
                    mDtmCommunication = dtmCom
                End If
            Next
            HasDisplayMessage = False
        End Sub
#End Region

#Region "[ External Method ]"
        ''' <summary>
        ''' Full start. It re-reads the formula inputs and recomputes mUnitSize, then drives the
        ''' registers in the order stop, enable, mode, start, and finally sends the start command
        ''' with unit size, buffer size, pack size and trace mode. Each step returns False on
        ''' failure and leaves earlier register writes in place. Only the parameter-read step fills
        ''' errorMessage; later register failures use the popup path of the online helpers.
        ''' </summary>
        Public Function StartTrace(ByVal setting As Data.Setting, ByRef errorMessage As String) As Boolean
            If setting Is Nothing Then
                Return False
            End If

            'Read parameters before start trace
            If Not ReadCalcParameters(setting, errorMessage) Then
                Return False
            End If

            ' Calculate UnitSize by enabled channel, default value of SIGNAL_COUNT as default eight
            mUnitSize = CalcUnitSize(setting)

            'Write trace enable, trace mode and start trace
            Dim traceCount As UInt16
            ' The stop bits go to the start register before the enable and mode writes, so the
            ' trace is stopped while it is being reconfigured. WriteOnlineWithBitmask changes only
            ' the masked bits of that register.
            With mInvTraceInfo.SectGeneral
                If Not WriteOnlineWithBitmask(.RegName_TraceStart.regname, .Value_TraceStop.value, .Value_TraceStop.bitmask, True) Then
                    Return False
                End If
            End With
            ' WriteTraceEnable succeeds without writing anything when no enable register or enable
            ' value is configured.
            If Not WriteTraceEnable(setting) Then
                Return False
            End If
            ' Fails when setting.Mode.TraceMode has no entry in Value_TraceMode, which ends the
            ' start before the start bits are written.
            If Not WriteTraceMode(setting) Then
                Return False
            End If
            ' The message appears after the mode write and before the start bits, once per raised
            ' flag.
            If HasDisplayMessage Then
                setting.ShowMsgUpdateTraceMode()
                HasDisplayMessage = False
            End If
            ' The start bits use the same masked write as the stop bits, into the same register,
            ' and this is the last register step.
            With mInvTraceInfo.SectGeneral
                If Not WriteOnlineWithBitmask(.RegName_TraceStart.regname, .Value_TraceStart.value, .Value_TraceStart.bitmask, True) Then
                    Return False
                End If
            End With
            ' Calculate PackSize by enabled channel, default value of SIGNAL_COUNT as default eight
            ' this method must calculate after Write TraceEnable, TraceMode and TraceStart because Fully Enable or Disable method.
            Dim uPackSize As UInt16 = CalcPackSize(setting)
            ' CalcPackSize yields 0 when no pack-size formula is configured, when the formula or a
            ' parameter lookup fails, or when anything throws. Any of these stops the start here,
            ' after the registers have already been set to running.
            If uPackSize <= 0 Then
                Return False
            End If
            ' The command is sent with the fixed value 1 and a traceCount output that is not used
            ' afterwards. The buffer size comes from Size_TraceBuff, converted to UInt16.
            Return (mDtmCommunication.InvTraceCommandStartTraceA(Me.mUnitSize, CType(Me.mInvTraceInfo.SectGeneral.Size_TraceBuff.size, UInt16), uPackSize, CType(setting.Mode.TraceMode, Byte), 1, traceCount))
        End Function

        ''' <summary>
        ''' Runs the same register sequence as StartTrace: formula inputs, unit size, stop, enable,
        ''' mode, optional message, start. It computes no pack size and sends no trace command, so
        ''' it returns True once the start bits are written.
        ''' </summary>
        Public Function StartTrace2nd(ByVal setting As Data.Setting, ByRef errorMessage As String) As Boolean
            If setting Is Nothing Then
                Return False
            End If

            'Read parameters before start trace
            If Not ReadCalcParameters(setting, errorMessage) Then
                Return False
            End If

            ' Calculate UnitSize by enabled channel, default value of SIGNAL_COUNT as default eight
            mUnitSize = CalcUnitSize(setting)

            'Write trace enable, trace mode and start trace
            With mInvTraceInfo.SectGeneral
                If Not WriteOnlineWithBitmask(.RegName_TraceStart.regname, .Value_TraceStop.value, .Value_TraceStop.bitmask, True) Then
                    Return False
                End If
            End With
            If Not WriteTraceEnable(setting) Then
                Return False
            End If
            If Not WriteTraceMode(setting) Then
                Return False
            End If
            If HasDisplayMessage Then
                setting.ShowMsgUpdateTraceMode()
                HasDisplayMessage = False
            End If
            With mInvTraceInfo.SectGeneral
                If Not WriteOnlineWithBitmask(.RegName_TraceStart.regname, .Value_TraceStart.value, .Value_TraceStart.bitmask, True) Then
                    Return False
                End If
            End With

            Return True
        End Function
        ''' <summary>
        ''' Writes the stop bits to the start register when the general section is valid and defines
        ''' a stop value, then sends the stop command in every case.
        ''' </summary>
        Public Function StopTrace(ByRef errorMessage As String) As Boolean
            Dim ret As Boolean = True
            With mInvTraceInfo.SectGeneral
                If .IsValid Then
                    With mInvTraceInfo.SectGeneral
                        If .Value_TraceStop IsNot Nothing Then
                            If Not WriteOnlineWithBitmask(.RegName_TraceStart.regname, .Value_TraceStop.value, .Value_TraceStop.bitmask, True) Then
                                ret = False
                            End If
                        End If
                    End With
                End If
            End With
            Dim traceCount As UInt16
            ' VB's And does not short-circuit, so the stop command is sent even when the register
            ' write failed. The result is True only if both steps succeeded.
            ret = ret And mDtmCommunication.InvTraceCommandStopTrace(traceCount)
            Return ret
        End Function
        ''' <summary>
        ''' Does only the register half of StopTrace: it writes the stop bits and sends no stop
        ''' command. It also returns True when the section is invalid or has no stop value, since
        ''' nothing is attempted then.
        ''' </summary>
        Public Function StopTrace2nd(ByRef errorMessage As String) As Boolean
            Dim ret As Boolean = True
            With mInvTraceInfo.SectGeneral
                If .IsValid Then
                    With mInvTraceInfo.SectGeneral
                        If .Value_TraceStop IsNot Nothing Then
                            If Not WriteOnlineWithBitmask(.RegName_TraceStart.regname, .Value_TraceStop.value, .Value_TraceStop.bitmask, True) Then
                                ret = False
                            End If
                        End If
                    End With
                End If
            End With


            Return ret
        End Function
        ''' <summary>
        ''' Returns False when the general section is invalid or defines no stop value, and also
        ''' when the read fails or throws.
        ''' </summary>
        Public Function GetTraceState(ByRef state As ULong) As Boolean
            Dim stateNamCommand As Double
            Dim retState As Boolean = False
            Try
                With mInvTraceInfo.SectGeneral
                    If .IsValid Then
                        With mInvTraceInfo.SectGeneral
                            If .Value_TraceStop IsNot Nothing Then
                                If Not ReadOnline(.RegName_TraceStart.regname, stateNamCommand, EnumValueKind.UserRead) Then
                                    Return False
                                End If
                                ' The register is read as a Double, converted to ULong and cut
                                ' down to the bits of the stop bitmask, so state holds only the
                                ' bits the stop value occupies. For example, a read of 0x0105 with
                                ' bitmask 0x00FF gives 0x05.
                                state = CType(stateNamCommand, ULong)
                                state = state And .Value_TraceStop.bitmask
                                retState = True
                            End If
                        End With
                    End If
                End With
            Catch ex As Exception
                SharedResource.trace.TraceEvent(TraceEventType.[Error], 0, ex.Message)
                Return False
            End Try
            Return retState
        End Function
        ''' <summary>
        ''' Sends the B form of the trace command after recomputing mUnitSize and the pack size from
        ''' setting. Unlike StartTrace it writes no trace registers.
        ''' </summary>
        Public Function StartReadData(ByVal setting As Data.Setting, ByRef errorMessage As String) As Boolean
            If setting Is Nothing Then
                Return False
            End If

            'Read parameters before start trace
            If Not ReadCalcParameters(setting, errorMessage) Then
                Return False
            End If

            ' Calculate UnitSize by enabled channel, default value of SIGNAL_COUNT as default eight
            mUnitSize = CalcUnitSize(setting)

            ' Calculate PackSize by enabled channel, default value of SIGNAL_COUNT as default eight
            ' this method must calculate after Write TraceEnable, TraceMode and TraceStart because Fully Enable or Disable method.
            Dim uPackSize As UInt16 = CalcPackSize(setting)
            ' A zero pack size stops here, before the command is sent.
            If uPackSize <= 0 Then
                Return False
            End If
            Dim evtype As UInt16
            ' evtype receives an output from the command that is never examined; only the
            ' command's Boolean result is returned.
            Return (mDtmCommunication.InvTraceCommandStartTraceB(Me.mUnitSize, CType(Me.mInvTraceInfo.SectGeneral.Size_TraceBuff.size, UInt16), uPackSize, CType(setting.Mode.TraceMode, Byte), 1, evtype))
        End Function
        ''' <summary>
        ''' Command-only counterpart of StopTrace2nd: it sends the stop command and writes no
        ''' register.
        ''' </summary>
        Public Function StopReadData(ByRef errorMessage As String) As Boolean
            Dim ret As Boolean = True
            Dim evtype As UInt16
            ret = ret And mDtmCommunication.InvTraceCommandStopTrace(evtype)
            Return ret
        End Function
        ''' <summary>
        ''' Fetches one batch of trace bytes, cuts it into lines of UnitSize bytes and decodes each
        ''' line by walking the sampling layout. Analog items become Doubles in dataList, optionally
        ''' rescaled through their channel formula. Digital items become 0/1 bytes in sigList, and
        ''' dummy items are skipped. On failure the lists may already hold lines decoded before it.
        ''' </summary>
        Public Function GetTraceData(ByVal setting As Data.Setting, ByRef ctrlField As Byte, ByRef dataList As List(Of Double()), ByRef sigList As List(Of Byte())) As Boolean
            If setting Is Nothing Then
                Return False
            End If

            ' This variable is only ever assigned False, so every jump to ReturnEnd returns False.
            Dim RetStatus As Boolean

            Dim uDataReadNum As UInt16 = 0
            Dim ByteAryKumi(-1) As Byte
            Dim ParamOfDataD_Input As INVInfoClass.ParamInfoTbl = Nothing
            Dim ByteAryKumiList As List(Of Byte()) = Nothing
            'Read signal number in packet
            Dim readSize As UInt16 = CType((UnitSize * (SAMPLECOUNT_PER_CYCLE \ (setting.Data.DataCount + setting.Signal.SignalCount))), UInt16)
            ' readSize asks for as many whole lines as the sample slots allow. With UnitSize 9,
            ' DataCount 4 and SignalCount 8, 256 \ 12 = 21 lines, so 189 bytes. Only when more
            ' than 256 channels would give zero lines are two lines requested instead.
            If readSize < UnitSize Then
                readSize = CType((UnitSize * 2), UInt16)
            End If
            ' ctrlField and uDataReadNum come back from the device. uDataReadNum is used as the
            ' count of valid bytes in ByteAryKumi.
            If Not (mDtmCommunication.InvTraceCommandGetTraceData(readSize, ctrlField, uDataReadNum, ByteAryKumi)) Then
                Return False
            End If
            Dim linebytes() As Byte
            Dim ByteAryOneLine() As Byte
            ByteAryKumiList = New List(Of Byte())
            Dim uStartStepCount As UInt16 = 0
            Dim BitCount As Integer
            Dim ByteCount As Integer
            ' The data command has already been sent even when UnitSize is 0; in that case the
            ' received data is discarded here.
            If Me.UnitSize <= 0 Then
                Return False
            End If
            Try
                '総ステップけらか一行分を取得
                While uStartStepCount + UnitSize <= uDataReadNum
                    ' Only complete lines are kept. With 20 bytes and UnitSize 9, two lines are
                    ' copied and the last 2 bytes are dropped; they are not carried into the next
                    ' call.
                    ReDim ByteAryOneLine(UnitSize - 1)
                    Buffer.BlockCopy(ByteAryKumi, uStartStepCount, ByteAryOneLine, 0, UnitSize)
                    uStartStepCount += UnitSize
                    ByteAryKumiList.Add(ByteAryOneLine)
                End While

                'ここからCHデータ分ける
                For Each linebytes In ByteAryKumiList
                    ' Per-line cursor. BitCount is used as the byte offset into linebytes, and
                    ' ByteCount as the bit position inside that byte for digital items.
                    ByteCount = 0
                    BitCount = 0

                    'Declare array to save data & signal
                    Dim dataAry() As Double = Nothing
                    Dim sigAry() As Byte = Nothing
                    Dim dataIndex As Integer = 0
                    Dim sigIndex As Integer = 0

                    'Allocate array with real data & signal number in packet
                    ReDim Preserve dataAry(CInt(setting.Data.DataCount - 1))
                    ' The arrays are sized from DataCount and SignalCount, not from the layout, so
                    ' they must have room for every enabled channel. An index past the end throws
                    ' inside the Try and the call returns False. A count of 0 gives an empty
                    ' array.
                    ReDim sigAry(CInt(setting.Signal.SignalCount - 1))

                    ' The layout order is the byte order of a line: items are consumed in list
                    ' order, and each one may advance the cursor.
                    For Each dataItem In mInvTraceInfo.SectSamplingData.itemList

                        Dim itemDataA = TryCast(dataItem, InvTraceInfoClass.Key_Item_DataA)
                        If itemDataA IsNot Nothing Then

                            'Position increment when bit is aligned at zero
                            If ByteCount <> 0 Then
                                ' An analog item starts on a whole byte, so a partly used signal
                                ' byte is closed first. For example, after three signal bits at
                                ' offset 4, the cursor moves to offset 5 with bit position 0.
                                BitCount += 1
                                ByteCount = 0
                            End If

                            'If setting.Data.Channel isn't enough to check, goto next Key_Item_DataA item
                            If setting.Data.Channels.Count <= itemDataA.ch Then
                                ' A layout item for a channel the setting does not have is skipped
                                ' without moving the cursor, so it takes no bytes in the line.
                                Continue For
                            End If

                            ' For an enabled channel, the code works out its size, sign and
                            ' optional scaling formula, then copies its bytes and decodes them.
                            If setting.Data.Channels(itemDataA.ch).Enabled Then
                                Dim dataNam As String = String.Empty
                                Dim LoopNum As Integer = 1
                                Dim uLength As Integer = 1
                                Dim bSign As Boolean = False
                                Dim regFormula As InvTraceInfoClass.Key_RegnameFormula = Nothing

                                '1.0. Get DataCount data item use PdNParser for related data
                                '1.0. Read ONLINE these data from ParamID
                                '1.1. Convert setting.Data.Channel[0] to SectChAnalogCommon.Value_SourceA[n] to FDTvar CH(n+1)から取得する。速度Ud-01!
                                '     Convert ParamID like "dA-01" to DispParamID like "dA-21"
                                '1.2. Apply Expression "Calc_SourceA[n]" (current ID is source ID) to current value of data item.
                                '1.3. Write decimal point on new MinValue and MaxValue base on current INV.
                                With setting.Data.Channels(itemDataA.ch)

                                    '1.1: Convert setting.Data.Channel to SectChAnalogCommon.Value_SourceA
                                    If .Target = DataTarget.Parameter Then
                                        ' For a parameter source, the channel's parameter number
                                        ' selects the register name in Value_SourceA. That name
                                        ' must exist in the parameter table, and its formula, if
                                        ' any, comes from Calc_SourceA. Address sources get no
                                        ' formula.
                                        dataNam = mInvTraceInfo.SectChAnalogCommon.Value_SourceA(.Parameter).regname
                                        If GetParam(dataNam, ParamOfDataD_Input) Then
                                            mInvTraceInfo.SectChAnalogCommon.Calc_SourceA.TryGetValue(dataNam, regFormula)
                                        Else
                                            RetStatus = False
                                            GoTo ReturnEnd
                                        End If
                                    End If

                                    'Mistake if define size 0 in case of parameter.
                                    'In this case read no of byte is 1st length byte called.
                                    LoopNum = CInt(.DataSize)
                                    ' The channel's DataSize chooses the decode width below
                                    ' (LoopNum) and is also the default number of bytes taken from
                                    ' the line (uLength).
                                    uLength = LoopNum
                                    bSign = .Sign
                                End With

                                ' A layout item with a size of at least 1 overrides only the
                                ' number of bytes taken; the decode width still follows DataSize.
                                If itemDataA.size >= 1 Then
                                    uLength = itemDataA.size
                                End If

                                ' The field must end inside the line; otherwise decoding stops and
                                ' the call returns False.
                                If (BitCount + uLength) > Me.UnitSize Then
                                    'error DATAレングスのサイズ不足　エラー
                                    RetStatus = False
                                    GoTo ReturnEnd
                                End If

                                ' temp holds only this field's bytes, so it can be reversed and
                                ' passed to BitConverter at offset 0.
                                Dim temp As Byte() = New Byte(uLength - 1) {}
                                Buffer.BlockCopy(linebytes, BitCount, temp, 0, uLength)

                                '1.3: Convert data's lowest to highest. LSB=0>---0-----0<MSB.
                                If itemDataA.endian = "MSB" Then
                                    'Byte array order low to high
                                    Array.Reverse(temp)
                                End If

                                'Read no of byte is 1st length byte called.
                                Select Case LoopNum
                                    ' Decodes by width: 1, 2, 4 or 8 bytes, signed or unsigned.
                                    ' Any other DataSize leaves this slot at 0 while the cursor
                                    ' still advances. BitConverter reads in the host's byte order,
                                    ' which is why MSB fields were reversed above.
                                    Case 1
                                        If bSign = True Then
                                            ' Signed bytes are converted by hand: 200 becomes 200
                                            ' - 256 = -56, while 100 stays 100.
                                            dataAry(dataIndex) = If(temp(0) > 127, CInt(temp(0)) - 256, CInt(temp(0)))
                                        Else
                                            dataAry(dataIndex) = temp(0)
                                        End If
                                    Case 2
                                        If bSign = True Then
                                            ' On a little-endian host, the bytes {0xFE, 0xFF} give
                                            ' -2 as signed or 65534 as unsigned.
                                            dataAry(dataIndex) = BitConverter.ToInt16(temp, 0)
                                        Else
                                            dataAry(dataIndex) = BitConverter.ToUInt16(temp, 0)
                                        End If

                                    Case 4
                                        If bSign = True Then
                                            dataAry(dataIndex) = BitConverter.ToInt32(temp, 0)
                                        Else
                                            dataAry(dataIndex) = BitConverter.ToUInt32(temp, 0)
                                        End If

                                    Case 8
                                        If bSign = True Then
                                            dataAry(dataIndex) = BitConverter.ToInt64(temp, 0)
                                        Else
                                            dataAry(dataIndex) = BitConverter.ToUInt64(temp, 0)
                                        End If
                                End Select

                                'Apply Expression "Calc_SourceA[n]" (current ID is source ID) to current value of data item.
                                'Examples: strFormula = dA-02 "return (([dA-02]*[CurrentND]*10000+8192)/8192);"
                                'Examples: strFormula = dA-18 "fver00 = ([UC-97] == 1) ? 400 : 200;fver01 = ([dA01-8] * 86602 + pow(2,32) -1)/pow(2,32);return ((fver01 * fver00 + 10000) / 10000);"
                                If (regFormula IsNot Nothing) Then
                                    ' The raw value replaces the channel's own bracketed token.
                                    ' For example, "return ([dA-17]/10);" with raw 123 becomes
                                    ' "return (123/10);" and evaluates to 12.3.
                                    Dim realFormula As String = CStr(regFormula.formula)
                                    realFormula = realFormula.Replace(String.Format("[{0}]", dataNam), dataAry(dataIndex).ToString())

                                    Dim value As Double = 0.0
                                    Dim lstParam As Dictionary(Of String, String) = Nothing
                                    ' The remaining bracketed tokens are gathered into lstParam.
                                    ' Each one is then filled with that parameter's stored
                                    ' ReadValue, written as invariant-culture text.
                                    PdnParser.PdnParser.CollectParameter(realFormula, lstParam)
                                    If lstParam IsNot Nothing Then
                                        ' Keys are copied into a list first, because assigning
                                        ' lstParam(param) while enumerating lstParam.Keys would
                                        ' invalidate the enumerator.
                                        Dim lstKey As New List(Of String)
                                        For Each key As String In lstParam.Keys
                                            lstKey.Add(key.ToString())
                                        Next
                                        For Each param As String In lstKey
                                            Dim pInfo As INVInfoClass.ParamInfoTbl = Nothing
                                            ' A token that is not in the parameter table aborts
                                            ' the whole call with False.
                                            If Not GetParam(param, pInfo) Then
                                                RetStatus = False
                                                GoTo ReturnEnd
                                            End If
                                            'Related values are written with the invariant culture, ex +1.23456789E-03
                                            lstParam(param) = pInfo.ReadValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
                                        Next
                                        realFormula = PdnParser.PdnParser.ReplaceParameter(realFormula, lstParam)
                                    End If
                                    ' Interpret returns 0 on success; any other code aborts the
                                    ' call. On success the evaluated value replaces the raw one.
                                    If PdnParser.PdnParser.Interpret(realFormula, value) <> 0 Then
                                        RetStatus = False
                                        GoTo ReturnEnd
                                    End If
                                    dataAry(dataIndex) = value
                                End If
                                ' The cursor moves past the field, and the next value slot is used
                                ' only for enabled channels.
                                BitCount += uLength
                                dataIndex += 1
                            Else
                                'If Channel isn't enabled set index by data size
                                If String.Compare(itemDataA.opt, "Optional", True) <> 0 Then
                                    ' A disabled channel whose opt is not "Optional" (compared
                                    ' ignoring case) still takes space: the cursor advances by
                                    ' size - 1 bytes. A disabled optional item takes no space.
                                    BitCount += (itemDataA.size - 1)
                                End If
                            End If
                        Else
                            ' Not an analog item: the code tries a digital item, then a dummy. Any
                            ' other item type is ignored and takes no space.
                            Dim itemDataD As InvTraceInfoClass.Key_Item_DataD = TryCast(dataItem, InvTraceInfoClass.Key_Item_DataD)

                            'If setting.Signal.Channel isn't enough to check, goto next Key_Item_DataD item
                            If itemDataD IsNot Nothing AndAlso setting.Signal.Channels.Count <= itemDataD.ch Then
                                ' A digital item for a signal channel the setting does not have is
                                ' skipped, and no bit is consumed.
                                Continue For
                            End If

                            If itemDataD IsNot Nothing Then
                                If setting.Signal.Channels(itemDataD.ch).Enabled Then
                                    ' Reads one bit, least significant first. With byte 0b00000101
                                    ' and bit position 2, (5 >> 2) And 1 = 1.
                                    sigAry(sigIndex) = CType(((linebytes(BitCount) >> (ByteCount And 7)) And 1), Byte)
                                    ByteCount += 1
                                    ' After eight bits the cursor moves to the next byte. So eight
                                    ' signals share one byte, which matches the (SignalCount + 7)
                                    ' \ 8 bytes that CalcUnitSize reserves.
                                    If ByteCount >= 8 Then
                                        BitCount += 1
                                        ByteCount = 0
                                    End If
                                    sigIndex += 1
                                Else
                                    ' A disabled signal that is not optional still consumes its
                                    ' bit, so the following signals keep their positions.
                                    If String.Compare(itemDataD.opt, "Optional", True) <> 0 Then
                                        ByteCount += 1
                                        If ByteCount >= 8 Then
                                            BitCount += 1
                                            ByteCount = 0
                                        End If
                                    End If
                                End If
                            Else
                                ' Dummy items pad the line: they first close any partly used
                                ' signal byte, then skip size - 1 bytes.
                                Dim itemDummy As InvTraceInfoClass.Key_Item_Dummy = TryCast(dataItem, InvTraceInfoClass.Key_Item_Dummy)
                                If itemDummy IsNot Nothing Then
                                    If ByteCount <> 0 Then
                                        BitCount += 1
                                        ByteCount = 0
                                    End If
                                    BitCount += (itemDummy.size - 1)
                                End If
                            End If
                        End If

                        ' If the cursor has run past the line, the rest of the layout is skipped
                        ' for this line. The arrays decoded so far are still added.
                        If BitCount > Me.UnitSize Then
                            'error ラインの総バイト数足りない エラー
                            Exit For
                        End If
                    Next
                    If dataAry IsNot Nothing Then
                        ' Results are appended to the caller's lists, which must already exist;
                        ' their earlier contents are kept.
                        dataList.Add(dataAry)
                    End If
                    If sigAry IsNot Nothing Then
                        sigList.Add(sigAry)
                    End If
                Next
            Catch ex As Exception
                ' Any exception, such as an index past an array end or a parameter number missing
                ' from Value_SourceA, is logged and turned into False.
                SharedResource.trace.TraceEvent(TraceEventType.[Error], 0, ex.Message)
                RetStatus = False
                GoTo ReturnEnd
            End Try

            ' Reached when every line was processed without a jump to ReturnEnd.
            Return True

ReturnEnd:
            ' Failure exit; RetStatus is False here on every path.
            Return RetStatus

        End Function
        ''' <summary>
        ''' Reads the trace-mode register and maps the raw value to a mode through
        ''' outSetting.ToPdnTraceMode. An unmapped value sets TraceMode to -1, refreshes the mode
        ''' text, marks the mode invalid, and fills errorMessage with the register name and value.
        ''' </summary>
        Public Function ReadSettingTraceMode(ByRef outSetting As Data.Setting, ByRef errorMessage As String) As Boolean
            If outSetting Is Nothing Then
                Return False
            End If

            Dim tmpValue As Double = 0.0
            With mInvTraceInfo.SectGeneral
                'read TraceMode
                If Not .IsValid Then
                    Return False
                End If
                ' A failed read returns False without changing outSetting.Mode.
                If Not ReadOnline(.RegName_TraceMode.regname, tmpValue, EnumValueKind.UserRead) Then
                    Return False
                Else
                    Dim mode As Data.Modes = outSetting.ToPdnTraceMode(tmpValue)
                    If mode = Data.Modes.Notdefined Then
                        outSetting.Mode.TraceMode = -1
                        outSetting.Mode.SetTraceModeText()
                        outSetting.Mode.isValid = False
                        errorMessage = String.Format(My.Resources.Strings.TraceParamInvalidOrUnsupport, .RegName_TraceMode.regname, tmpValue)
                        Return False
                    End If
                    outSetting.Mode.TraceMode = mode
                    outSetting.Mode.SetTraceModeText()
                    outSetting.Mode.isValid = True
                End If
            End With

            Return True
        End Function
        ''' <summary>
        ''' Rebuilds outSetting from the device in this order: sampling interval, analog channels,
        ''' signal channels, trigger condition, trigger units. Structural problems, such as an
        ''' invalid section, an unknown source type or a missing parameter, return False at once and
        ''' leave outSetting partly updated. A failed optional read leaves that field as it was.
        ''' outSetting's channel and unit lists must be at least as long as the matching sections.
        ''' </summary>
        Public Function ReadSetting(ByRef outSetting As Data.Setting, ByRef errorMessage As String) As Boolean
            If outSetting Is Nothing Then
                Return False
            End If

            Dim tmpValue As Double = 0.0
            Dim NotSupportTraceCount As Boolean
            Dim normalizaedChCount As Integer
            With mInvTraceInfo.SectGeneral
                'read TraceCycle
                If Not .IsValid Then
                    Return False
                End If
                ' Interval stays unchanged when the read fails, yet Sampling is marked valid below
                ' regardless.
                If ReadOnline(.RegName_TraceCycle.regname, tmpValue, EnumValueKind.UserRead) Then
                    outSetting.Sampling.Interval = tmpValue
                    outSetting.Sampling.SetIntervalTextTime(Me.mInvTraceInfo, Me)

                End If

                outSetting.Sampling.isValid = True

                'read TraceCountA if avalible
                NotSupportTraceCount = False
                normalizaedChCount = 0
                ' Without a TraceCountA register, DataCount is later replaced by the number of
                ' channels counted as enabled.
                If .RegName_TraceCountA IsNot Nothing Then
                    If ReadOnline(.RegName_TraceCountA.regname, tmpValue, EnumValueKind.UserRead) Then
                        outSetting.Data.DataCount = tmpValue
                    End If
                Else
                    NotSupportTraceCount = True
                End If
            End With


            With mInvTraceInfo.SectChAnalogUnit
                ' Channels are matched to units by index, and an invalid unit aborts the whole
                ' read.
                For i As Integer = 0 To .Count - 1

                    Dim current As Data.DataSettingChannel

                    If .Item(i).IsValid = False Then
                        Return False
                    End If

                    With .Item(i)
                        'read CH_EnableA if avalible
                        current = outSetting.Data.Channels(i)
                        ' Enable state comes from the first rule that applies. First, the
                        ' channel's own enable register is compared with Value_CH_EnableA.value.
                        ' Second, all channels are enabled when there is no TraceCountA register.
                        ' Otherwise the first DataCount channels are enabled. A failed
                        ' enable-register read leaves Enabled as it was.
                        If .RegName_CH_EnableA IsNot Nothing Then
                            If ReadOnline(.RegName_CH_EnableA.regname, tmpValue, EnumValueKind.UserRead) Then
                                If .Value_CH_EnableA.value = tmpValue Then
                                    current.Enabled = True
                                    normalizaedChCount += 1
                                Else
                                    current.Enabled = False
                                End If
                            End If
                            'while TraceCountA is not avalible  all channel is enabled
                        ElseIf mInvTraceInfo.SectGeneral.RegName_TraceCountA Is Nothing Then
                            current.Enabled = True
                            normalizaedChCount += 1
                            'TraceCountA is over i, It is enabled
                        ElseIf i < outSetting.Data.DataCount Then

                            ' With DataCount 3, channels 0, 1 and 2 are enabled and the rest
                            ' disabled. This branch does not add to normalizaedChCount, because
                            ' DataCount is already known.
                            current.Enabled = True
                            'TraceCountA is not over i, It is disabled
                        Else
                            current.Enabled = False
                        End If

                        ' Both Value_SourceTypeA entries must be configured: key 0 tested as
                        ' parameter and key 1 as address. If either is missing, the channel target
                        ' becomes Notdefined and the read fails with a message.
                        If .RegName_SourceTypeA IsNot Nothing Then
                            If Not ReadOnline(.RegName_SourceTypeA.regname, tmpValue, EnumValueKind.UserRead) Then
                                Return False
                            End If
                            'if source is parameter
                            If Not .Value_SourceTypeA.ContainsKey(0.0) Then
                                current.Target = DataTarget.Notdefined
                                errorMessage = String.Format(My.Resources.Strings.TraceParamInvalidOrUnsupport, .RegName_SourceTypeA.regname, tmpValue)
                                Return False
                            End If
                            'if source is address
                            If Not .Value_SourceTypeA.ContainsKey(1.0) Then
                                current.Target = DataTarget.Notdefined
                                errorMessage = String.Format(My.Resources.Strings.TraceParamInvalidOrUnsupport, .RegName_SourceTypeA.regname, tmpValue)
                                Return False
                            End If
                            Dim maskParam As Double = .Value_SourceTypeA(0.0).value
                            Dim bitmaskParam As Double = .Value_SourceTypeA(0.0).bitmask
                            Dim maskAddr As Double = .Value_SourceTypeA(1.0).value
                            Dim bitmaskAddr As Double = .Value_SourceTypeA(1.0).bitmask
                            ' The raw value is tested against each entry's value under that
                            ' entry's bitmask, parameter first. With parameter 0/mask 2 and
                            ' address 2/mask 2, a read of 3 gives 3 And 2 = 2, so the channel is
                            ' an address source. A value matching neither entry fails the whole
                            ' read.
                            If (CLng(tmpValue) And CLng(bitmaskParam)) = maskParam Then
                                current.Target = DataTarget.Parameter
                            ElseIf (CLng(tmpValue) And CLng(bitmaskAddr)) = maskAddr Then
                                current.Target = DataTarget.Address
                            Else
                                Return False
                            End If
                        Else
                            ' With no source-type register, the channel can only be a parameter
                            ' source.
                            current.Target = DataTarget.Parameter
                        End If

                        If (current.Target = DataTarget.Parameter) Then
                            Dim pInfo As New INVInfoClass.ParamInfoTbl
                            ' The source register holds the parameter number. It is stored in
                            ' current.Parameter and resolved through GetRegToParam below; a
                            ' missing Identifier means the number is unknown.
                            If ReadOnline(.RegName_SourceA.regname, tmpValue, EnumValueKind.UserRead) Then
                                current.Parameter = tmpValue
                            Else
                                Return False
                            End If
                            ' Call function "GetRegToParam"
                            pInfo = mEditingInfo.GetRegToParam(tmpValue)
                            If pInfo.Identifier Is Nothing Then
                                errorMessage = String.Format(My.Resources.Strings.TraceParamInvalidOrUnsupport, .RegName_SourceA.regname, tmpValue)
                                Return False
                            End If

                            ' From returns parameter value to check ParameterType
                            current.DataSize = pInfo.Size

                            ' Sign is first set from the parameter's range, where a negative
                            ' minimum means signed, and DataSize from its size. A Type_SourceA
                            ' entry for the parameter replaces both.
                            If pInfo.MinValue >= 0 Then
                                current.Sign = False
                            Else
                                current.Sign = True
                            End If

                            ' Type names map to byte widths and signedness. BYTE, WORD and DWORD
                            ' are unsigned 1, 2 and 4 bytes; CHAR, SHORT and LONG are signed 1, 2
                            ' and 4 bytes. Other names keep the values taken from the parameter.
                            If mInvTraceInfo.SectChAnalogCommon.Type_SourceA.ContainsKey(pInfo.Identifier) Then
                                Dim regTypeValues As InvTraceInfoClass.Key_RegnameType = mInvTraceInfo.SectChAnalogCommon.Type_SourceA(pInfo.Identifier)
                                Select Case regTypeValues.type
                                    Case "BYTE"
                                        current.Sign = False
                                        current.DataSize = 1
                                    Case "WORD"
                                        current.Sign = False
                                        current.DataSize = 2
                                    Case "DWORD"
                                        current.Sign = False
                                        current.DataSize = 4
                                    Case "CHAR"
                                        current.Sign = True
                                        current.DataSize = 1
                                    Case "SHORT"
                                        current.Sign = True
                                        current.DataSize = 2
                                    Case "LONG"
                                        current.Sign = True
                                        current.DataSize = 4
                                End Select
                            End If

                            'channel "Unit of live data value-Text are displayed different from INV screen
                            'So, it is decided to use same as INV.
                            current.Unit = pInfo.Unit

                            current.MinValue = pInfo.MinValue
                            current.MaxValue = pInfo.MaxValue
                            current.DecimalPlaces = pInfo.DecimalPlaces
                            ' The legend is looked up in the value list of the source register
                            ' itself, using the parameter number just read. If that register is
                            ' not in the table, pInfo remains the GetRegToParam result for the
                            ' lookup below.
                            GetParam(.RegName_SourceA.regname, pInfo)
                            Dim cmbIndex As Integer = pInfo.GetValueIndex(CInt(tmpValue))
                            If (cmbIndex <> -1) Then
                                Dim cmbText As String = pInfo.ValueStrings(cmbIndex)
                                ' For a text such as "12:Speed", the piece after the first colon,
                                ' "Speed", becomes the legend. Text without a colon is used whole.
                                If cmbText.IndexOf(":") >= 0 Then
                                    Dim cmbstr As String() = cmbText.Split(":"c)
                                    current.Legend = cmbstr(1)
                                Else
                                    current.Legend = cmbText
                                End If
                            Else
                                current.Legend = String.Empty
                            End If

                        ElseIf (current.Target = DataTarget.Address) Then

                            'read RamAddr/RamAddrC/RamAddrD if avalible
                            Dim AddressH As Double = 0.0
                            ' For address sources, the high register is shifted up 16 bits and
                            ' added to the low register. A register that is not configured
                            ' contributes 255 as it stands; a failed read contributes 0.
                            If .RegName_RamAddrH IsNot Nothing Then
                                If ReadOnline(.RegName_RamAddrH.regname, tmpValue, EnumValueKind.UserRead) Then
                                    AddressH = CLng(tmpValue) << 16
                                End If
                            Else
                                AddressH = 255
                            End If
                            Dim AddressL As Double = 0.0
                            If .RegName_RamAddrL IsNot Nothing Then
                                If ReadOnline(.RegName_RamAddrL.regname, tmpValue, EnumValueKind.UserRead) Then
                                    AddressL = tmpValue
                                End If
                            Else
                                AddressL = 255
                            End If
                            ' With high 0x12 and low 0x3456, the address is (0x12 << 16) + 0x3456
                            ' = 0x123456.
                            current.Address = AddressH + AddressL
                            ' An out-of-range address fails with a message that shows both
                            ' register names and both halves in hex, with the high half shifted
                            ' back down.
                            If .Range_RamAddr IsNot Nothing Then
                                If Not .CheckRamAddr(current.Address) Then
                                    Dim errParam As String = .RegName_RamAddrH.regname + "/" + .RegName_RamAddrL.regname
                                    Dim errValue As String = "0x" + Hex(CLng(AddressH) >> 16) + "/0x" + Hex(AddressL)
                                    errorMessage = String.Format(My.Resources.Strings.TraceParamInvalidOrUnsupport, errParam, errValue)
                                    Return False
                                End If
                            End If
                            ' The type lookup below keys on tmpValue. It reflects the RamType
                            ' register only when that read ran and succeeded; otherwise it holds
                            ' the value last read for this channel.
                            If .RegName_RamType IsNot Nothing Then
                                If ReadOnline(.RegName_RamType.regname, tmpValue, EnumValueKind.UserRead) Then
                                    current.Type = tmpValue
                                End If
                            End If
                            If (.Value_RamType IsNot Nothing) AndAlso (.Value_RamType IsNot Nothing) AndAlso (.Value_RamType.Count > 0) AndAlso .Value_RamType.ContainsKey(tmpValue) Then
                                Dim MinValue As Double = 0.0 : Dim MaxValue As Double = 0.0
                                If .Value_RamType IsNot Nothing Then
                                    ' Each type fixes the byte width, the sign and the full
                                    ' numeric range of that width; for example, SHORT gives 2
                                    ' bytes, signed, -32768 to 32767. An unknown type keeps
                                    ' DataSize and Sign and uses 0 to 65535.
                                    Select Case .Value_RamType(tmpValue).type
                                        Case "BYTE"
                                            current.DataSize = 1
                                            current.Sign = False
                                            MinValue = 0
                                            MaxValue = 255
                                        Case "CHAR"
                                            current.DataSize = 1
                                            current.Sign = True
                                            MinValue = -128
                                            MaxValue = 127
                                        Case "WORD"
                                            current.DataSize = 2
                                            current.Sign = False
                                            MinValue = 0
                                            MaxValue = 65535
                                        Case "SHORT"
                                            current.DataSize = 2
                                            current.Sign = True
                                            MinValue = -32768
                                            MaxValue = 32767
                                        Case "DWORD"
                                            current.DataSize = 4
                                            current.Sign = False
                                            MinValue = 0
                                            MaxValue = 4294967295
                                        Case "LONG"
                                            current.DataSize = 4
                                            current.Sign = True
                                            MinValue = -2147483648
                                            MaxValue = 2147483647
                                        Case Else
                                            MinValue = 0
                                            MaxValue = 65535
                                    End Select
                                    current.MinValue = MinValue
                                    current.MaxValue = MaxValue
                                    ' Endian "B" sets Endian to True and "L" sets it to False; any
                                    ' other letter fails the whole read.
                                    Select Case .Value_RamType(tmpValue).endian
                                        Case "B"
                                            'highest to lowest
                                            current.Endian = True
                                        Case "L"
                                            'lowest to highest
                                            current.Endian = False
                                        Case Else
                                            Return False
                                    End Select

                                End If
                                ' The legend shows the address in hex with the low half padded to
                                ' four digits: high 0x12 and low 0x56 give "0x120056". Unit and
                                ' legend are set only when the type was found in Value_RamType.
                                current.Unit = "(None)"
                                current.Legend = "0x" + Hex(CLng(AddressH) >> 16) + Hex(AddressL).PadLeft(4, "0"c)
                            End If
                        Else
                            Return False
                        End If
                        ' Reached only when the channel's target was Parameter or Address; a
                        ' Notdefined target has already returned False.
                        current.isValid = True
                    End With
                Next
            End With
            If (NotSupportTraceCount) Then
                ' DataCount is taken from the channels counted as enabled only when the device has
                ' no TraceCountA register.
                outSetting.Data.DataCount = normalizaedChCount
            End If
            outSetting.Data.isValid = True
            Dim NotSupportSignalCount As Boolean = False
            Dim realSignalCount As Integer = 0

            ' Signal count and signal channels follow the same pattern as the analog side, with
            ' TraceCountD and CH_EnableD in place of TraceCountA and CH_EnableA.
            With mInvTraceInfo.SectGeneral
                'read TraceCountD if avalible
                If .RegName_TraceCountD IsNot Nothing Then
                    If ReadOnline(.RegName_TraceCountD.regname, tmpValue, EnumValueKind.UserRead) Then
                        outSetting.Signal.SignalCount = tmpValue
                    End If
                Else
                    NotSupportSignalCount = True
                End If
            End With
            With mInvTraceInfo.SectChDigitalUnit
                For i As Integer = 0 To .Count - 1
                    If .Item(i).IsValid = False Then
                        Return False
                    End If
                    With .Item(i)

                        'read CH_EnableD if avalible
                        Dim current As Data.SignalSettingChannel
                        current = outSetting.Signal.Channels(i)
                        If .RegName_CH_EnableD IsNot Nothing Then
                            If ReadOnline(.RegName_CH_EnableD.regname, tmpValue, EnumValueKind.UserRead) Then
                                If .Value_CH_EnableD.value = tmpValue Then
                                    current.Enabled = True
                                    realSignalCount += 1
                                Else
                                    current.Enabled = False
                                End If
                            End If
                            'while TraceCountD is not avalible  all channel is enabled
                        ElseIf mInvTraceInfo.SectGeneral.RegName_TraceCountD Is Nothing Then
                            current.Enabled = True
                            realSignalCount += 1
                            'TraceCountD is over i, It is enabled
                        ElseIf i < outSetting.Signal.SignalCount Then
                            current.Enabled = True
                            'TraceCountD is not over i, It is disabled
                        Else
                            current.Enabled = False
                        End If

                        'If RegName_DIO is avaible, select case use it 
                        If .RegName_DIO IsNot Nothing Then
                            ' The direction register is tested under Value_DIO_Input's bitmask
                            ' first, then under Value_DIO_Output's. A value matching neither fails
                            ' the read. Without this register, the channel is an input.
                            If Not ReadOnline(.RegName_DIO.regname, tmpValue, EnumValueKind.UserRead) Then
                                Return False
                            End If
                            Dim maskParam As Double = .Value_DIO_Input.value
                            Dim bitmaskParam As Double = .Value_DIO_Input.bitmask
                            Dim maskAddr As Double = .Value_DIO_Output.value
                            Dim bitmaskAddr As Double = .Value_DIO_Output.bitmask
                            If (CLng(tmpValue) And CLng(bitmaskParam)) = maskParam Then
                                current.IO = IOType.Input
                            ElseIf (CLng(tmpValue) And CLng(bitmaskAddr)) = maskAddr Then
                                current.IO = IOType.Output
                            Else
                                Return False
                            End If
                        Else
                            current.IO = IOType.Input
                        End If

                        Dim param As INVInfoClass.ParamInfoTbl = Nothing
                        If current.IO = IOType.Input Then
                            'digital signal(input)
                            If (Me.GetParam(.RegName_SourceD_Input.regname, param)) Then
                                Dim legend As Object
                                If ReadOnline(.RegName_SourceD_Input.regname, tmpValue, EnumValueKind.UserRead) Then

                                    'record terminal
                                    current.Terminal = tmpValue
                                End If

                                ' The legend is the value text whose entry matches the terminal
                                ' number, used whole without splitting on a colon. If the terminal
                                ' read failed, tmpValue still holds an earlier read value.
                                legend = param.GetValueIndex(CInt(tmpValue))

                                If legend = -1 Then
                                    current.Legend = String.Empty
                                Else
                                    current.Legend = param.ValueStrings(CInt(legend))
                                End If
                            End If

                        ElseIf current.IO = IOType.Output Then
                            'digital signal(output)
                            If Me.GetParam(.RegName_SourceD_Output.regname, param) Then
                                Dim legend As Object
                                If ReadOnline(.RegName_SourceD_Output.regname, tmpValue, EnumValueKind.UserRead) Then

                                    'record terminal
                                    current.Terminal = tmpValue
                                End If

                                legend = param.GetValueIndex(CInt(tmpValue))

                                If legend = -1 Then
                                    current.Legend = String.Empty
                                Else
                                    current.Legend = param.ValueStrings(CInt(legend))
                                End If
                            End If
                        Else
                            Return False
                        End If

                        current.isValid = True
                    End With

                Next
            End With
            ' SignalCount is taken from the signals counted as enabled only when the device has no
            ' TraceCountD register.
            If (NotSupportSignalCount) Then
                outSetting.Signal.SignalCount = realSignalCount
            End If
            outSetting.Signal.isValid = True

            ' The trigger section must be valid. Condition and pre-trigger point are read when
            ' possible and left unchanged otherwise.
            With mInvTraceInfo.SectTriggerConv
                'read TriggerCondition if avalible
                If Not (.IsValid) Then
                    Return False
                End If
                If ReadOnline(.RegName_TriggerCondition.regname, tmpValue, EnumValueKind.UserRead) Then
                    outSetting.Trigger.Condition = tmpValue
                End If
                If ReadOnline(.RegName_PreTrigger.regname, tmpValue, EnumValueKind.UserRead) Then
                    outSetting.Trigger.Point = tmpValue
                End If

            End With

            'read trigger unit
            With mInvTraceInfo.SectTriggerUnit
                ' Each unit's selection value chooses its source kind through Item_TriggerSelect:
                ' type 0 is analog, 1 is digital and 2 is trip; any other type fails the read. The
                ' lookup uses tmpValue even if the selection read failed.
                For i As Integer = 0 To .Count - 1
                    If Not .Item(i).IsValid Then
                        Return False
                    End If
                    With .Item(i)
                        Dim ParaTrigUnit As Data.TriggerSettingUnit
                        ParaTrigUnit = outSetting.Trigger.Units(i)

                        If ReadOnline(.RegName_TriggerSelect.regname, tmpValue, EnumValueKind.UserRead) Then
                            ParaTrigUnit.Selection = tmpValue
                        End If

                        Dim triggerType As TriggerSrcType = TriggerSrcType.Analog

                        Select Case .Item_TriggerSelect(tmpValue).type
                            Case 0
                                triggerType = TriggerSrcType.Analog
                            Case 1
                                triggerType = TriggerSrcType.Digital
                            Case 2
                                triggerType = TriggerSrcType.Trip
                            Case Else
                                Return False
                        End Select

                        ' Analog triggers read action and level, digital triggers read only
                        ' action, and trip triggers read nothing further.
                        If triggerType = TriggerSrcType.Analog Then
                            'read TriggerLevel if avalible
                            If .RegName_TriggerActionA IsNot Nothing Then
                                If ReadOnline(.RegName_TriggerActionA.regname, tmpValue, EnumValueKind.UserRead) Then
                                    ParaTrigUnit.Action = tmpValue
                                End If
                            End If
                            If .RegName_TriggerLevel IsNot Nothing Then
                                If ReadOnline(.RegName_TriggerLevel.regname, tmpValue, EnumValueKind.UserRead) Then
                                    ParaTrigUnit.Level = tmpValue
                                End If
                            End If

                        ElseIf triggerType = TriggerSrcType.Digital Then
                            'read TriggerAction if avalible
                            If .RegName_TriggerActionD IsNot Nothing Then
                                If ReadOnline(.RegName_TriggerActionD.regname, tmpValue, EnumValueKind.UserRead) Then
                                    ParaTrigUnit.Action = tmpValue
                                End If
                            End If

                        ElseIf triggerType = TriggerSrcType.Trip Then

                            'nothing
                        Else
                            Return False
                        End If
                        ParaTrigUnit.isValid = True
                    End With
                Next
            End With
            outSetting.Trigger.isValid = True

            Return True
        End Function
        ''' <summary>
        ''' Writes the whole configuration in a fixed order: analog channels and their count,
        ''' digital channels and their count, trigger units, trigger condition and pre-trigger,
        ''' sampling cycle, and last the trace mode. The first failure returns False, and earlier
        ''' writes stay on the device. Nothing is started here.
        ''' </summary>
        Public Function WriteSetting(ByRef inSetting As Data.Setting) As Boolean
            If inSetting Is Nothing Then
                Return False
            End If

            'Call 3.3.1 to check valid
            'write trace mode
            If Not WriteAnalogChannel(inSetting) Then
                Return False
            End If
            If Not WriteDigitalChannel(inSetting) Then
                Return False
            End If
            If Not WriteTrigger(inSetting) Then
                Return False
            End If
            If Not WriteConvTrigger(inSetting) Then
                Return False
            End If
            If Not WriteOther(inSetting) Then
                Return False
            End If
            ' The trace mode is written last. It fails when the setting's mode has no
            ' Value_TraceMode entry.
            If Not WriteTraceMode(inSetting) Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Looks up paramId in the working table. A Nothing id returns False without a lookup.
        ''' </summary>
        Public Function HasParam(ByVal paramId As String) As Boolean
            If (paramId Is Nothing) Then
                Return False
            End If

            Return HasParam(paramId, mEditingInfo)
        End Function

        ''' <summary>
        ''' Returns the working table's entry for paramId through param. param is left unchanged
        ''' when the id is Nothing or unknown.
        ''' </summary>
        Public Function GetParam(ByVal paramId As String, ByRef param As INVInfoClass.ParamInfoTbl) As Boolean
            If (paramId Is Nothing) Then
                Return False
            End If

            Return GetParam(paramId, mEditingInfo, param)
        End Function

        ''' <summary>
        ''' Returns Nothing when the parameter is unknown.
        ''' </summary>
        Public Function GetParamName(ByVal paramId As String) As String
            Dim param As New INVInfoClass.ParamInfoTbl
            If Not GetParam(paramId, param) Then
                Return Nothing
            Else
                Return param.Name
            End If
        End Function

        ''' <summary>
        ''' Sets only the working table's UserValue, with no device write, and updates related
        ''' parameters. Returns False for an unknown id.
        ''' </summary>
        Public Function SetValue(ByVal paramId As String, ByVal value As Double) As Boolean
            Return SetValue(paramId, value, mEditingInfo)
        End Function

        ''' <summary>
        ''' Publishes the working table. The interface's table is cleared and refilled from
        ''' mEditingInfo, its variables are renewed, its XML document is stored under "FDT", and
        ''' change notification is raised.
        ''' </summary>
        Public Sub UpdateParam()
            mFdtInterface.InvInfoCls.DataClear()
            mFdtInterface.InvInfoCls.DataCopy(mEditingInfo)

            Try
                ' A MissingMethodException here is reported to the user with the version-mismatch
                ' message and then rethrown, so the store and notification below do not run.
                mFdtInterface.Parameter.VariableReNew()
            Catch ex As MissingMethodException
                MessageBox.Show(My.Resources.Strings.ProDriveNextVerMismatch, My.Resources.Strings.WindowTitleNotification, MessageBoxButtons.OK, MessageBoxIcon.Information)
                Throw
            End Try

            ' Save Value not only Fdt Value
            mFdtInterface.Parameter.SetParameter("FDT", mFdtInterface.Parameter.GetXmlDocument())
            mFdtInterface.Parameter.NotifyChanged()
        End Sub

        ''' <summary>
        ''' Reads one parameter. Inverter-property parameters are served from their DefaultValue
        ''' without device traffic; others go through CommandRun with code 2. The valueKind flags
        ''' decide whether the result is also stored as UserValue, with related parameters updated,
        ''' and whether it is stored as ReadValue.
        ''' </summary>
        Public Function ReadOnline(ByVal paramId As String, ByRef readValue As Double, Optional ByVal valueKind As EnumValueKind = EnumValueKind.UserRead, Optional ByRef errorMessage As String = Nothing) As Boolean
            ' Find index of Param in paramInfo
            Dim nRet As Integer = mFdtInterface.InvInfoCls.GetParamInfoIndex(paramId)
            ' An unknown id fills errorMessage even when the caller passed none, and no popup is
            ' shown.
            If (nRet = -1) Then
                errorMessage = String.Format(My.Resources.Strings.ParameterNotFound, paramId)
                Return False
            End If

            'check IsConnect 
            If Not IsConnect Then
                ' When offline, returns False with no popup and errorMessage untouched.
                Return False
            End If

            ' If ParamType is InverterProperty, read value from UserValue of Model file
            If mEditingInfo.INVInfo.ParamInfo(nRet).InverterProperty Then
                ' Even these parameters need a live connection, because the IsConnect check runs
                ' first.
                readValue = mEditingInfo.INVInfo.ParamInfo(nRet).DefaultValue
            Else
                ' Read value online, if it is not success, return false
                If Not mDtmCommunication.CommandRun(2S, paramId, readValue) Then
                    'show popup error message
                    Dim strAry As String() = My.Resources.Strings.TraceReadOnlineError.Split(";"c)
                    Dim strError As String = String.Format(strAry(1), paramId)
                    ' The error resource holds a title and a text separated by ';'. When
                    ' errorMessage is Nothing, including when it is omitted, a warning popup is
                    ' shown. Otherwise, even for an empty string, the text is stored in
                    ' errorMessage.
                    If IsNothing(errorMessage) Then
                        MessageBox.Show(strError, strAry(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Else
                        errorMessage = strError
                    End If
                    Return False
                End If
            End If

            ' Save value to UserValue 
            If (valueKind And EnumValueKind.UserValue) = EnumValueKind.UserValue Then
                ' Storing a UserValue also pushes the value to the related parameters named in
                ' RelationID.
                mEditingInfo.INVInfo.ParamInfo(nRet).UserValue = readValue
                Dim strParam As String() = mEditingInfo.INVInfo.ParamInfo(nRet).RelationID
                If Not IsNothing(strParam) Then
                    mEditingInfo.ChangeValueRelationID(strParam)
                End If
            End If

            ' Save value to ReadValue
            If (valueKind And EnumValueKind.ReadValue) = EnumValueKind.ReadValue Then
                mEditingInfo.INVInfo.ParamInfo(nRet).ReadValue = readValue
            End If

            Return True
        End Function

        ''' <summary>
        ''' Writes one parameter with CommandRun code 1. The device write happens before the table
        ''' lookup, so an id missing from the table is written to the device yet reported as False.
        ''' With isUpdate, the written value becomes the working UserValue and related parameters
        ''' follow.
        ''' </summary>
        Public Function WriteOnline(ByVal paramId As String, ByVal writeValue As Double, Optional ByVal isUpdate As Boolean = True, Optional ByRef errorMessage As String = Nothing) As Boolean
            'check IsConnect 
            If Not IsConnect Then
                Return False
            End If
            ' write value online, if it is not success, return false
            If Not mDtmCommunication.CommandRun(1S, paramId, writeValue) Then
                'show popup error message
                Dim strAry As String() = My.Resources.Strings.TraceWriteOnlineError.Split(";"c)
                Dim strError As String = String.Format(strAry(1), paramId)
                If IsNothing(errorMessage) Then
                    MessageBox.Show(strError, strAry(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    errorMessage = strError
                End If

                Return False
            End If
            'if isUpdate set true,set value into EditingInfo
            If isUpdate Then
                ' Find index of Param in paramInfo
                Dim nRet As Integer = mFdtInterface.InvInfoCls.GetParamInfoIndex(paramId)
                If (nRet = -1) Then
                    errorMessage = String.Format(My.Resources.Strings.ParameterNotFound, paramId)
                    Return False
                End If

                mEditingInfo.INVInfo.ParamInfo(nRet).UserValue = writeValue
                Dim strParam As String() = mEditingInfo.INVInfo.ParamInfo(nRet).RelationID
                If Not IsNothing(strParam) Then
                    mEditingInfo.ChangeValueRelationID(strParam)
                End If
            End If

            Return True
        End Function

        ''' <summary>
        ''' Read-modify-write: reads the current value, keeps the bits outside bitmask, replaces the
        ''' bits inside it with writeValue's bits, and writes the result back. With isUpdate, the
        ''' read is stored as UserValue and the write updates the table; without it, neither step
        ''' touches the table.
        ''' </summary>
        Public Function WriteOnlineWithBitmask(ByVal paramId As String, ByVal writeValue As Double, ByVal bitmask As ULong, Optional ByVal isUpdate As Boolean = True, Optional ByRef errorMessage As String = Nothing) As Boolean
            Dim ret As Boolean = False
            Dim kind As EnumValueKind
            Dim inputUserValue As Double = 0.0
            If isUpdate Then
                kind = EnumValueKind.UserValue
            Else
                kind = EnumValueKind.None
            End If
            If Not ReadOnline(paramId, inputUserValue, kind, errorMessage) Then
                Return ret
            End If

            Dim newValue As ULong = CType(inputUserValue, ULong)
            ' Decimal.MinusOne minus bitmask is the bitwise complement of bitmask, so this clears
            ' the masked bits: a current value of 0x1234 with bitmask 0x00FF becomes 0x1200.
            newValue = CType((newValue And Convert.ToInt64(Decimal.Subtract(Decimal.MinusOne, bitmask))), ULong)
            ' Only writeValue's bits inside the mask are set. Writing 0x56 gives 0x1200 Or 0x56 =
            ' 0x1256, and a writeValue of 0x156 gives the same result.
            newValue = newValue Or (bitmask And CType(writeValue, ULong))

            If Not WriteOnline(paramId, newValue, isUpdate, errorMessage) Then
                Return ret
            End If
            Return True
        End Function
        ''' <summary>
        ''' Reconnects when there is no connection or the current one is offline, picking the last
        ''' "Main" connection in the interface's list. An online connection is kept as it is.
        ''' </summary>
        Public Sub TimerOnlineStatus()
            Dim NeedOnline As Boolean = False

            If mDtmCommunication Is Nothing Then
                NeedOnline = True
            Else
                If mDtmCommunication.Online = False Then
                    NeedOnline = True
                End If
            End If
            If NeedOnline Then
                For Each dtmcom As DtmCommunication In mFdtInterface.OnlineList.Values
                    If dtmcom.Tag = "Main" Then
                        mDtmCommunication = dtmcom
                    End If

                Next
            End If
        End Sub

        ''' <summary>
        ''' Bytes per line: the DataSize of each enabled analog channel plus one byte for each
        ''' started group of eight signals. Channels of 2, 2 and 4 bytes with SignalCount 8 give 8 +
        ''' 1 = 9; SignalCount 9 gives 8 + 2 = 10. Signal enable flags are not looked at, only
        ''' SignalCount.
        ''' </summary>
        Public Function CalcUnitSize(ByVal setting As Data.Setting) As UInt16
            Dim uUnitSize As UInt16 = 0
            Dim pInfo As New INVInfoClass.ParamInfoTbl

            For Each current As Data.DataSettingChannel In setting.Data.Channels
                'to loop only enabled channel
                If current.Enabled Then
                    ' discern by enum DataTarget.Parameter or DataTarget.Address
                    ' Measure size of unit use to gain another value of UnitList
                    uUnitSize = CType(uUnitSize + current.DataSize, UInt16)
                End If
            Next
            uUnitSize += CType((setting.Signal.SignalCount + 7) \ 8, UInt16)
            Return uUnitSize
        End Function

        ''' <summary>
        ''' Evaluates the Calc_PackSize formula. The token UnitSize is replaced by CalcUnitSize, and
        ''' every other token by that parameter's UserValue as invariant-culture text. Returns 0
        ''' when no formula is configured, a token is unknown, Interpret fails or anything throws;
        ''' Return Nothing in this UInt16 function yields 0.
        ''' </summary>
        Public Function CalcPackSize(ByVal setting As Data.Setting) As UInt16
            'use pdnparser to calculate ChannelNum Formula
            Dim UnitCount As UInt16 = 0
            Try
                If mFdtInterface.InvTraceInfo.SectGeneral.Calc_PackSize IsNot Nothing Then
                    Dim strFormula As String = mFdtInterface.InvTraceInfo.SectGeneral.Calc_PackSize.formula
                    Dim lstParam As Dictionary(Of String, String) = Nothing

                    Dim value As Double = 0.0            ' for calculating parameter
                    PdnParser.PdnParser.CollectParameter(strFormula, lstParam)

                    If lstParam IsNot Nothing Then
                        ' Keys are copied so values can be assigned while iterating.
                        Dim lstKey As New List(Of String)(lstParam.Keys)
                        For Each param As String In lstKey
                            If param = "UnitSize" Then
                                lstParam(param) = CalcUnitSize(setting).ToString()
                            Else
                                Dim pInfo As New INVInfoClass.ParamInfoTbl
                                If Not GetParam(param, pInfo) Then
                                    Return Nothing
                                Else
                                    lstParam(param) = Convert.ToString(pInfo.UserValue, System.Globalization.CultureInfo.InvariantCulture)
                                End If
                            End If
                        Next
                        strFormula = PdnParser.PdnParser.ReplaceParameter(strFormula, lstParam)
                    End If
                    If PdnParser.PdnParser.Interpret(strFormula, value) <> 0 Then
                        Return Nothing
                    End If
                    ' The Double result is converted to UInt16. A result outside 0 to 65535 throws
                    ' and is caught below, giving 0.
                    UnitCount = CType(value, UInt16)
                End If
            Catch ex As DivideByZeroException
                ' Division by zero in the formula gives 0 without logging; other exceptions are
                ' logged first.
                UnitCount = 0
            Catch ex As Exception
                SharedResource.trace.TraceEvent(TraceEventType.[Error], 0, ex.Message)
                UnitCount = 0
            End Try

            Return UnitCount
        End Function

        ' Function here use to verify PC Debug Mode is available or not
        ' if PC Debug Mode is not available(return value = false), inverter can not run
        ' if PC Debug Mode is available (return value = true), inverter run success
        Public Function IsPcDebugMode() As Boolean
            ' Returns False only when a debug-mode register is configured, the parameter is in the
            ' table, and its UserValue equals the OFF value. In every other case it returns True.
            Dim param As New INVInfoClass.ParamInfoTbl
            If mInvTraceInfo.SectGeneral.RegName_DebugMode IsNot Nothing Then

                Dim ReadValue_DebugMode As Double = Nothing
                ' The read's result is ignored. The comparison uses the table's UserValue, which
                ' this read changes only if EnumValueKind.UserRead includes the UserValue flag.
                ReadOnline(mInvTraceInfo.SectGeneral.RegName_DebugMode.regname, ReadValue_DebugMode)

                If Me.GetParam(mInvTraceInfo.SectGeneral.RegName_DebugMode.regname, param) Then
                    If param.UserValue = mInvTraceInfo.SectGeneral.Value_DebugMode_OFF.value Then
                        Return False
                    End If
                End If
            End If
            Return True

        End Function
        ''' <summary>
        ''' Public entry to ReadCalcParameters, with a Nothing check on setting.
        ''' </summary>
        Public Function ReadCalcParametersGate(ByVal setting As Data.Setting, ByRef errorMessage As String) As Boolean
            If setting Is Nothing Then
                Return False
            End If

            If Not ReadCalcParameters(setting, errorMessage) Then
                Return False
            End If
            Return True
        End Function
#End Region

#Region "[ Internal Method ]"

#Region "[ Start Trace ]"
        '     1. Write parameters to save TraceMode & TraceStart as follow order.
        '     2. Write  TraceEnable
        '     3. Write  TraceMode
        '     4. Write  TraceStart
        Private Function WriteTraceMode(ByVal setting As Data.Setting) As Boolean
            ' Looks up the mode's value and bitmask by setting.Mode.TraceMode and writes them into
            ' the mode register with a masked write. A mode without an entry fails.
            With mInvTraceInfo.SectGeneral
                Dim value As InvTraceInfoClass.Key_ValueBitmaskType = Nothing
                If Not .Value_TraceMode.TryGetValue(setting.Mode.TraceMode, value) Then
                    Return False
                End If

                If .Value_TraceMode IsNot Nothing Then
                    If .Value_TraceMode IsNot Nothing Then
                        If Not WriteOnlineWithBitmask(.RegName_TraceMode.regname, value.value, value.bitmask, True) Then
                            Return False
                        End If
                    End If
                End If
            End With
            Return True
        End Function

        ''' <summary>
        ''' Writes the enable value as a whole register value, with no mask. When either the
        ''' register or the value is not configured, nothing is written and True is returned.
        ''' </summary>
        Private Function WriteTraceEnable(ByVal setting As Data.Setting) As Boolean
            With mInvTraceInfo.SectGeneral
                If (.RegName_TraceEnable IsNot Nothing) AndAlso (.Value_TraceEnable IsNot Nothing) Then
                    If Not WriteOnline(.RegName_TraceEnable.regname, .Value_TraceEnable.value, True) Then
                        Return False
                    End If
                End If
            End With

            Return True
        End Function

        ''' <summary>
        ''' Counterpart of WriteTraceEnable: writes Value_TraceDisable to the same register under
        ''' the same rules.
        ''' </summary>
        Private Function WriteTraceDisable(ByVal setting As Data.Setting) As Boolean
            With mInvTraceInfo.SectGeneral
                If (.RegName_TraceEnable IsNot Nothing) AndAlso (.Value_TraceDisable IsNot Nothing) Then
                    If Not WriteOnline(.RegName_TraceEnable.regname, .Value_TraceDisable.value, True) Then
                        Return False
                    End If
                End If
            End With

            Return True
        End Function

        ''' <summary>
        ''' Writes each analog unit from setting.Data.Channels by index, so that list must have at
        ''' least as many entries as there are units. Enabled channels get their enable bits, their
        ''' source type, and then either the parameter number or the address halves and RAM type.
        ''' Disabled channels get only the disable bits. TraceCountA is written after all units.
        ''' </summary>
        Private Function WriteAnalogChannel(ByVal setting As Data.Setting) As Boolean
            Dim uDataType As DataTarget

            For i As Integer = 0 To mInvTraceInfo.SectChAnalogUnit.Count - 1
                ' Call 3.3.2.a & 3.3.5.a
                Dim current As InvTraceInfoClass.Section_ChAnalogUnit = mInvTraceInfo.SectChAnalogUnit.Item(i)

                If setting.Data.Channels.Item(i).Enabled Then
                    'Call 3.3.2.b
                    If (current.RegName_CH_EnableA IsNot Nothing) AndAlso (current.Value_CH_EnableA IsNot Nothing) Then
                        If Not WriteOnlineWithBitmask(current.RegName_CH_EnableA.regname, current.Value_CH_EnableA.value, current.Value_CH_EnableA.bitmask) Then
                            Return False
                        End If
                    End If
                    ' The target is Address only when the unit has a source-type register and the
                    ' setting asks for Address. Without that register, the channel is always
                    ' written as a parameter source.
                    uDataType = DataTarget.Parameter
                    'between 3.3.2 and 3.3.3
                    If current.RegName_SourceTypeA IsNot Nothing Then
                        If setting.Data.Channels(i).Target = DataTarget.Address Then
                            uDataType = DataTarget.Address
                        End If
                    End If
                    'between 3.3.2 and 3.3.3
                    If (current.RegName_SourceTypeA IsNot Nothing) Then
                        Select Case uDataType
                            Case DataTarget.Parameter
                                If (current.Value_SourceTypeA IsNot Nothing) AndAlso current.Value_SourceTypeA.ContainsKey(0) Then
                                    If Not WriteOnlineWithBitmask(current.RegName_SourceTypeA.regname, current.Value_SourceTypeA(0).value, current.Value_SourceTypeA(0).bitmask) Then
                                        Return False
                                    End If
                                End If
                            Case DataTarget.Address
                                If (current.Value_SourceTypeA IsNot Nothing) AndAlso current.Value_SourceTypeA.ContainsKey(1) Then
                                    If Not WriteOnlineWithBitmask(current.RegName_SourceTypeA.regname, current.Value_SourceTypeA(1).value, current.Value_SourceTypeA(1).bitmask) Then
                                        Return False
                                    End If
                                End If
                        End Select
                    End If
                    'Call 3.3.3
                    If uDataType = DataTarget.Parameter Then
                        If (current.RegName_SourceA IsNot Nothing) Then
                            If (Not WriteOnline(current.RegName_SourceA.regname, setting.Data.Channels(i).Parameter)) Then
                                Return False
                            End If
                        End If
                    Else

                        ' Call 3.3.5.b
                        If current.RegName_RamAddrH IsNot Nothing Then
                            ' Address 0x123456 is written as the high half 0x12 (shift right 16)
                            ' and the low half 0x3456 (Mod 65536), the inverse of how ReadSetting
                            ' combines them.
                            If Not WriteOnline(current.RegName_RamAddrH.regname, CType(setting.Data.Channels(i).Address, UInt32) >> 16) Then
                                Return False
                            End If
                        End If
                        ' Call 3.3.5.c
                        If current.RegName_RamAddrL IsNot Nothing Then
                            ' After the address halves, the RAM type is written as the channel's
                            ' Type through a masked write, and only when that Type has a
                            ' Value_RamType entry.
                            If Not WriteOnline(current.RegName_RamAddrL.regname, CType(setting.Data.Channels(i).Address, UInt32) Mod 65536) Then
                                Return False
                            End If
                        End If

                        ' Call 3.3.5.e.i IF RegName_RamType is available
                        ' Call 3.3.5.e.ii Else IF RegName_RamDefaultType is available
                        'This event should be evaluated combination of RegName_RamType & RegName_RamDefaultType & Value_RamType.

                        If current.RegName_RamType IsNot Nothing Then

                            'case Value_RamType is availible, it is error if Count is zero or it is not contain
                            If (current.Value_RamType IsNot Nothing) AndAlso (current.Value_RamType IsNot Nothing) AndAlso (current.Value_RamType.Count > 0) AndAlso current.Value_RamType.ContainsKey(setting.Data.Channels(i).Type) Then
                                ' Data type size of channel
                                If (Not WriteOnlineWithBitmask(current.RegName_RamType.regname, setting.Data.Channels(i).Type, current.Value_RamType(setting.Data.Channels(i).Type).bitmask)) Then
                                    Return False
                                End If
                            End If
                        End If
                    End If
                Else
                    'Call 3.3.7.e
                    If (current.RegName_CH_EnableA IsNot Nothing) AndAlso (current.Value_CH_DisableA IsNot Nothing) Then
                        ' A disabled channel's source, address and type registers are left as they
                        ' are.
                        If Not WriteOnlineWithBitmask(current.RegName_CH_EnableA.regname, current.Value_CH_DisableA.value, current.Value_CH_DisableA.bitmask) Then
                            Return False
                        End If
                    End If
                End If
            Next
            'call 3.3.4
            With mInvTraceInfo
                ' TraceCountA receives DataCount, not a count of the enabled channels.
                If .SectGeneral.RegName_TraceCountA IsNot Nothing Then
                    If Not WriteOnline(.SectGeneral.RegName_TraceCountA.regname, setting.Data.DataCount) Then
                        Return False
                    End If
                End If
            End With
            Return True
        End Function

        ''' <summary>
        ''' Writes each enabled signal unit: enable bits, direction value, then the terminal into
        ''' the input or output source register. Disabled signal units get no write at all, unlike
        ''' the analog side. TraceCountD then receives SignalCount.
        ''' </summary>
        Private Function WriteDigitalChannel(ByVal setting As Data.Setting) As Boolean
            For i As Integer = 0 To mInvTraceInfo.SectChDigitalUnit.Count - 1
                ' Call 3.3.6.a & 3.3.7.a
                Dim current As InvTraceInfoClass.Section_ChDigitalUnit = mInvTraceInfo.SectChDigitalUnit.Item(i)
                'if Enabled are active
                If setting.Signal.Channels.Item(i).Enabled Then
                    'Call 3.3.6.b
                    If (current.RegName_CH_EnableD IsNot Nothing) AndAlso (current.Value_CH_EnableD IsNot Nothing) Then
                        If Not WriteOnlineWithBitmask(current.RegName_CH_EnableD.regname, current.Value_CH_EnableD.value, current.Value_CH_EnableD.bitmask) Then
                            Return False
                        End If
                    End If
                    'Read digital if register is avalible
                    If setting.Signal.Channels.Item(i).IO = IOType.Input Then
                        If (current.RegName_DIO IsNot Nothing) Then
                            ' The direction is written as a whole value, not masked, and the
                            ' terminal goes to the source register that matches the direction.
                            If Not WriteOnline(current.RegName_DIO.regname, current.Value_DIO_Input.value) Then
                                Return False
                            End If
                        End If

                        'Call 3.3.6.c
                        If current.RegName_SourceD_Input IsNot Nothing Then
                            If Not WriteOnline(current.RegName_SourceD_Input.regname, setting.Signal.Channels(i).Terminal) Then
                                Return False
                            End If
                        End If
                    Else
                        ' Call 3.3.7.b
                        If (current.RegName_DIO IsNot Nothing) Then
                            If Not WriteOnline(current.RegName_DIO.regname, current.Value_DIO_Output.value) Then
                                Return False
                            End If
                        End If
                        ' Call 3.3.7.c
                        If current.RegName_SourceD_Output IsNot Nothing Then
                            If Not WriteOnline(current.RegName_SourceD_Output.regname, setting.Signal.Channels(i).Terminal) Then
                                Return False
                            End If
                        End If
                    End If
                End If
            Next
            'Call 3.3.4
            With mInvTraceInfo
                If .SectGeneral.RegName_TraceCountD IsNot Nothing Then
                    If Not WriteOnline(.SectGeneral.RegName_TraceCountD.regname, setting.Signal.SignalCount) Then
                        Return False
                    End If
                End If
            End With


            Return True
        End Function

        ''' <summary>
        ''' For each trigger unit, writes the selection, then uses Item_TriggerSelect to decide the
        ''' kind. Type 0 writes the level and the analog action; any other type writes only the
        ''' digital action. The setting's selection must have an Item_TriggerSelect entry, or the
        ''' dictionary lookup throws.
        ''' </summary>
        Private Function WriteTrigger(ByVal setting As Data.Setting) As Boolean
            Dim trigType As Double
            For i As Integer = 0 To mInvTraceInfo.SectTriggerUnit.Count - 1
                ' Call 3.3.3.8.a
                Dim current As InvTraceInfoClass.Section_TriggerUnit = mInvTraceInfo.SectTriggerUnit.Item(i)
                ' Call 3.3.8.b
                If current.RegName_TriggerSelect IsNot Nothing Then
                    If Not WriteOnline(current.RegName_TriggerSelect.regname, setting.Trigger.Units(i).Selection) Then
                        Return False
                    End If
                End If
                'between 3.3.8.b &  3.3.8.c
                trigType = setting.Trigger.Units(i).Selection

                'get real type of setting by value of selection
                'Because ProDrive and ProEditor use difference selection of "Trigger Source" parameter.
                'If ("AI") select.const value is 0, "DI" select value is 1 and "TRIP" select value is 2 for ProDrive.

                Select Case current.Item_TriggerSelect(trigType).type
                    ' The level is written before the analog action.
                    Case 0
                        'between 3.3.8.c & 3.3.8.d
                        If current.RegName_TriggerLevel IsNot Nothing Then
                            If Not WriteOnline(current.RegName_TriggerLevel.regname, setting.Trigger.Units(i).Level) Then
                                Return False
                            End If
                        End If
                        'ProDrive case = 3.3.8.d
                        If current.RegName_TriggerActionA IsNot Nothing Then
                            If Not WriteOnline(current.RegName_TriggerActionA.regname, setting.Trigger.Units(i).Action) Then
                                Return False
                            End If
                        End If

                    Case Else
                        ' between 3.3.8.c & 3.3.8.d
                        'ProDrive case = 3.3.8.d
                        If current.RegName_TriggerActionD IsNot Nothing Then
                            If Not WriteOnline(current.RegName_TriggerActionD.regname, setting.Trigger.Units(i).Action) Then
                                Return False
                            End If
                        End If
                End Select

            Next
            Return True
        End Function

        ''' <summary>
        ''' Writes the trigger condition and the pre-trigger point when their registers are
        ''' configured.
        ''' </summary>
        Private Function WriteConvTrigger(ByVal setting As Data.Setting) As Boolean
            With mInvTraceInfo.SectTriggerConv
                Dim current As Data.TriggerSetting = setting.Trigger
                If .RegName_TriggerCondition IsNot Nothing Then
                    If Not WriteOnline(.RegName_TriggerCondition.regname, current.Condition) Then
                        Return False
                    End If
                End If
                If .RegName_PreTrigger IsNot Nothing Then
                    If Not WriteOnline(.RegName_PreTrigger.regname, current.Point) Then
                        Return False
                    End If
                End If

            End With
            Return True
        End Function

        ''' <summary>
        ''' Writes only the sampling interval, to the cycle register, when that register is
        ''' configured.
        ''' </summary>
        Private Function WriteOther(ByVal setting As Data.Setting) As Boolean
            With mInvTraceInfo.SectGeneral
                If .RegName_TraceCycle IsNot Nothing Then
                    If Not WriteOnline(.RegName_TraceCycle.regname, setting.Sampling.Interval, True) Then
                        Return False
                    End If
                End If
            End With
            Return True
        End Function

        ''' <summary>
        ''' These lookup helpers take the parameter table as an argument; the public overloads pass
        ''' mEditingInfo.
        ''' </summary>
        Private Function HasParam(ByVal paramId As String, ByVal oInfo As INVInfoClass) As Boolean
            Dim nRet As Integer = oInfo.GetParamInfoIndex(paramId)
            Return nRet <> -1
        End Function

        ''' <summary>
        ''' On success, param receives the table entry at the found index.
        ''' </summary>
        Private Function GetParam(ByVal paramId As String, ByVal oInfo As INVInfoClass, ByRef param As INVInfoClass.ParamInfoTbl) As Boolean
            Dim nRet As Integer = oInfo.GetParamInfoIndex(paramId)
            If (nRet = -1) Then
                Return False
            End If

            param = oInfo.INVInfo.ParamInfo(nRet)
            Return True
        End Function

        ''' <summary>
        ''' Sets UserValue in oInfo and passes it on to the RelationID parameters, with no device
        ''' traffic.
        ''' </summary>
        Private Function SetValue(ByVal sId As String, ByVal nValue As Double, ByVal oInfo As INVInfoClass) As Boolean
            ' Find index of Param in paramInfo
            Dim nRet As Integer = oInfo.GetParamInfoIndex(sId)
            If (nRet = -1) Then
                Return False
            Else
                oInfo.INVInfo.ParamInfo(nRet).UserValue = nValue
                Dim strParam As String() = oInfo.INVInfo.ParamInfo(nRet).RelationID
                If Not IsNothing(strParam) Then
                    oInfo.ChangeValueRelationID(strParam)
                End If
            End If
            Return True
        End Function

        ''' <summary>
        ''' Prepares scaling for every enabled parameter-source channel. It finds the channel's
        ''' register name, collects the other parameters its Calc_SourceA formula needs, reads them
        ''' from the device, and then refreshes the channel's range and decimal places from the
        ''' table. Returns False with errorMessage untouched when the source table is missing or
        ''' lacks the channel's parameter number.
        ''' </summary>
        Private Function ReadCalcParameters(ByVal setting As Data.Setting, ByRef errorMessage As String) As Boolean
            'This event used for save parameter from INV to read.
            Dim lstDataID As New List(Of String)
            Dim value As Double
            Dim ReturnResult As Boolean = False
            Dim paramID As String = String.Empty
            For Each mCh As DataSettingChannel In setting.Data.Channels
                Dim regFormula As InvTraceInfoClass.Key_RegnameFormula = Nothing
                Dim index As Integer

                Dim dataID As String = String.Empty
                ' Disabled channels and address sources have no formula and are skipped.
                If mCh.Enabled = False Then
                    Continue For
                End If
                If mCh.Target = DataTarget.Address Then
                    Continue For
                End If
                'between 3.6.2 and 3.6.3
                'After testing Call 3.4.3.a.i
                If mInvTraceInfo.SectChAnalogCommon.Value_SourceA Is Nothing Then
                    Return ReturnResult
                End If
                If Not (mInvTraceInfo.SectChAnalogCommon.Value_SourceA.ContainsKey(mCh.Parameter)) Then
                    Return ReturnResult
                End If
                'Call 3.3.6.a.i
                dataID = mInvTraceInfo.SectChAnalogCommon.Value_SourceA(mCh.Parameter).regname
                If dataID Is String.Empty Then
                    Return ReturnResult
                End If
                'Call 3.3.6.a.ii
                regFormula = Nothing
                mInvTraceInfo.SectChAnalogCommon.Calc_SourceA.TryGetValue(dataID, regFormula)
                'Call 3.3.6.a.iii ( Using other module do that)
                If regFormula IsNot Nothing Then
                    Dim realFormula As String = CStr(regFormula.formula)
                    ' The channel's own token is replaced by 0 so that only the other parameters
                    ' are collected. For "fver00 = ([UC-97] == 1) ? 400 : 200;return (([dA-30] *
                    ' fver00 * 10) / 16384);", only UC-97 remains.
                    realFormula = realFormula.Replace(String.Format("[{0}]", dataID), CStr(0.0))
                    Dim RelID As Dictionary(Of String, String) = Nothing


                    PdnParser.PdnParser.CollectParameter(realFormula, RelID)


                    If Not (RelID Is Nothing) AndAlso (RelID.Count > 0) Then
                        For Each mRelID As KeyValuePair(Of String, String) In RelID
                            ' lstDataID accumulates names across channels, without duplicates.
                            If (lstDataID.Contains(mRelID.Key)) Then
                                Continue For
                            Else
                                lstDataID.Add(mRelID.Key)
                            End If
                        Next
                    End If
                End If

                If (lstDataID.Count > 0) Then
                    ' The whole accumulated list is read on each channel's pass, so a parameter
                    ' found for an earlier channel is read again for later ones. A failed read
                    ' prefixes the message with the calc-parameter error text and stops.
                    For Each param As String In lstDataID
                        If Not ReadOnline(param, value, EnumValueKind.UserRead, errorMessage) Then
                            'error message show by ReadOnline
                            Dim mtemp As String = errorMessage
                            errorMessage = My.Resources.Strings.TraceCalcParameterError & mtemp
                            Return False
                        End If
                    Next
                End If

                ' The source register must itself be in the working table.
                index = Me.mEditingInfo.GetParamInfoIndex(dataID)
                If index = -1 Then
                    errorMessage = String.Format(My.Resources.Strings.ParameterNotFound, dataID)
                    Return False
                End If

                ' Range and decimal places are copied from the table only when the decimal places
                ' differ; equal decimal places leave MinValue and MaxValue as they are.
                If mCh.DecimalPlaces <> mEditingInfo.INVInfo.ParamInfo(index).DecimalPlaces Then
                    mCh.MinValue = mEditingInfo.INVInfo.ParamInfo(index).MinValue
                    mCh.MaxValue = mEditingInfo.INVInfo.ParamInfo(index).MaxValue
                    mCh.DecimalPlaces = mEditingInfo.INVInfo.ParamInfo(index).DecimalPlaces
                End If

            Next
            ReturnResult = True
            Return ReturnResult
        End Function

        ' Do not remove method contain only interaction hardware because it called dynamically in StdSignature.xml file
        Private Sub SetDebugTraceInfo()
            ' Replaces mInvTraceInfo with a complete trace map built in code. All later register
            ' and layout lookups in this class then use it.
            mInvTraceInfo = New InvTraceInfoClass

            With mInvTraceInfo
                ' In the general section, one register name serves both enable and trace mode, and
                ' the start register carries both the start and the stop values. Value_TraceMode
                ' is keyed by the mode numbers that WriteTraceMode looks up.
                .SectGeneral = New InvTraceInfoClass.Section_General
                With .SectGeneral
                    .RegName_TraceEnable = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-01")
                    .Value_TraceEnable = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("0,$FFFF")
                    .RegName_TraceStart = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-02")
                    .Value_TraceStart = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("1,$FFFF")
                    .Value_TraceStop = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("0,$FFFF")
                    'Call 3.2.c
                    .RegName_TraceMode = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-01")
                    .Value_TraceMode = New Dictionary(Of Double, Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType)
                    .Value_TraceMode.Add(0.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("1,$FFFF,0"))

                    .Value_TraceMode.Add(1.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("2,$FFFF,1"))
                    .Value_TraceMode.Add(2.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("3,$FFFF,2"))

                    'Call 3.2.g, j
                    .RegName_TraceCycle = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("AA101")
                    .Scale_TraceCycle = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_NumeratorDenominator("1,1")
                    ' Value_TraceCycle maps cycle selections to Key_IdValue entries; this class
                    ' does not read the table directly.
                    .Value_TraceCycle = New Dictionary(Of Double, Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue)
                    .Value_TraceCycle.Add(1.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue("1,1"))
                    .Value_TraceCycle.Add(2.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue("2,0.5"))
                    .Value_TraceCycle.Add(3.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue("3,1"))
                    .Value_TraceCycle.Add(4.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue("4,2"))
                    .Value_TraceCycle.Add(5.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue("5,5"))
                    .Value_TraceCycle.Add(6.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue("6,10"))
                    .Value_TraceCycle.Add(7.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue("7,50"))
                    .Value_TraceCycle.Add(8.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue("8,100"))
                    .Value_TraceCycle.Add(9.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue("9,500"))
                    .Value_TraceCycle.Add(10.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_IdValue("10,1000"))
                    'Call 3.3.4.a
                    .RegName_TraceCountA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-03")
                    'Call 3.3.7.a
                    .RegName_TraceCountD = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-04")
                    .RegName_DebugMode = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("UC-01")
                End With
                'Upper is section 3.2

                'Call 3.3.1.a
                .SectChAnalogCommon = New InvTraceInfoClass.Section_ChAnalogCommon()
                With .SectChAnalogCommon
                    ' Value_SourceA is keyed by parameter number as a Double. ReadCalcParameters
                    ' and GetTraceData use it to turn a channel's Parameter into a register name.
                    .Value_SourceA = New Dictionary(Of Double, Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue)
                    .Value_SourceA.Add(10001.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-01,$2711"))
                    .Value_SourceA.Add(10002.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-02,$2712"))
                    .Value_SourceA.Add(10004.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-04,$2714"))
                    .Value_SourceA.Add(10005.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-05,$2715"))
                    .Value_SourceA.Add(10008.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-08,$2718"))
                    .Value_SourceA.Add(10010.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-10,$271A"))
                    .Value_SourceA.Add(10015.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-15,$271F"))
                    .Value_SourceA.Add(10016.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-16,$2720"))
                    .Value_SourceA.Add(10017.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-17,$2721"))
                    .Value_SourceA.Add(10018.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-18,$2722"))
                    .Value_SourceA.Add(10030.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-30,$272E"))
                    .Value_SourceA.Add(10034.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-34,$2732"))
                    .Value_SourceA.Add(10061.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-61,$274D"))
                    .Value_SourceA.Add(10062.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-62,$274E"))
                    .Value_SourceA.Add(10063.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-63,$274F"))
                    .Value_SourceA.Add(10064.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-64,$2750"))
                    .Value_SourceA.Add(10065.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-65,$2751"))
                    .Value_SourceA.Add(10066.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-66,$2752"))
                    .Value_SourceA.Add(10070.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-70,$2756"))
                    .Value_SourceA.Add(10071.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dA-71,$2757"))
                    .Value_SourceA.Add(10118.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-18,$2786"))
                    .Value_SourceA.Add(10119.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-19,$2787"))
                    .Value_SourceA.Add(10120.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-20,$2788"))
                    .Value_SourceA.Add(10121.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-21,$2789"))
                    .Value_SourceA.Add(10122.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-22,$278A"))
                    .Value_SourceA.Add(10123.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-23,$278B"))
                    .Value_SourceA.Add(10130.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-30,$2792"))
                    .Value_SourceA.Add(10132.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-32,$2794"))
                    .Value_SourceA.Add(10134.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-34,$2796"))
                    .Value_SourceA.Add(10136.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-36,$2798"))
                    .Value_SourceA.Add(10138.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-38,$279A"))
                    .Value_SourceA.Add(10140.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-40,$279C"))
                    .Value_SourceA.Add(10150.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-50,$27A6"))
                    .Value_SourceA.Add(10151.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-51,$27A7"))
                    .Value_SourceA.Add(10153.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-53,$27A9"))
                    .Value_SourceA.Add(10154.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-54,$27AA"))
                    .Value_SourceA.Add(10155.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-55,$27AB"))
                    .Value_SourceA.Add(10156.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-56,$27AC"))
                    .Value_SourceA.Add(10157.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-57,$27AD"))
                    .Value_SourceA.Add(10158.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-58,$27AE"))
                    .Value_SourceA.Add(10159.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-59,$27AF"))
                    .Value_SourceA.Add(10160.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-60,$27B0"))
                    .Value_SourceA.Add(10174.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("db-64,$27BE"))
                    .Value_SourceA.Add(10254.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dC-54,$280E"))
                    .Value_SourceA.Add(10256.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("dC-56,$2810"))
                    .Value_SourceA.Add(11001.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-01,$2AF9"))
                    .Value_SourceA.Add(11002.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-02,$2AFA"))
                    .Value_SourceA.Add(11003.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-03,$2AFB"))
                    .Value_SourceA.Add(11015.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-15,$2B07"))
                    .Value_SourceA.Add(11020.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-16,$2B0C"))
                    .Value_SourceA.Add(11040.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-30,$2B20"))
                    .Value_SourceA.Add(11042.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-32,$2B22"))
                    .Value_SourceA.Add(11044.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-34,$2B24"))
                    .Value_SourceA.Add(11046.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-36,$2B26"))
                    .Value_SourceA.Add(11048.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-38,$2B28"))
                    .Value_SourceA.Add(11050.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameValue("FA-40,$2B2A"))

                    ' Calc_SourceA is keyed by register name. Each formula names the raw value by
                    ' its own bracketed token and may reference other parameters in brackets,
                    ' which ReadCalcParameters reads and GetTraceData substitutes.
                    .Calc_SourceA = New Dictionary(Of String, Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula)
                    .Calc_SourceA.Add("dA-02", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("dA-02,""return (([dA-02]*[CurrentND]*10000+8192)/8192);"""))
                    .Calc_SourceA.Add("dA-10", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("dA-10,""return (([dA-10]*[dC-84]*10)/8388608);"""))
                    .Calc_SourceA.Add("dA-17", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("dA-17,""return ([dA-17]/10);"""))
                    .Calc_SourceA.Add("dA-18", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("dA-18,""fver00 = ([UC-97] == 1) ? 400 : 200;fver01 = ([dA-18] * 86602 + pow(2,32) -1)/pow(2,32);return ((fver01 * fver00 + 10000) / 10000);"""))
                    .Calc_SourceA.Add("dA-30", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("dA-30,""fver00 = ([UC-97] == 1) ? 400 : 200;return (([dA-30] * fver00 * 10) / 16384);"""))
                    .Calc_SourceA.Add("dA-34", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("dA-34,""fver00 = ([UC-97] == 1) ? 400 : 200;return (([dA-34] * fver00 * 10) / 16384);"""))
                    .Calc_SourceA.Add("dA-40", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("dA-40,""fver00 = ([UC-97] == 1) ? 400 : 200;return (([dA-40] * fver00 * 10000)/10000);"""))

                    .Calc_SourceA.Add("db-30", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("db-30,""return (([db-30]*([AH-05]-[AH-04]))/10000+[AH-04]);"""))
                    .Calc_SourceA.Add("db-32", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("db-32,""return (([db-32]*([AH-05]-[AH-04]))/10000+[AH-04]);"""))
                    .Calc_SourceA.Add("db-34", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("db-34,""return (([db-34]*([AH-05]-[AH-04]))/10000+[AH-04]);"""))
                    .Calc_SourceA.Add("db-36", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("db-36,""return (([db-36]*([AJ-05]-[AJ-04]))/10000+[AJ-04]);"""))
                    .Calc_SourceA.Add("db-38", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("db-38,""return (([db-38]*([AJ-25]-[AJ-24]))/10000+[AJ-24]);"""))
                    .Calc_SourceA.Add("db-40", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("db-40,""return (([db-40]*([AJ-45]-[AJ-44]))/10000+[AJ-44]);"""))
                    .Calc_SourceA.Add("db-42", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("db-42,""return (([db-42]*([AH-05]-[AH-04]))/10000+[AH-04]);"""))
                    .Calc_SourceA.Add("db-44", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("db-44,""return (([db-44]*([AH-05]-[AH-04]))/10000+[AH-04]);"""))

                    .Calc_SourceA.Add("dC-54", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("dC-54,""return(([dC-54]*[dC-84]*10)/8388608);"""))
                    .Calc_SourceA.Add("dC-82", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("dC-82,""return (([dC-82]*[dC-84]*10)/8388608);"""))

                    .Calc_SourceA.Add("FA-30", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("FA-30,""return (([FA-30]*([AH-05]-[AH-04]))/10000+[AH-04]);"""))
                    .Calc_SourceA.Add("FA-32", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("FA-32,""return (([FA-32]*([AH-05]-[AH-04]))/10000+[AH-04]);"""))
                    .Calc_SourceA.Add("FA-34", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("FA-34,""return (([FA-34]*([AH-05]-[AH-04]))/10000+[AH-04]);"""))
                    .Calc_SourceA.Add("FA-36", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("FA-36,""return (([FA-36]*([AJ-05]-[AJ-04]))/10000+[AJ-04]);"""))
                    .Calc_SourceA.Add("FA-38", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("FA-38,""return (([FA-38]*([AJ-25]-[AJ-24]))/10000+[AJ-24]);"""))
                    .Calc_SourceA.Add("FA-40", New Draviria.Inverter.Trace.InvTraceInfoClass.Key_RegnameFormula("FA-40,""return (([FA-40]*([AJ-45]-[AJ-44]))/10000+[AJ-44]);"""))
                End With
                'Upper is 3.3.1.a
                'Call 3.3.2.a
                .SectChAnalogUnit.Add(New InvTraceInfoClass.Section_ChAnalogUnit())
                ' Analog units 0 to 3 each have a source register and a pair of source-type
                ' entries on the same shared source-type register name, with differing entries per
                ' unit. Each also has RAM address halves, an address range and a RAM type table.
                ' The masked writes in WriteAnalogChannel leave the shared register's other bits
                ' as they are.
                With .SectChAnalogUnit.Item(0)
                    'Call 3.3.2.c
                    .RegName_SourceA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-10")
                    'Call 3.3.3.a & c
                    .RegName_SourceTypeA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-70")
                    .Value_SourceTypeA = New Dictionary(Of Double, Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType)
                    .Value_SourceTypeA.Add(0.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("0,$0001,0"))
                    .Value_SourceTypeA.Add(1.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("1,$0001,1"))
                    'Call 3.3.5.a
                    .RegName_RamAddrH = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-71")
                    'Call 3.3.5.d
                    .RegName_RamAddrL = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-72")
                    .Range_RamAddr.Add(New Draviria.Inverter.Trace.InvTraceInfoClass.Key_MinMax("$00000000,$FFFFFFFF"))

                    'between 3.5.1 and 3.5.4
                    .RegName_RamType = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-73")
                    'between SECTION 3.5 & Call 3.5.1.c
                    .Value_RamType.Add(0.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("0,$FFFF,BYTE,L"))
                    .Value_RamType.Add(1.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("1,$FFFF,CHAR,L"))
                    .Value_RamType.Add(2.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("2,$FFFF,WORD,L"))
                    .Value_RamType.Add(3.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("3,$FFFF,SHORT,L"))
                    .Value_RamType.Add(4.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("4,$FFFF,DWORD,L"))
                    .Value_RamType.Add(5.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("5,$FFFF,LONG,L"))
                End With
                'Call 3.3.2.a
                .SectChAnalogUnit.Add(New InvTraceInfoClass.Section_ChAnalogUnit())
                With .SectChAnalogUnit.Item(1)


                    'Call 3.3.2.c
                    .RegName_SourceA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-11")
                    'Call 3.3.3.a & c
                    .RegName_SourceTypeA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-70")

                    .Value_SourceTypeA = New Dictionary(Of Double, Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType)
                    .Value_SourceTypeA.Add(0.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("$0,$0002,0"))
                    .Value_SourceTypeA.Add(1.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("$2,$0002,1"))
                    'Call 3.3.5.a
                    .RegName_RamAddrH = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-74")
                    'Call 3.3.5.d
                    .RegName_RamAddrL = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-75")
                    .Range_RamAddr.Add(New Draviria.Inverter.Trace.InvTraceInfoClass.Key_MinMax("$00000000,$FFFFFFFF"))
                    'between 3.5.1 and 3.5.4
                    .RegName_RamType = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-76")
                    'between SECTION 3.5 & Call 3.5.1.c
                    .Value_RamType.Add(0.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("0,$FFFF,BYTE,L"))
                    .Value_RamType.Add(1.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("1,$FFFF,CHAR,L"))
                    .Value_RamType.Add(2.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("2,$FFFF,WORD,L"))
                    .Value_RamType.Add(3.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("3,$FFFF,SHORT,L"))
                    .Value_RamType.Add(4.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("4,$FFFF,DWORD,L"))
                    .Value_RamType.Add(5.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("5,$FFFF,LONG,L"))
                End With
                'Call 3.3.2.a
                .SectChAnalogUnit.Add(New InvTraceInfoClass.Section_ChAnalogUnit())
                With .SectChAnalogUnit.Item(2)


                    'Call 3.3.2.c
                    .RegName_SourceA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-12")
                    'Call 3.3.3.a & c
                    .RegName_SourceTypeA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-70")
                    .Value_SourceTypeA = New Dictionary(Of Double, Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType)
                    .Value_SourceTypeA.Add(0.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("$0,$0004,0"))
                    .Value_SourceTypeA.Add(1.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("$4,$0004,1"))
                    'Call 3.3.5.a
                    .RegName_RamAddrH = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-77")
                    'Call 3.3.5.d
                    .RegName_RamAddrL = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-78")
                    .Range_RamAddr.Add(New Draviria.Inverter.Trace.InvTraceInfoClass.Key_MinMax("$00000000,$FFFFFFFF"))
                    'between 3.5.1 and 3.5.4
                    .RegName_RamType = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-79")
                    'between SECTION 3.5 & Call 3.5.1.c
                    .Value_RamType.Add(0.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("0,$FFFF,BYTE,L"))
                    .Value_RamType.Add(1.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("1,$FFFF,CHAR,L"))
                    .Value_RamType.Add(2.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("2,$FFFF,WORD,L"))
                    .Value_RamType.Add(3.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("3,$FFFF,SHORT,L"))
                    .Value_RamType.Add(4.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("4,$FFFF,DWORD,L"))
                    .Value_RamType.Add(5.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("5,$FFFF,LONG,L"))

                End With
                'Call 3.3.2.a
                .SectChAnalogUnit.Add(New InvTraceInfoClass.Section_ChAnalogUnit())
                With .SectChAnalogUnit.Item(3)


                    'Call 3.3.2.c
                    .RegName_SourceA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-13")
                    'Call 3.3.3.a & c
                    .RegName_SourceTypeA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-70")

                    .Value_SourceTypeA = New Dictionary(Of Double, Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType)
                    .Value_SourceTypeA.Add(0.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("$0,$0008,0"))
                    .Value_SourceTypeA.Add(1.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("$8,$0008,1"))

                    'Call 3.3.5.a
                    .RegName_RamAddrH = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-80")
                    'Call 3.3.5.d
                    .RegName_RamAddrL = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-81")
                    .Range_RamAddr.Add(New Draviria.Inverter.Trace.InvTraceInfoClass.Key_MinMax("$00000000,$FFFFFFFF"))
                    'between 3.5.1 and 3.5.4
                    .RegName_RamType = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-82")
                    'between SECTION 3.5 & Call 3.5.1.c
                    .Value_RamType.Add(0.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("0,$FFFF,BYTE,L"))
                    .Value_RamType.Add(1.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("1,$FFFF,CHAR,L"))
                    .Value_RamType.Add(2.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("2,$FFFF,WORD,L"))
                    .Value_RamType.Add(3.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("3,$FFFF,SHORT,L"))
                    .Value_RamType.Add(4.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("4,$FFFF,DWORD,L"))
                    .Value_RamType.Add(5.0, New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskStypeEndian("5,$FFFF,LONG,L"))

                End With
                'Call 3.3.2.a
                .SectChAnalogUnit.Add(New InvTraceInfoClass.Section_ChAnalogUnit())
                ' Units 4 to 7 configure only a source register, so ReadSetting and
                ' WriteAnalogChannel treat them as parameter sources.
                With .SectChAnalogUnit.Item(4)
                    'Call 3.3.2.c
                    .RegName_SourceA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-14")
                End With
                'Call 3.3.2.a
                .SectChAnalogUnit.Add(New InvTraceInfoClass.Section_ChAnalogUnit())
                With .SectChAnalogUnit.Item(5)
                    'Call 3.3.2.c
                    .RegName_SourceA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-15")
                End With
                'Call 3.3.2.a
                .SectChAnalogUnit.Add(New InvTraceInfoClass.Section_ChAnalogUnit())
                With .SectChAnalogUnit.Item(6)
                    'Call 3.3.2.c
                    .RegName_SourceA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-16")
                End With
                'Call 3.3.2.a
                .SectChAnalogUnit.Add(New InvTraceInfoClass.Section_ChAnalogUnit())
                With .SectChAnalogUnit.Item(7)
                    'Call 3.3.2.c
                    .RegName_SourceA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-17")
                End With
                'Call 3.3.6.a
                .SectChDigitalUnit.Add(New InvTraceInfoClass.Section_ChDigitalUnit())
                ' Each digital unit gets input and output source registers plus a direction
                ' register, whose input and output values WriteDigitalChannel writes and
                ' ReadSetting tests.
                With .SectChDigitalUnit.Item(0)
                    'Call 3.3.6.c
                    .RegName_SourceD_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-21")
                    'Call 3.3.7.c
                    .RegName_SourceD_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-22")
                    'between 3.6.6 & 6.7
                    .RegName_DIO = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-20")
                    .Value_DIO_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("0,$FFFF")
                    .Value_DIO_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("1,$FFFF")
                End With
                'Call 3.3.6.a
                .SectChDigitalUnit.Add(New InvTraceInfoClass.Section_ChDigitalUnit())
                With .SectChDigitalUnit.Item(1)
                    'Call 3.3.6.c
                    .RegName_SourceD_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-24")
                    'Call 3.3.7.c
                    .RegName_SourceD_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-25")
                    'between 3.6.6 & 6.7
                    .RegName_DIO = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-23")
                    .Value_DIO_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("0,$FFFF")
                    .Value_DIO_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("1,$FFFF")
                End With
                'Call 3.3.6.a
                .SectChDigitalUnit.Add(New InvTraceInfoClass.Section_ChDigitalUnit())
                With .SectChDigitalUnit.Item(2)
                    'Call 3.3.6.c
                    .RegName_SourceD_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-27")
                    'Call 3.3.7.c
                    .RegName_SourceD_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-28")
                    'between 3.6.6 & 6.7
                    .RegName_DIO = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-26")
                    .Value_DIO_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("0,$FFFF")
                    .Value_DIO_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("1,$FFFF")
                End With
                'Call 3.3.6.a
                .SectChDigitalUnit.Add(New InvTraceInfoClass.Section_ChDigitalUnit())
                With .SectChDigitalUnit.Item(3)
                    'Call 3.3.6.c
                    .RegName_SourceD_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-30")
                    'Call 3.3.7.c
                    .RegName_SourceD_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-31")
                    'between 3.6.6 & 6.7
                    .RegName_DIO = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-29")
                    .Value_DIO_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("0,$FFFF")
                    .Value_DIO_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("1,$FFFF")
                End With
                'Call 3.3.6.a
                .SectChDigitalUnit.Add(New InvTraceInfoClass.Section_ChDigitalUnit())
                With .SectChDigitalUnit.Item(4)
                    'Call 3.3.6.c
                    .RegName_SourceD_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-33")
                    'Call 3.3.7.c
                    .RegName_SourceD_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-34")
                    'between 3.6.6 & 6.7
                    .RegName_DIO = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-32")
                    .Value_DIO_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("0,$FFFF")
                    .Value_DIO_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("1,$FFFF")
                End With
                'Call 3.3.6.a
                .SectChDigitalUnit.Add(New InvTraceInfoClass.Section_ChDigitalUnit())
                With .SectChDigitalUnit.Item(5)
                    'Call 3.3.6.c
                    .RegName_SourceD_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-36")
                    'Call 3.3.7.c
                    .RegName_SourceD_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-37")
                    'between 3.6.6 & 6.7
                    .RegName_DIO = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-35")
                    .Value_DIO_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("0,$FFFF")
                    .Value_DIO_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("1,$FFFF")
                End With
                'Call 3.3.6.a
                .SectChDigitalUnit.Add(New InvTraceInfoClass.Section_ChDigitalUnit())
                With .SectChDigitalUnit.Item(6)
                    'Call 3.3.6.c
                    .RegName_SourceD_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-39")
                    'Call 3.3.7.c
                    .RegName_SourceD_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-40")
                    'between 3.6.6 & 6.7
                    .RegName_DIO = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-38")
                    .Value_DIO_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("0,$FFFF")
                    .Value_DIO_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("1,$FFFF")
                End With
                'Call 3.3.6.a
                .SectChDigitalUnit.Add(New InvTraceInfoClass.Section_ChDigitalUnit())
                With .SectChDigitalUnit.Item(7)
                    'Call 3.3.6.c
                    .RegName_SourceD_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-42")
                    'Call 3.3.7.c
                    .RegName_SourceD_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-43")
                    'between 3.6.6 & 6.7
                    .RegName_DIO = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-41")
                    .Value_DIO_Input = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("0,$FFFF")
                    .Value_DIO_Output = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmask("1,$FFFF")
                End With
                'Call 3.3.8.1
                .SectTriggerConv = New InvTraceInfoClass.Section_TriggerConv()
                ' Trigger condition and pre-trigger registers, used by WriteConvTrigger and
                ' ReadSetting.
                With .SectTriggerConv
                    'Call 3.3.8.2.a
                    .RegName_TriggerCondition = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-58")
                    'Call 3.3.8.2.b
                    .RegName_PreTrigger = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-59")
                End With
                'Call 3.3.8.3.a ( inject SectTriggerUnit)
                .SectTriggerUnit.Add(New InvTraceInfoClass.Section_TriggerUnit())
                ' Two trigger units, each with selection, level, analog action and digital action
                ' registers. Item_TriggerSelect has a single entry keyed 0, and WriteTrigger and
                ' ReadSetting look it up by the unit's selection value.
                With .SectTriggerUnit.Item(0)
                    'Call 3.3.8.a
                    .RegName_TriggerSelect = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-50")
                    'Call 3. 3.8.3.c.i.2.f.a
                    .RegName_TriggerLevel = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-52")
                    'Call 3.3.8.3.c.i.3.c.a
                    .RegName_TriggerActionA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-51")
                    'Call 3.3.8.3.c.ii.3.c.a
                    .RegName_TriggerActionD = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-53")
                    ' call 3.3.8.3.b.iii.1.1
                    .Item_TriggerSelect = New Dictionary(Of Double, Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType)
                    .Item_TriggerSelect.Add(CDbl(0), New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("0,$FFFF,1"))

                End With
                'Call 3.3.8.3.a
                .SectTriggerUnit.Add(New InvTraceInfoClass.Section_TriggerUnit())
                With .SectTriggerUnit.Item(1)
                    'Call 3.3.8.a
                    .RegName_TriggerSelect = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-54")
                    'Call 3.3.8.3.c.a.a
                    .RegName_TriggerLevel = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-56")
                    'Call 3.3.8.3.c.i.3.c.a
                    .RegName_TriggerActionA = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-55")
                    'Call 3.3.8.3.c.ii.3.c.a
                    .RegName_TriggerActionD = New Draviria.Inverter.Trace.InvTraceInfoClass.Key_Regname("Ud-57")
                    ' call 3.3.8.3.b.iii.1.1
                    .Item_TriggerSelect = New Dictionary(Of Double, Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType)
                    .Item_TriggerSelect.Add(CDbl(0), New Draviria.Inverter.Trace.InvTraceInfoClass.Key_ValueBitmaskType("0,$FFFF,1"))

                End With




                'Call 3.4.i Irrelevance.
                'Call 3.4.ii nothing
                .SectSamplingData = New InvTraceInfoClass.Section_SamplingData()
                ' Sampling layout in line order: eight analog items followed by eight digital
                ' items. GetTraceData consumes them in exactly this order when it decodes a line.
                With .SectSamplingData

                    '[0,0,MSB,Optional] Ch is index of setting.data.channel. If data type is parameter. ReadSize is size of data type.
                    '                   If data type is address. LSB is Lowest Byte on INV at most significant bit on OS,
                    '                           MSB is Highest Byte on INV at most significant bit on OS.
                    '
                    '[0,Optional]
                    'Call 3.4.ii.b  : 1.a
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataA("0,0,MSB,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataA("1,0,MSB,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataA("2,0,MSB,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataA("3,0,MSB,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataA("4,0,MSB,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataA("5,0,MSB,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataA("6,0,MSB,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataA("7,0,MSB,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataD("0,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataD("1,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataD("2,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataD("3,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataD("4,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataD("5,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataD("6,Optional"))
                    .itemList.Add(New InvTraceInfoClass.Key_Item_DataD("7,Optional"))

                End With
            End With
        End Sub

#End Region

#End Region

#Region "[ Variable ]"
        ''' <summary>
        ''' Interface object that supplies the shared parameter table, the trace map, the online
        ''' connection list and the parameter store; it is assigned in the constructor.
        ''' </summary>
        Private mFdtInterface As FdtInterfaceImpl
#End Region



    End Class

End Namespace
