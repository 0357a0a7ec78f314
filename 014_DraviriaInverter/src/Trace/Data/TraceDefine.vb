' Holds an inverter's trace configuration as seven sub-settings: mode, analog data, digital
' signal, sampling, trigger, graph and main form. It moves this configuration between the device
' and the screen. A Setting is filled in one of three ways: from the device through DataAccess, by
' copying another Setting, or with defaults sized from the InvTraceInfoClass model tables.
' ModeSetting and DataSetting follow the same three construction paths and use isValid to flag
' that a device read completed. CompareSetting sorts the differences between two Settings into
' parameter, graph and range changes, ToCopyGraphSetting carries display-only fields across, and
' SetParameter writes the whole configuration back through DataAccess using register names from
' the model tables.
Imports System.Runtime.InteropServices

Namespace Trace.Data
    <ComVisible(False)> _
    Public Class Setting
        Public Mode As ModeSetting
        Public Data As DataSetting
        Public Signal As SignalSetting
        Public Sampling As SamplingSetting
        Public Trigger As TriggerSetting
        Public Graph As GraphSetting
        Public MainFormSetting As MainFormSetting

        ''' <summary>
        ''' Device accessor used for reads in InitializeMember and for all writes in SetParameter;
        ''' it stays Nothing when the Setting is built with the model-only constructor.
        ''' </summary>
        Private mDataAccess As DataAccess
        ''' <summary>
        ''' Model tables that supply register names, channel and trigger unit counts, and the trace
        ''' mode conversion table.
        ''' </summary>
        Private mInvTraceInfo As InvTraceInfoClass
#Region "Property"
        ''' <summary>
        ''' True only when all seven sub-settings report valid, so a single sub-setting whose device
        ''' read stopped early makes the whole Setting invalid.
        ''' </summary>
        Public ReadOnly Property isValid() As Boolean
            Get
                If Mode.isValid = False Then Return False
                If Data.isValid = False Then Return False
                If Signal.isValid = False Then Return False
                If Sampling.isValid = False Then Return False
                If Trigger.isValid = False Then Return False
                If Graph.isValid = False Then Return False
                If MainFormSetting.isValid = False Then Return False
                Return True
            End Get
        End Property
#End Region
#Region "Constructor"
        ''' <summary>
        ''' Reads the current configuration from the device: the model tables are taken from the
        ''' accessor, then InitializeMember builds each sub-setting from device registers.
        ''' </summary>
        Public Sub New(ByVal dataAccess As Trace.DataAccess)
            Me.mDataAccess = dataAccess
            Me.mInvTraceInfo = dataAccess.mInvTraceInfo
            InitializeMember()
        End Sub
        ''' <summary>
        ''' Builds each sub-setting as a new object through its copy constructor while keeping the
        ''' supplied accessor; when newValue is Nothing it falls back to a device read, as the first
        ''' constructor does.
        ''' </summary>
        Public Sub New(ByVal dataAccess As Trace.DataAccess, ByVal newValue As Setting)
            Me.mDataAccess = dataAccess
            Me.mInvTraceInfo = dataAccess.mInvTraceInfo
            If (newValue Is Nothing) Then
                InitializeMember()
            Else
                With newValue
                    Me.Mode = New Trace.Data.ModeSetting(.Mode)
                    Me.Data = New Trace.Data.DataSetting(.Data)
                    Me.Signal = New Trace.Data.SignalSetting(.Signal)
                    Me.Sampling = New Trace.Data.SamplingSetting(.Sampling)
                    Me.Trigger = New Trace.Data.TriggerSetting(.Trigger)
                    Me.Graph = New Trace.Data.GraphSetting(.Graph)
                    Me.MainFormSetting = New Trace.Data.MainFormSetting(.MainFormSetting)
                End With
            End If
        End Sub
        ''' <summary>
        ''' Builds defaults sized from the model tables without reading the device; mDataAccess
        ''' stays Nothing here, so SetParameter needs an instance made by one of the other
        ''' constructors.
        ''' </summary>
        Public Sub New(ByVal invTraceInfo As Trace.InvTraceInfoClass)
            Me.mInvTraceInfo = invTraceInfo
            Me.Mode = New ModeSetting()
            Me.Data = New DataSetting(Me.mInvTraceInfo)
            Me.Signal = New SignalSetting(Me.mInvTraceInfo)
            Me.Sampling = New SamplingSetting()
            Me.Trigger = New TriggerSetting(Me.mInvTraceInfo)
            Me.Graph = New GraphSetting()
            Me.MainFormSetting = New MainFormSetting()
        End Sub
        ''' <summary>
        ''' Graph and MainFormSetting take no device data and are built with their parameterless
        ''' constructors; the other five read their registers through the accessor.
        ''' </summary>
        Private Sub InitializeMember()
            Me.Mode = New ModeSetting(Me.mInvTraceInfo, Me.mDataAccess)
            Me.Data = New DataSetting(Me.mInvTraceInfo, Me.mDataAccess)
            Me.Signal = New SignalSetting(Me.mInvTraceInfo, Me.mDataAccess)
            Me.Sampling = New SamplingSetting(Me.mInvTraceInfo, Me.mDataAccess)
            Me.Trigger = New TriggerSetting(Me.mInvTraceInfo, Me.mDataAccess)
            Me.Graph = New GraphSetting()
            Me.MainFormSetting = New MainFormSetting()
        End Sub
#End Region
#Region "Method"
        ''' <summary>
        ''' Reverse lookup: scans Value_TraceMode for the first entry whose register value equals
        ''' paramValue and returns that entry's type as a mode. For example, an entry with value 3
        ''' and type 1 turns paramValue 3 into mode 1, and Notdefined is returned when nothing
        ''' matches.
        ''' </summary>
        Public Function ToPdnTraceMode(ByVal paramValue As Double) As PdnParser.Modes
            With Me.mInvTraceInfo.SectGeneral
                For Each conv As KeyValuePair(Of Double, Trace.InvTraceInfoClass.Key_ValueBitmaskType) In .Value_TraceMode
                    If (conv.Value.value = paramValue) Then
                        Return System.Convert.ToInt16(conv.Value.type)
                    End If
                Next
            End With
            Return PdnParser.Modes.Notdefined
        End Function
        ''' <summary>
        ''' Forward lookup: the mode code is the dictionary key, widened to Double, and the register
        ''' value it maps to is returned; -1 signals a code missing from the table.
        ''' </summary>
        Public Function ToParameterTraceMode(ByVal traceMode As Integer) As Double
            With Me.mInvTraceInfo.SectGeneral
                Dim ret As Trace.InvTraceInfoClass.Key_ValueBitmaskType = Nothing
                If (.Value_TraceMode.TryGetValue(traceMode, ret) = False) Then
                    Return -1
                End If
                Return ret.value
            End With
        End Function
        ''' <summary>
        ''' Compares this Setting with inSetting and reports three separate verdicts: Param for
        ''' values sent to the device, Graph for display, and Range for axis limits. Returns False
        ''' only when an exception occurs or a trigger source type is unknown, and sets errorMessage
        ''' only in the exception case.
        ''' </summary>
        Public Function CompareSetting(ByRef inSetting As Setting, _
                                        ByRef compResultParam As EnumCompareResult, ByRef compResultGraph As EnumCompareResult, ByRef compResultRange As EnumCompareResult, _
                                        ByRef errorMessage As String) As Boolean
            ' All three verdicts start as Match and are only ever lowered to UnMatch, so any
            ' single difference sticks.
            compResultParam = EnumCompareResult.Match
            compResultGraph = EnumCompareResult.Match
            compResultRange = EnumCompareResult.Match
            Try
                ' Mode differences mark only Param, and comparison continues.
                If (Me.Mode.TraceMode <> inSetting.Mode.TraceMode) Then compResultParam = EnumCompareResult.UnMatch
                If (Me.Mode.isValid <> inSetting.Mode.isValid) Then compResultParam = EnumCompareResult.UnMatch

                ' Structural differences such as this one mark both Param and Graph and return at
                ' once. Later fields are not examined, so Range stays Match even if channel limits
                ' also differ.
                If (Me.Sampling.Interval <> inSetting.Sampling.Interval) Then   ' Param
                    compResultParam = EnumCompareResult.UnMatch
                    compResultGraph = EnumCompareResult.UnMatch
                    Return True
                End If

                If (Me.Data.DataCount <> inSetting.Data.DataCount) Then         ' Param
                    compResultParam = EnumCompareResult.UnMatch
                    compResultGraph = EnumCompareResult.UnMatch
                    Return True
                End If
                ' Channels are indexed by this Setting's count, so inSetting must hold at least as
                ' many; a shorter list raises an index exception that the Catch turns into False.
                For dataCh As Integer = 0 To Me.Data.Channels.Count - 1
                    If Me.Data.Channels(dataCh).Enabled <> inSetting.Data.Channels(dataCh).Enabled Then 'Param
                        compResultParam = EnumCompareResult.UnMatch
                        compResultGraph = EnumCompareResult.UnMatch
                        Return True
                    End If

                    ' Both sides are disabled at this point, so the two channels are compared only
                    ' on the Enabled flag and their other fields may differ freely.
                    If Me.Data.Channels(dataCh).Enabled = False Then Continue For           ' Invalid Channel

                    If Me.Data.Channels(dataCh).Target <> inSetting.Data.Channels(dataCh).Target Then 'Param
                        compResultParam = EnumCompareResult.UnMatch
                        compResultGraph = EnumCompareResult.UnMatch
                        Return True
                    End If
                    ' The target decides which source fields matter: the parameter for Parameter
                    ' targets, and the address and data type for Address targets.
                    If Me.Data.Channels(dataCh).Target = DataTarget.Parameter Then          'Param
                        If (Me.Data.Channels(dataCh).Parameter = inSetting.Data.Channels(dataCh).Parameter) Then
                            'OK
                        Else
                            compResultParam = EnumCompareResult.UnMatch
                            compResultGraph = EnumCompareResult.UnMatch
                            Return True
                        End If
                    ElseIf Me.Data.Channels(dataCh).Target = DataTarget.Address Then        'Param
                        If Me.Data.Channels(dataCh).Address <> inSetting.Data.Channels(dataCh).Address Then
                            compResultParam = EnumCompareResult.UnMatch
                            compResultGraph = EnumCompareResult.UnMatch
                            Return True
                        End If
                        If Me.Data.Channels(dataCh).Type <> inSetting.Data.Channels(dataCh).Type Then
                            compResultParam = EnumCompareResult.UnMatch
                            compResultGraph = EnumCompareResult.UnMatch
                            Return True
                        End If
                    End If

                    ' From here on, differences only lower flags and the loop goes on, so one call
                    ' can report Graph and Range changes together across different channels.
                    If Me.Data.Channels(dataCh).Unit <> inSetting.Data.Channels(dataCh).Unit Then               'Graph
                        compResultGraph = EnumCompareResult.UnMatch
                    End If
                    If Me.Data.Channels(dataCh).Legend <> inSetting.Data.Channels(dataCh).Legend Then           'Graph
                        compResultGraph = EnumCompareResult.UnMatch
                    End If
                    ' Colors are compared by their ARGB value.
                    If Me.Data.Channels(dataCh).LineColor.ToArgb <> inSetting.Data.Channels(dataCh).LineColor.ToArgb Then           'Graph
                        compResultGraph = EnumCompareResult.UnMatch
                    End If
                    If (Me.Data.Channels(dataCh).MinValue <> inSetting.Data.Channels(dataCh).MinValue) Then     'Range
                        compResultRange = EnumCompareResult.UnMatch
                    End If
                    If (Me.Data.Channels(dataCh).MaxValue <> inSetting.Data.Channels(dataCh).MaxValue) Then    'Range
                        compResultRange = EnumCompareResult.UnMatch
                    End If
                    ' DecimalPlaces counts as a Param change only, not a Graph change.
                    If (Me.Data.Channels(dataCh).DecimalPlaces <> inSetting.Data.Channels(dataCh).DecimalPlaces) Then 'Param
                        compResultParam = EnumCompareResult.UnMatch
                    End If
                Next
                ' Signal channels follow the same pattern: count, Enabled, IO and Terminal are
                ' structural, while legend and color affect only Graph.
                If (Me.Signal.SignalCount <> inSetting.Signal.SignalCount) Then         ' Param
                    compResultParam = EnumCompareResult.UnMatch
                    compResultGraph = EnumCompareResult.UnMatch
                    Return True
                End If
                For signalCh As Integer = 0 To Me.Signal.Channels.Count - 1
                    If Me.Signal.Channels(signalCh).Enabled <> inSetting.Signal.Channels(signalCh).Enabled Then    'Param
                        compResultParam = EnumCompareResult.UnMatch
                        compResultGraph = EnumCompareResult.UnMatch
                        Return True
                    End If

                    If Me.Signal.Channels(signalCh).Enabled = False Then Continue For           ' Invalid Channel

                    If Me.Signal.Channels(signalCh).IO <> inSetting.Signal.Channels(signalCh).IO Then 'Param
                        compResultParam = EnumCompareResult.UnMatch
                        compResultGraph = EnumCompareResult.UnMatch
                        Return True
                    End If
                    If Me.Signal.Channels(signalCh).Terminal <> inSetting.Signal.Channels(signalCh).Terminal Then 'Param
                        compResultParam = EnumCompareResult.UnMatch
                        compResultGraph = EnumCompareResult.UnMatch
                        Return True
                    End If
                    If Me.Signal.Channels(signalCh).Legend <> inSetting.Signal.Channels(signalCh).Legend Then       'Graph
                        compResultGraph = EnumCompareResult.UnMatch
                    End If
                    If Me.Signal.Channels(signalCh).LineColor.ToArgb <> inSetting.Signal.Channels(signalCh).LineColor.ToArgb Then       'Graph
                        compResultGraph = EnumCompareResult.UnMatch
                    End If
                Next
                ' A changed condition marks Param but lets comparison continue, whereas a changed
                ' trigger point also marks Graph and returns.
                If Me.Trigger.Condition <> inSetting.Trigger.Condition Then     'Param
                    compResultParam = EnumCompareResult.UnMatch
                End If
                If Me.Trigger.Point <> inSetting.Trigger.Point Then             'Param
                    compResultParam = EnumCompareResult.UnMatch
                    compResultGraph = EnumCompareResult.UnMatch
                    Return True
                End If
                ' Trigger units are compared by position, and the model's unit section at the same
                ' index supplies the source type.
                For triggerCh As Integer = 0 To Me.Trigger.Units.Count - 1
                    If Me.Trigger.Units(triggerCh).Selection <> inSetting.Trigger.Units(triggerCh).Selection Then  'Param
                        compResultParam = EnumCompareResult.UnMatch
                    End If
                    ' The source type is taken from this Setting's selection, so when the two
                    ' selections differ, the Action and Level checks still follow this side's
                    ' type.
                    Dim modelInvTriggerSelect As InvTraceInfoClass.Section_TriggerUnit = Me.mInvTraceInfo.SectTriggerUnit(triggerCh)
                    Dim selection As Double = Me.Trigger.Units(triggerCh).Selection
                    Dim srcType As Trace.Data.TriggerSrcType = TriggerSrcType.Analog
                    If modelInvTriggerSelect.Item_TriggerSelect(selection).type = Trace.Data.TriggerSrcType.Analog Then
                        srcType = TriggerSrcType.Analog
                    ElseIf modelInvTriggerSelect.Item_TriggerSelect(selection).type = Trace.Data.TriggerSrcType.Digital Then
                        srcType = TriggerSrcType.Digital
                    ElseIf modelInvTriggerSelect.Item_TriggerSelect(selection).type = Trace.Data.TriggerSrcType.Trip Then
                        srcType = TriggerSrcType.Trip
                    Else
                        ' A type other than Analog, Digital or Trip ends the comparison with False
                        ' without setting errorMessage; the flags keep whatever values they had
                        ' reached.
                        Return False
                    End If
                    ' Analog sources compare action and level, Digital sources compare only
                    ' action, and Trip sources compare nothing further.
                    If srcType = Trace.Data.TriggerSrcType.Analog Then
                        If Me.Trigger.Units(triggerCh).Action <> inSetting.Trigger.Units(triggerCh).Action Then     'Param
                            compResultParam = EnumCompareResult.UnMatch
                        End If
                        If Me.Trigger.Units(triggerCh).Level <> inSetting.Trigger.Units(triggerCh).Level Then       'Param
                            compResultParam = EnumCompareResult.UnMatch
                        End If
                    ElseIf srcType = Trace.Data.TriggerSrcType.Digital Then
                        If Me.Trigger.Units(triggerCh).Action <> inSetting.Trigger.Units(triggerCh).Action Then     'Param
                            compResultParam = EnumCompareResult.UnMatch
                        End If
                    ElseIf srcType = Trace.Data.TriggerSrcType.Trip Then
                        'nop
                    End If
                Next
                ' The graph appearance fields below affect only the Graph verdict.
                If Me.Graph.GraphTitleVisible <> inSetting.Graph.GraphTitleVisible Then         'Graph
                    compResultGraph = EnumCompareResult.UnMatch
                End If
                If Me.Graph.MeasureVisible <> inSetting.Graph.MeasureVisible Then               'Graph
                    compResultGraph = EnumCompareResult.UnMatch
                End If
                If Me.Graph.GraphBackColor <> inSetting.Graph.GraphBackColor Then 'Graph
                    compResultGraph = EnumCompareResult.UnMatch
                End If
                If Me.Graph.HCur1Color <> inSetting.Graph.HCur1Color Then 'Graph
                    compResultGraph = EnumCompareResult.UnMatch
                End If
                If Me.Graph.HCur2Color <> inSetting.Graph.HCur2Color Then 'Graph
                    compResultGraph = EnumCompareResult.UnMatch
                End If
                If Me.Graph.VCur1Color <> inSetting.Graph.VCur1Color Then 'Graph
                    compResultGraph = EnumCompareResult.UnMatch
                End If
                If Me.Graph.VCur2Color <> inSetting.Graph.VCur2Color Then 'Graph
                    compResultGraph = EnumCompareResult.UnMatch
                End If
                If Me.Graph.TriggerPointColor <> inSetting.Graph.TriggerPointColor Then 'Graph
                    compResultGraph = EnumCompareResult.UnMatch
                End If
            Catch ex As Exception
                errorMessage = ex.Message()
                Return False
            Finally
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Copies display-only values from this Setting into outSetting: the line colors of its
        ''' data and signal channels, plus new copies of Graph and MainFormSetting. The mode,
        ''' sources, sampling and trigger of outSetting are left as they are.
        ''' </summary>
        Public Function ToCopyGraphSetting(ByRef outSetting As Trace.Data.Setting, ByRef errorMessage As String) As Boolean
            Try
                ' The loops are bounded by outSetting's DataCount and SignalCount rather than its
                ' channel lists, so channels beyond those counts keep their colors. This Setting
                ' must have at least that many channels, or the Catch returns False.
                For dataCh As Integer = 0 To outSetting.Data.DataCount - 1
                    outSetting.Data.Channels(dataCh).LineColor = Me.Data.Channels(dataCh).LineColor
                Next
                For signalCh As Integer = 0 To outSetting.Signal.SignalCount - 1
                    outSetting.Signal.Channels(signalCh).LineColor = Me.Signal.Channels(signalCh).LineColor
                Next
                ' New objects are created so the two Settings do not share Graph or
                ' MainFormSetting instances.
                outSetting.Graph = New GraphSetting(Me.Graph)
                outSetting.MainFormSetting = New MainFormSetting(Me.MainFormSetting)
            Catch ex As Exception
                errorMessage = ex.Message()
                Return False
            Finally
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Writes the whole configuration to the device through mDataAccess in a fixed order:
        ''' general mode, cycle and analog count; each analog channel; the digital count; each
        ''' digital channel; trigger condition and point; then each trigger unit. Registers already
        ''' written stay written when it stops early with False.
        ''' </summary>
        Public Function SetParameter(ByRef errorMessage As String) As Boolean
            Dim target As Double = 0
            Dim settingParam As INVInfoClass.ParamInfoTbl = New INVInfoClass.ParamInfoTbl
            Try
                With Me.mInvTraceInfo.SectGeneral
                    ' The mode code is translated back to its register value before writing, as
                    ' described for ToParameterTraceMode.
                    target = Me.ToParameterTraceMode(Me.Mode.TraceMode)
                    Me.mDataAccess.SetValue(.RegName_TraceMode.regname, target)
                    Me.mDataAccess.SetValue(.RegName_TraceCycle.regname, Me.Sampling.Interval)
                    ' Optional registers are written only when the model defines a name for them,
                    ' and most per-channel registers below follow this pattern.
                    If .RegName_TraceCountA IsNot Nothing Then
                        Me.mDataAccess.SetValue(.RegName_TraceCountA.regname, Me.Data.DataCount)
                    End If
                End With

                ' Iterates over the model's analog units, so Data.Channels must have at least that
                ' many entries.
                For dataCh As Integer = 0 To Me.mInvTraceInfo.SectChAnalogUnit.Count - 1            ' Analog data
                    Dim modelInvDataChannel As InvTraceInfoClass.Section_ChAnalogUnit = Me.mInvTraceInfo.SectChAnalogUnit(dataCh)
                    Dim dataDataChannel As DataSettingChannel = Me.Data.Channels(dataCh)
                    If modelInvDataChannel.RegName_CH_EnableA IsNot Nothing Then
                        Me.mDataAccess.SetValue(modelInvDataChannel.RegName_CH_EnableA.regname, CType(dataDataChannel.Enabled, Integer))
                    End If
                    If modelInvDataChannel.RegName_SourceTypeA IsNot Nothing Then
                        ' The source type register is a bit field shared by all channels, so its
                        ' current value is read first and only this channel's bit is changed.
                        Me.mDataAccess.GetParam(modelInvDataChannel.RegName_SourceTypeA.regname, settingParam)
                        Dim invsrcType As Int16 = 0
                        If dataDataChannel.Target = DataTarget.Parameter Then
                            ' A Parameter target clears bit dataCh. For dataCh 2, Not (1 << 2)
                            ' keeps every bit except the one worth 4, so a read value of 7 becomes
                            ' 3.
                            invsrcType = Not (1 << dataCh)
                            target = CType(settingParam.UserValue, Int64) And invsrcType
                        ElseIf dataDataChannel.Target = DataTarget.Address Then
                            ' An Address target shifts the Target enum value to bit position
                            ' dataCh and ORs it in, leaving the other channels' bits untouched.
                            invsrcType = (dataDataChannel.Target << dataCh)
                            target = CType(settingParam.UserValue, Int64) Or invsrcType
                        End If
                        Me.mDataAccess.SetValue(modelInvDataChannel.RegName_SourceTypeA.regname, target)
                    End If

                    If dataDataChannel.Target = DataTarget.Parameter Then
                        If Me.mDataAccess.SetValue(modelInvDataChannel.RegName_SourceA.regname, dataDataChannel.Parameter) = False Then
                        End If
                    ElseIf dataDataChannel.Target = DataTarget.Address Then
                        ' The address is written as two 16-bit halves by formatting it as eight
                        ' hex digits. For example, 0x12345678 becomes 12345678, so the first four
                        ' digits 1234 give addrH (4660) and the last four 5678 give addrL (22136).
                        Dim addr As String = String.Format("{0:X8}", CType(dataDataChannel.Address, UInt64))
                        Dim addrH As UInt64 = Convert.ToUInt64(addr.Substring(0, 4), 16)
                        Dim addrL As UInt64 = Convert.ToUInt64(addr.Substring(4, 4), 16)
                        If modelInvDataChannel.RegName_RamAddrH IsNot Nothing Then
                            Me.mDataAccess.SetValue(modelInvDataChannel.RegName_RamAddrH.regname, CType(addrH, Double))              'Address
                        End If
                        If modelInvDataChannel.RegName_RamAddrL IsNot Nothing Then
                            Me.mDataAccess.SetValue(modelInvDataChannel.RegName_RamAddrL.regname, CType(addrL, Double))
                        End If
                        If modelInvDataChannel.RegName_RamType IsNot Nothing Then
                            Me.mDataAccess.SetValue(modelInvDataChannel.RegName_RamType.regname, CType(dataDataChannel.Type, Double))                'Address
                        End If
                    Else
                        ' A target other than Parameter or Address ends the write with False and
                        ' no errorMessage.
                        Return False
                    End If
                Next

                With Me.mInvTraceInfo.SectGeneral
                    If .RegName_TraceCountD IsNot Nothing Then
                        Me.mDataAccess.SetValue(.RegName_TraceCountD.regname, Me.Signal.SignalCount)
                    End If
                End With

                ' Iterates over the model's digital units, so Signal.Channels must have at least
                ' that many entries.
                For signalCh As Integer = 0 To Me.mInvTraceInfo.SectChDigitalUnit.Count - 1
                    Dim modelInvSignalChannel As InvTraceInfoClass.Section_ChDigitalUnit = Me.mInvTraceInfo.SectChDigitalUnit(signalCh)
                    Dim dataSignalChannel As SignalSettingChannel = Me.Signal.Channels(signalCh)
                    If modelInvSignalChannel.RegName_CH_EnableD IsNot Nothing Then
                        Me.mDataAccess.SetValue(modelInvSignalChannel.RegName_CH_EnableD.regname, CType(dataSignalChannel.Enabled, Integer))         'CH Enable
                    End If
                    'common io, terminal
                    Dim getIO As IOType = IOType.Input
                    ' When the model has no IO register, the channel is treated as an input
                    ' regardless of its IO setting.
                    If modelInvSignalChannel.RegName_DIO IsNot Nothing Then
                        Me.mDataAccess.SetValue(modelInvSignalChannel.RegName_DIO.regname, CType(dataSignalChannel.IO, Double))    'IO
                        getIO = dataSignalChannel.IO
                    Else
                        getIO = IOType.Input
                    End If
                    ' The terminal is written to the input or output source register depending on
                    ' the effective IO direction; any other value ends the write with False.
                    Select Case getIO
                    Case IOType.Input
                        If Me.mDataAccess.SetValue(modelInvSignalChannel.RegName_SourceD_Input.regname, dataSignalChannel.Terminal) = False Then

                        End If
                    Case IOType.Output
                        If Me.mDataAccess.SetValue(modelInvSignalChannel.RegName_SourceD_Output.regname, dataSignalChannel.Terminal) = False Then

                        End If
                    Case Else
                        Return False
                    End Select      'Terminal
                Next

                ' Condition and trigger point are written before the per-unit trigger settings.
                With Me.mInvTraceInfo.SectTriggerConv
                    Me.mDataAccess.SetValue(.RegName_TriggerCondition.regname, Me.Trigger.Condition)
                    Me.mDataAccess.SetValue(.RegName_PreTrigger.regname, Me.Trigger.Point)          'Trigger point
                End With

                For triggerCh As Integer = 0 To Me.mInvTraceInfo.SectTriggerUnit.Count - 1
                    Dim modelInvTrigger As InvTraceInfoClass.Section_TriggerUnit = Me.mInvTraceInfo.SectTriggerUnit(triggerCh)
                    Dim dataTrigger As TriggerSettingUnit = Me.Trigger.Units(triggerCh)
                    ' The selection is written first; its source type, looked up in the model's
                    ' selection table, then decides which action and level registers apply.
                    Me.mDataAccess.SetValue(modelInvTrigger.RegName_TriggerSelect.regname, dataTrigger.Selection)
                    Dim srcType As Trace.Data.TriggerSrcType = TriggerSrcType.Analog
                    If modelInvTrigger.Item_TriggerSelect(dataTrigger.Selection).type = Trace.Data.TriggerSrcType.Analog Then
                        srcType = TriggerSrcType.Analog
                    ElseIf modelInvTrigger.Item_TriggerSelect(dataTrigger.Selection).type = Trace.Data.TriggerSrcType.Digital Then
                        srcType = TriggerSrcType.Digital
                    ElseIf modelInvTrigger.Item_TriggerSelect(dataTrigger.Selection).type = Trace.Data.TriggerSrcType.Trip Then
                        srcType = TriggerSrcType.Trip
                    Else
                        Return False
                    End If
                    ' Analog sources write action and level, Digital sources write the digital
                    ' action register, and Trip sources write nothing more.
                    If srcType = Trace.Data.TriggerSrcType.Analog Then
                        If modelInvTrigger.RegName_TriggerActionA IsNot Nothing Then
                            Me.mDataAccess.SetValue(modelInvTrigger.RegName_TriggerActionA.regname, dataTrigger.Action)    'Trigger action/level
                        End If
                        If modelInvTrigger.RegName_TriggerLevel IsNot Nothing Then
                            Me.mDataAccess.SetValue(modelInvTrigger.RegName_TriggerLevel.regname, dataTrigger.Level)        'Trigger action/level
                        End If
                    ElseIf srcType = Trace.Data.TriggerSrcType.Digital Then
                        If modelInvTrigger.RegName_TriggerActionD IsNot Nothing Then
                            Me.mDataAccess.SetValue(modelInvTrigger.RegName_TriggerActionD.regname, dataTrigger.Action)    'Trigger action/level
                        End If
                    ElseIf srcType = Trace.Data.TriggerSrcType.Trip Then
                        'nop
                    Else
                        Return False
                    End If
                Next
            Catch ex As Exception
                ' Any exception, such as a register name that is Nothing or a channel list shorter
                ' than the model, is reported through errorMessage with False.
                errorMessage = ex.Message()
                Return False
            End Try
            Return True
        End Function
        ''' <summary>
        ''' Shows an information message naming the trace mode register and the value the current
        ''' mode maps to, formatted as regname=value with the value as a whole number. Shows nothing
        ''' when the mode is not in Value_TraceMode.
        ''' </summary>
        Public Sub ShowMsgUpdateTraceMode()
            With Me.mInvTraceInfo.SectGeneral
                Dim conv As Trace.InvTraceInfoClass.Key_ValueBitmaskType = Nothing
                If (.Value_TraceMode.TryGetValue(Me.Mode.TraceMode, conv) = True) Then
                    Dim value As String = .RegName_TraceMode.regname & "=" & System.Convert.ToInt16(conv.value).ToString
                    Dim msg As String = String.Format(My.Resources.Strings.TraceInverterModeChange, value)
                    MessageBox.Show(msg, My.Resources.Strings.TraceStartTitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End With
        End Sub
#End Region
    End Class
    ''' <summary>
    ''' Holds the trace mode as a type code together with its display text; isValid records whether
    ''' a device read completed.
    ''' </summary>
    <ComVisible(False)> _
    Public Class ModeSetting
#Region "Member"
        ''' <summary>
        ''' Mode type code; codes 0, 1 and 2 have display texts, and any other code gets an empty
        ''' text.
        ''' </summary>
        Public TraceMode As Integer
        Public TraceModeText As String
#End Region
#Region "Property"
        Private mIsValid As Boolean = False
        Public Property isValid() As Boolean
            Get
                Return Me.mIsValid
            End Get
            Set(ByVal value As Boolean)
                Me.mIsValid = value
            End Set
        End Property
#End Region
#Region "Constructor"
        ''' <summary>
        ''' Reads the mode from the device through InitializeMember.
        ''' </summary>
        Public Sub New(ByVal invTraceInfo As Trace.InvTraceInfoClass, ByVal dataAccess As Trace.DataAccess)
            InitializeMember(invTraceInfo, dataAccess)
        End Sub
        ''' <summary>
        ''' Copies the mode code and validity but rebuilds the text from the code instead of copying
        ''' it; Nothing yields mode 0, its text, and an invalid state.
        ''' </summary>
        Public Sub New(ByVal newValue As ModeSetting)
            If (newValue Is Nothing) Then
                Me.TraceMode = 0
                Me.TraceModeText = My.Resources.Strings.TraceMode_Single
                Me.mIsValid = False
            Else
                With newValue
                    Me.TraceMode = .TraceMode
                    Me.SetTraceModeText()
                    Me.mIsValid = .isValid
                End With
            End If
        End Sub
        Public Sub New()
            Me.TraceMode = 0
            Me.TraceModeText = My.Resources.Strings.TraceMode_Single
            Me.mIsValid = False
        End Sub
#End Region
#Region "Method"
        ''' <summary>
        ''' Maps the code to a resource string. TraceModeText is not updated when TraceMode is
        ''' assigned, so call this after changing the code.
        ''' </summary>
        Public Sub SetTraceModeText()
            If (Me.TraceMode = 0) Then
                Me.TraceModeText = My.Resources.Strings.TraceMode_Single
            ElseIf (Me.TraceMode = 1) Then
                Me.TraceModeText = My.Resources.Strings.TraceMode_Auto
            ElseIf (Me.TraceMode = 2) Then
                Me.TraceModeText = My.Resources.Strings.TraceMode_Roll
            Else
                Me.TraceModeText = String.Empty
            End If
        End Sub
        ''' <summary>
        ''' Reads the mode register and reverse-maps its user value through Value_TraceMode, as
        ''' ToPdnTraceMode does. A failed read returns early with mode 0 and isValid False, while a
        ''' value with no matching entry still counts as valid with mode 0.
        ''' </summary>
        Private Sub InitializeMember(ByVal invTraceInfo As Trace.InvTraceInfoClass, ByVal dataAccess As Trace.DataAccess)
            Me.TraceMode = 0       'Set default value
            Me.mIsValid = False
            With invTraceInfo.SectGeneral
                Dim inv As INVInfoClass.ParamInfoTbl = New INVInfoClass.ParamInfoTbl
                If dataAccess.GetParam(.RegName_TraceMode.regname, inv) = False Then Return
                For Each conv As KeyValuePair(Of Double, Trace.InvTraceInfoClass.Key_ValueBitmaskType) In .Value_TraceMode
                    If (conv.Value.value = inv.UserValue) Then
                        Me.TraceMode = System.Convert.ToInt32(conv.Value.type)
                        Exit For
                    End If
                Next
                Me.SetTraceModeText()
                Me.mIsValid = True  'Completed initialize member.
            End With
        End Sub
#End Region
    End Class
    ''' <summary>
    ''' Holds the analog trace count and one DataSettingChannel per analog unit of the model;
    ''' isValid marks a completed device read.
    ''' </summary>
    <ComVisible(False)> _
    Public Class DataSetting
#Region "Member"
        ''' <summary>
        ''' Number of analog channels to trace, held as a Double as read from the register.
        ''' </summary>
        Public DataCount As Double
        Public Channels As List(Of DataSettingChannel)
#End Region
#Region "Property"
        Private mIsValid As Boolean = False
        Public Property isValid() As Boolean
            Get
                Return Me.mIsValid
            End Get
            Set(ByVal value As Boolean)
                Me.mIsValid = value
            End Set
        End Property
#End Region
#Region "Constructor"
        Public Sub New(ByVal invTraceInfo As Trace.InvTraceInfoClass, ByVal dataAccess As Trace.DataAccess)
            InitializeMember(invTraceInfo, dataAccess)
        End Sub
        ''' <summary>
        ''' Copy constructor that creates a new channel object for each source channel; Nothing or a
        ''' missing channel list gives an empty, invalid setting.
        ''' </summary>
        Public Sub New(ByVal newValue As DataSetting)
            If (newValue Is Nothing) OrElse (newValue.Channels Is Nothing) Then
                Me.DataCount = 0
                Me.Channels = New List(Of Trace.Data.DataSettingChannel)
                Me.mIsValid = False
            Else
                With newValue
                    Me.DataCount = .DataCount
                    Me.Channels = New List(Of Trace.Data.DataSettingChannel)
                    For Each chData As Trace.Data.DataSettingChannel In .Channels
                        'Add Data Channels
                        Me.Channels.Add(New Trace.Data.DataSettingChannel(chData))
                    Next
                    Me.mIsValid = .isValid
                End With
            End If
        End Sub
        ''' <summary>
        ''' Default form: DataCount is 0 and there is one blank channel per analog unit, so channel
        ''' indexes line up with the model before any device read.
        ''' </summary>
        Public Sub New(ByVal invTraceInfo As Trace.InvTraceInfoClass)
            Me.DataCount = 0 'Set default value
            Me.Channels = New List(Of Trace.Data.DataSettingChannel)
            For dataCh As Integer = 0 To invTraceInfo.SectChAnalogUnit.Count - 1
                'Add Data Channels
                Dim chData As Trace.Data.DataSettingChannel = New Trace.Data.DataSettingChannel()
                Me.Channels.Add(chData)
            Next
            Me.mIsValid = False
        End Sub
        ''' <summary>
        ''' Reads the count and every channel from the device; isValid becomes True only when all
        ''' channels read successfully.
        ''' </summary>
        Private Sub InitializeMember(ByVal invTraceInfo As Trace.InvTraceInfoClass, ByVal dataAccess As Trace.DataAccess)
            Me.DataCount = 0    'Set default value
            Me.Channels = New List(Of Trace.Data.DataSettingChannel)
            Me.mIsValid = False
            Dim inv As INVInfoClass.ParamInfoTbl = New INVInfoClass.ParamInfoTbl
            With invTraceInfo.SectGeneral
                If .RegName_TraceCountA IsNot Nothing Then
                    If dataAccess.GetParam(.RegName_TraceCountA.regname, inv) = False Then Return
                    ' The register value is clamped into its own limits. UserValue 12 with limits
                    ' 1 and 8 gives Max(12, 1) = 12, then Min(12, 8) = 8.
                    Me.DataCount = Math.Min(Math.Max(inv.UserValue, inv.MinValue), inv.MaxValue)
                Else
                    ' Without a count register, every analog unit of the model is counted.
                    Me.DataCount = invTraceInfo.SectChAnalogUnit.Count
                End If
            End With

            If invTraceInfo.SectChAnalogUnit Is Nothing Then Return
            For dataCh As Integer = 0 To invTraceInfo.SectChAnalogUnit.Count - 1
                'Add Data Channels
                Dim chData As Trace.Data.DataSettingChannel = New Trace.Data.DataSettingChannel(dataCh, invTraceInfo, dataAccess)
                ' The first channel that fails to read stops the loop, leaving Channels with only
                ' the earlier channels and isValid False.
                If chData.isValid = False Then Return
                Me.Channels.Add(chData)
            Next
            Me.mIsValid = True  'Completed initialize member.
        End Sub
#End Region
    End Class
End Namespace
