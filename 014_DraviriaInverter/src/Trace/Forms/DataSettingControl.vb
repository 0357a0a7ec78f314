' Lets the user edit the trace setting of one analog channel: whether it is enabled, whether it
' samples a parameter register or a raw RAM address, and its unit, value range, legend and line
' colour. The constructor stores the channel index, the data access object, the shared setting and
' the trace info taken from the data access. On Load the control checks that the channel exists,
' fills its combo boxes through InitializeControl and CheckTarget, then restores either the saved
' channel or defaults read from the device parameters. Only after that does it attach the
' SelectedIndexChanged handlers, which route through the OnXxxUpdated methods to refresh
' visibility, unit, decimal places and range. The owner calls UpdateSetting to validate the fields
' and write them back; the result is also stored in the channel's isValid flag.
Imports System.Windows.Forms
Imports Draviria.Inverter.Trace.Const
Imports Draviria.Inverter.Trace.Data

Namespace Trace.Forms
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Public Class DataSettingControl
    ''' <summary>
    ''' Wraps one type entry from the trace info so it can be the display object in ComboBoxType.
    ''' Each property maps the type string to a fixed figure; for example "SHORT" gives
    ''' -32768..32767, 2 bytes, signed. An unrecognised type string gives empty text, a 0..0 range,
    ''' size 0 and unsigned.
    ''' </summary>
    Private Class ComboBoxTypeItem
        Public Sub New(ByVal info As InvTraceInfoClass.Key_ValueBitmaskStypeEndian)
            MyClass.mInfo = info
        End Sub
        ''' <summary>
        ''' The combo box shows the bound "Value", which is this object, so the localized type name
        ''' it displays comes from this override.
        ''' </summary>
        Public Overrides Function ToString() As String
            Select Case MyClass.mInfo.type
                Case "BYTE"
                    Return My.Resources.Strings.TraceType_BYTE
                Case "CHAR"
                    Return My.Resources.Strings.TraceType_CHAR
                Case "WORD"
                    Return My.Resources.Strings.TraceType_WORD
                Case "SHORT"
                    Return My.Resources.Strings.TraceType_SHORT
                Case "DWORD"
                    Return My.Resources.Strings.TraceType_DWORD
                Case "LONG"
                    Return My.Resources.Strings.TraceType_LONG
                Case Else
                    Return String.Empty
            End Select
        End Function
        Private mInfo As InvTraceInfoClass.Key_ValueBitmaskStypeEndian
        ''' <summary>
        ''' Double is used so that the LONG minimum and the DWORD maximum both fit.
        ''' </summary>
        Public ReadOnly Property MinValue() As Double
            Get
                Select Case MyClass.mInfo.type
                    Case "BYTE"
                        Return 0
                    Case "CHAR"
                        Return -128
                    Case "WORD"
                        Return 0
                    Case "SHORT"
                        Return -32768
                    Case "DWORD"
                        Return 0
                    Case "LONG"
                        Return -2147483648
                    Case Else
                        Return 0
                End Select
            End Get
        End Property
        ''' <summary>
        ''' 4294967295 for DWORD does not fit in an Integer, so the result is a Double.
        ''' </summary>
        Public ReadOnly Property MaxValue() As Double
            Get
                Select Case MyClass.mInfo.type
                    Case "BYTE"
                        Return 255
                    Case "CHAR"
                        Return 127
                    Case "WORD"
                        Return 65535
                    Case "SHORT"
                        Return 32767
                    Case "DWORD"
                        Return 4294967295
                    Case "LONG"
                        Return 2147483647
                    Case Else
                        Return 0
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Width of the type in bytes; UpdateSetting copies it into the channel when the user
        ''' chooses a RAM type.
        ''' </summary>
        Public ReadOnly Property DataSize() As Decimal
            Get
                Select Case MyClass.mInfo.type
                    Case "BYTE"
                        Return 1
                    Case "CHAR"
                        Return 1
                    Case "WORD"
                        Return 2
                    Case "SHORT"
                        Return 2
                    Case "DWORD"
                        Return 4
                    Case "LONG"
                        Return 4
                    Case Else
                        Return 0
                End Select
            End Get
        End Property
        ''' <summary>
        ''' True for CHAR, SHORT and LONG, the signed types; False otherwise.
        ''' </summary>
        Public ReadOnly Property Sign() As Boolean
            Get
                Select Case MyClass.mInfo.type
                    Case "BYTE"
                        Return False
                    Case "CHAR"
                        Return True
                    Case "WORD"
                        Return False
                    Case "SHORT"
                        Return True
                    Case "DWORD"
                        Return False
                    Case "LONG"
                        Return True
                    Case Else
                        Return False
                End Select
            End Get
        End Property
    End Class

#Region "Declarations"

    ''' <summary>
    ''' レジスタの最小値
    ''' </summary>
    Private Const RANGE_MIN As Integer = -32768
    ''' <summary>
    ''' レジスタの最大値
    ''' </summary>
    Private Const RANGE_MAX As Integer = 65535

    ''' <summary>
    ''' チャンネルが有効かどうかのイベントを通知する
    ''' </summary>
    Public Delegate Sub EnabledChannelEventHandler()
    ''' <summary>
    ''' チャンネルが有効かどうかを通知する
    ''' </summary>
    Public Event EnabledChannelDelegate As EnabledChannelEventHandler

    ''' <summary>
    ''' Channel index, used both into mSetting.Data.Channels and into mTraceInfo.SectChAnalogUnit,
    ''' so both lists must be ordered the same way.
    ''' </summary>
    Private mNumber As Integer
    Private mDataAccess As DataAccess
    Private mSetting As Data.Setting
    ''' <summary>
    ''' Trace definition shared through the data access object; every lookup of registers, types and
    ''' ranges in this control goes through it.
    ''' </summary>
    Private mTraceInfo As InvTraceInfoClass

#End Region

    ''' <summary>
    ''' Stores the collaborators before any event handler can run; Load relies on all four fields.
    ''' </summary>
    Public Sub New(ByVal number As Integer, ByVal dataAccess As DataAccess, ByVal setting As Data.Setting)
        MyBase.New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        Me.InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        MyClass.mNumber = number
        MyClass.mDataAccess = dataAccess
        MyClass.mSetting = setting
        MyClass.mTraceInfo = MyClass.mDataAccess.mInvTraceInfo
        ' The designer text of LabelTitle acts as a format pattern, and the channel number fills
        ' its placeholder.
        Me.LabelTitle.Text = String.Format(Me.LabelTitle.Text, number)
    End Sub


    ''' <summary>
    ''' Validates the controls and writes them into the channel. On the first invalid field it shows
    ''' a warning, focuses that field and returns False. It returns True for a disabled channel or
    ''' when every field passes.
    ''' </summary>
    Public Function UpdateSetting() As Boolean
        ' Seeds the implicit return variable, which the Finally block reads to record the outcome.
        UpdateSetting = False

        Dim message As String = String.Empty
        Dim cation As String = String.Empty
        Try
            Dim errorAddress As String = String.Empty
            Dim ramInfo As Boolean

            ' Marks the channel invalid while its fields are rewritten; the Finally block sets the
            ' final state.
            MyClass.mSetting.Data.Channels(MyClass.mNumber).isValid = False
            Dim channel As Data.DataSettingChannel = MyClass.mSetting.Data.Channels(MyClass.mNumber)
            Dim chInfo As InvTraceInfoClass.Section_ChAnalogUnit
            chInfo = MyClass.mTraceInfo.SectChAnalogUnit(MyClass.mNumber)
            ' With a trace-count register, the enabled state is this control's own Enabled
            ' property. Otherwise, with a per-channel enable register, it comes from
            ' ComboBoxEnabled. With neither, the stored value is kept.
            If MyClass.mTraceInfo.SectGeneral.RegName_TraceCountA IsNot Nothing Then
                channel.Enabled = MyClass.Enabled
            ElseIf chInfo.RegName_CH_EnableA IsNot Nothing Then
                channel.Enabled = CBool(Me.ComboBoxEnabled.SelectedValue)
            End If

            ' A disabled channel skips every check, and the Finally block marks it valid.
            If channel.Enabled = False Then
                Return True
            End If

            channel.Target = CType(ComboBoxTraceTarget.SelectedValue, DataTarget)

            ' Parameter target: a selection is required, and the selected register value must map
            ' to parameter info through GetRegToParam.
            If DataTarget.Parameter = channel.Target Then
                If String.IsNullOrEmpty(Me.ComboBoxParameter.Text) Then
                    message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                    message = String.Format(My.Resources.Strings.SelectValueMessage, message, Me.LabelParameter.Text)
                    MessageBox.Show(message, _
                                My.Resources.Strings.TitleTraceSetting, _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.ComboBoxParameter.Focus()
                    Return False
                End If

                ' The keys bound in InitializeControl are Doubles, so SelectedValue converts
                ' straight to the register value.
                channel.Parameter = CDbl(Me.ComboBoxParameter.SelectedValue)
                Dim tObjectInfo As New INVInfoClass.ParamInfoTbl()
                Dim tAddress As Double = channel.Parameter
                tObjectInfo = mDataAccess.mEditingInfo.GetRegToParam(tAddress)
                ' A Nothing Identifier means no parameter matches the selected value, so the
                ' selection is rejected.
                If tObjectInfo.Identifier Is Nothing Then
                    message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                    message = String.Format(My.Resources.Strings.InvalidValueMessage, _
                                            message, Me.LabelParameter.Text)
                    MessageBox.Show(message, _
                                My.Resources.Strings.TitleTraceSetting, _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.ComboBoxParameter.Focus()
                    Return False
                End If

                ' When the common section declares a type for this identifier, size and sign come
                ' from its type string. An unknown type string fails the update without a message.
                If MyClass.mTraceInfo.SectChAnalogCommon.Type_SourceA.ContainsKey(tObjectInfo.Identifier) Then
                    Select Case MyClass.mTraceInfo.SectChAnalogCommon.Type_SourceA(tObjectInfo.Identifier).type
                        Case "BYTE"
                            channel.DataSize = 1
                            channel.Sign = False
                        Case "CHAR"
                            channel.DataSize = 1
                            channel.Sign = True
                        Case "WORD"
                            channel.DataSize = 2
                            channel.Sign = False
                        Case "SHORT"
                            channel.DataSize = 2
                            channel.Sign = True
                        Case "DWORD"
                            channel.DataSize = 4
                            channel.Sign = False
                        Case "LONG"
                            channel.DataSize = 4
                            channel.Sign = True
                        Case Else
                            Return False
                    End Select
                Else
                    ' Otherwise size comes from the parameter info, and the sign is inferred from
                    ' its minimum; for example, MinValue -10 gives a signed channel and MinValue 0
                    ' gives an unsigned one.
                    channel.DataSize = tObjectInfo.Size
                    If tObjectInfo.MinValue >= 0 Then
                        channel.Sign = False
                    Else
                        channel.Sign = True
                    End If
                End If
                channel.DecimalPlaces = CShort(tObjectInfo.DecimalPlaces)
            Else
                ' True when the channel has a RAM-type register, meaning the user picks the data
                ' type in ComboBoxType instead of using a default.
                ramInfo = If(MyClass.mTraceInfo.SectChAnalogUnit(MyClass.mNumber).RegName_RamType Is Nothing, False, True)
                If Me.TextBoxAddress.TextLength = 0 Then
                    message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                    message = String.Format(My.Resources.Strings.InputValueMessage, _
                                            message, Me.LabelAddress.Text)
                    MessageBox.Show(message, _
                                My.Resources.Strings.TitleTraceSetting, _
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Me.TextBoxAddress.Focus()
                    Me.TextBoxAddress.SelectAll()
                    Return False
                End If

                If channel.Enabled Then
                    Try
                        ' Lower-casing lets "0X" prefixes match. "0x1F00" is parsed as hex, giving
                        ' 7936, and "7936" is parsed as decimal, giving the same value.
                        Dim address As String = Me.TextBoxAddress.Text.ToLower()
                        Dim newAddress As ULong
                        If address.StartsWith("0x") Then
                            newAddress = Convert.ToUInt64(address.Substring(2), 16)
                        Else
                            newAddress = Convert.ToUInt64(address)
                        End If
                        ' The channel's own RAM address range decides whether the parsed address
                        ' is accepted.
                        If chInfo.CheckRamAddr(newAddress) = False Then
                            message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                            message = String.Format(My.Resources.Strings.OutOfRangeMessage, _
                                                        message, Me.LabelAddress.Text)
                            MessageBox.Show(message, _
                                        My.Resources.Strings.TitleTraceSetting, _
                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Me.TextBoxAddress.Focus()
                            Me.TextBoxAddress.SelectAll()
                            Return False
                        End If
                        channel.Address = newAddress
                    Catch ex As Exception
                        message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                        message = String.Format(My.Resources.Strings.InvalidValueMessage, _
                                message, Me.LabelAddress.Text)
                        MessageBox.Show(message, _
                                    My.Resources.Strings.TitleTraceSetting, _
                                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.TextBoxAddress.Focus()
                        Me.TextBoxAddress.SelectAll()
                        Return False
                    End Try
                End If

                If ramInfo Then
                    If String.IsNullOrEmpty(Me.ComboBoxType.Text) Then
                        message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                        message = String.Format(My.Resources.Strings.SelectValueMessage, _
                                                message, Me.LabelType.Text)
                        MessageBox.Show(message, _
                            My.Resources.Strings.TitleTraceSetting, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Me.ComboBoxType.Focus()
                        Return False
                    End If

                    ' Type stores the selected key. Size and sign are read late-bound from the
                    ' ComboBoxTypeItem inside the selected pair.
                    channel.Type = CDbl(Me.ComboBoxType.SelectedValue)
                    channel.DataSize = Me.ComboBoxType.SelectedItem.Value.DataSize
                    channel.Sign = Me.ComboBoxType.SelectedItem.Value.Sign
                ElseIf chInfo.Value_RamDefaultType Is Nothing Then
                    channel.Type = Data.DataSettingChannel.TYPE_UNKNOWN
                    channel.DataSize = 2
                    channel.Sign = False
                Else
                    ' The type is unknown to the user here, so size, sign and byte order come from
                    ' the channel's default RAM type. An unrecognised type or endian string fails
                    ' the update.
                    channel.Type = Data.DataSettingChannel.TYPE_UNKNOWN
                    Select Case chInfo.Value_RamDefaultType.type
                        Case "BYTE"
                            channel.DataSize = 1
                            channel.Sign = False
                        Case "CHAR"
                            channel.DataSize = 1
                            channel.Sign = True
                        Case "WORD"
                            channel.DataSize = 2
                            channel.Sign = False
                        Case "SHORT"
                            channel.DataSize = 2
                            channel.Sign = True
                        Case "DWORD"
                            channel.DataSize = 4
                            channel.Sign = False
                        Case "LONG"
                            channel.DataSize = 4
                            channel.Sign = True
                        Case Else
                            Return False
                    End Select
                    ' "B" sets Endian True and "L" sets it False.
                    Select Case chInfo.Value_RamDefaultType.endian
                        Case "B"
                            channel.Endian = True
                        Case "L"
                            channel.Endian = False
                        Case Else
                            Return False
                    End Select
                End If
            End If

            channel.Unit = Me.TextBoxUnit.Text

            ' An empty text is checked separately because a NumericUpDown can keep a Value while
            ' its text has been cleared.
            If Me.UpDownMinValue.Text.Length = 0 Then
                message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                message = String.Format(My.Resources.Strings.InputValueMessage, _
                                        message, Me.LabelMinValue.Text)
                MessageBox.Show(message, _
                            My.Resources.Strings.TitleTraceSetting, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.UpDownMinValue.Focus()
                Return False
            End If
            channel.MinValue = Convert.ToDouble(Me.UpDownMinValue.Value)

            If Me.UpDownMaxValue.Text.Length = 0 Then
                message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                message = String.Format(My.Resources.Strings.InputValueMessage, _
                                        message, Me.LabelMaxValue.Text)
                MessageBox.Show(message, _
                            My.Resources.Strings.TitleTraceSetting, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.UpDownMaxValue.Focus()
                Return False
            End If
            ' The minimum must be strictly below the maximum; for example, 100 and 100 is rejected
            ' with the out-of-range message on the maximum field.
            If Me.UpDownMinValue.Value >= Me.UpDownMaxValue.Value Then
                message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                message = String.Format(My.Resources.Strings.OutOfRangeMessage, _
                                        message, Me.LabelMaxValue.Text)
                MessageBox.Show(message, _
            My.Resources.Strings.TitleTraceSetting, _
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.UpDownMaxValue.Focus()
                Return False
            End If
            channel.MaxValue = Convert.ToDouble(Me.UpDownMaxValue.Value)

            channel.LineColor = Me.PictureBoxColor.BackColor
            channel.Legend = Me.TextBoxLegend.Text

            Return True
        Catch ex As Exception
            Return False
        Finally
            ' Records the final result, including early returns and exceptions, as the channel's
            ' validity.
            MyClass.mSetting.Data.Channels(MyClass.mNumber).isValid = UpdateSetting
        End Try

    End Function

    ''' <summary>
    ''' Fills the enable, target, parameter and type combo boxes from the trace info. If neither
    ''' target kind is possible, the whole control is disabled and the other combo boxes stay
    ''' unbound.
    ''' </summary>
    Private Sub InitializeControl()
        ' The enable choices are bound only when there is no trace-count register; that is the
        ' same case in which UpdateSetting reads ComboBoxEnabled.
        If MyClass.mTraceInfo.SectGeneral.RegName_TraceCountA Is Nothing Then
            With ComboBoxEnabled
                .Items.Clear()
                Dim dic As List(Of KeyValuePair(Of Boolean, String)) = New List(Of KeyValuePair(Of Boolean, String))
                dic.Add(New KeyValuePair(Of Boolean, String)(False, My.Resources.Strings.TraceChannelDisable))
                dic.Add(New KeyValuePair(Of Boolean, String)(True, My.Resources.Strings.TraceChannelEnable))
                .ValueMember = "Key"
                .DisplayMember = "Value"
                .DataSource = dic
            End With
        End If

        Dim chInfo As InvTraceInfoClass.Section_ChAnalogUnit
        chInfo = MyClass.mTraceInfo.SectChAnalogUnit(MyClass.mNumber)

        Dim tObjectInfo As New INVInfoClass.ParamInfoTbl
        Dim paramValid As Boolean = False
        Dim addressValid As Boolean = False
        CheckTarget(paramValid, addressValid)

        If paramValid = False And addressValid = False Then
            Me.Enabled = False
            Return
        End If

        ' Parameter is added first, so it is the initial selection when both targets are allowed.
        With ComboBoxTraceTarget
            .Items.Clear()
            .ValueMember = "Key"
            .DisplayMember = "Value"
            Dim dic As List(Of KeyValuePair(Of DataTarget, String)) = New List(Of KeyValuePair(Of DataTarget, String))
            If paramValid Then
                dic.Add(New KeyValuePair(Of DataTarget, String)(DataTarget.Parameter, My.Resources.Strings.TraceTarget_Parameter))
            End If
            If addressValid Then
                dic.Add(New KeyValuePair(Of DataTarget, String)(DataTarget.Address, My.Resources.Strings.TraceTarget_Address))
            End If
            .DataSource = dic
        End With

        ' The parameter choices come from the SourceA register's value list, and Strings gives the
        ' label at the same index. Only values known to Value_SourceA are offered.
        With ComboBoxParameter
            .Items.Clear()
            If paramValid = False Then
                .Enabled = False
            ElseIf MyClass.mDataAccess.GetParam(chInfo.RegName_SourceA.regname, tObjectInfo) = False _
                Or tObjectInfo.Values Is Nothing Then
                .Enabled = False
            Else
                .ValueMember = "Key"
                .DisplayMember = "Value"
                Dim dic As List(Of KeyValuePair(Of Double, String)) = New List(Of KeyValuePair(Of Double, String))

                ' The index also advances for skipped values, which keeps the labels aligned. For
                ' example, with Values {0,1,2} and only 0 and 2 known, the entries are (0,
                ' Strings(0)) and (2, Strings(2)).
                Dim lListIndex As Integer = 0

                Dim addr As InvTraceInfoClass.Key_RegnameValue = Nothing

                For Each objValue As Integer In tObjectInfo.Values
                    If MyClass.mTraceInfo.SectChAnalogCommon.Value_SourceA.TryGetValue(objValue, addr) = False Then
                        lListIndex += 1
                        Continue For
                    End If
                    dic.Add(New KeyValuePair(Of Double, String)(Convert.ToDouble(objValue), tObjectInfo.Strings(lListIndex)))
                    lListIndex += 1
                Next

                .DataSource = dic

            End If
        End With

        With ComboBoxType
            .Items.Clear()
            ' Without an address target, the type box is disabled and shown as a simple box.
            If addressValid = False Then
                .Enabled = False
                .DropDownStyle = ComboBoxStyle.Simple
            Else
                ' データソース接続
                .ValueMember = "Key"
                .DisplayMember = "Value"
                Dim dic As List(Of KeyValuePair(Of Double, ComboBoxTypeItem)) = New List(Of KeyValuePair(Of Double, ComboBoxTypeItem))

                ' Each RAM type is keyed by its own value field, which UpdateSetting stores as the
                ' channel Type and Load selects by.
                For Each objValue As KeyValuePair(Of Double, InvTraceInfoClass.Key_ValueBitmaskStypeEndian) In chInfo.Value_RamType
                    dic.Add(New KeyValuePair(Of Double, ComboBoxTypeItem)(objValue.Value.value, New ComboBoxTypeItem(objValue.Value)))
                Next
                .DataSource = dic
            End If
        End With
    End Sub

    ''' <summary>
    ''' A channel exists when its index is below the number of analog unit sections; with 4
    ''' sections, indexes 0..3 pass.
    ''' </summary>
    Private Function CheckChannelEnable() As Boolean
        ' channel enable
        If MyClass.mTraceInfo.SectChAnalogUnit.Count <= MyClass.mNumber Then
            ' out of channel
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Decides which targets the channel offers. A parameter target needs a readable SourceA
    ''' register.
    ''' </summary>
    Private Sub CheckTarget(ByRef canParameter As Boolean, ByRef canAddress As Boolean)
        canParameter = False
        canAddress = False

        Dim chInfo As InvTraceInfoClass.Section_ChAnalogUnit
        chInfo = MyClass.mTraceInfo.SectChAnalogUnit(MyClass.mNumber)

        Dim tObjectInfo As New INVInfoClass.ParamInfoTbl

        If chInfo.RegName_SourceA IsNot Nothing Then
            If MyClass.mDataAccess.GetParam(chInfo.RegName_SourceA.regname, tObjectInfo) Then

                canParameter = True
            End If
        End If

        ' An address target needs every condition in this chain: a readable source-type register,
        ' a source-type map with key 1, both halves of the RAM address register, a RAM address
        ' range, and PC debug mode. The empty branches simply stop at the first unmet condition.
        If chInfo.RegName_SourceTypeA Is Nothing Then
        ElseIf MyClass.mDataAccess.GetParam(chInfo.RegName_SourceTypeA.regname, tObjectInfo) = False Then
        ElseIf chInfo.Value_SourceTypeA Is Nothing OrElse chInfo.Value_SourceTypeA.Count = 0 Then
        ElseIf chInfo.Value_SourceTypeA.ContainsKey(1) = False Then
        ElseIf chInfo.RegName_RamAddrH Is Nothing Or chInfo.RegName_RamAddrL Is Nothing Then
        ElseIf chInfo.Range_RamAddr Is Nothing Then
        ElseIf MyClass.mDataAccess.IsPcDebugMode() = False Then
        Else
            canAddress = True
        End If
    End Sub

    ''' <summary>
    ''' Shows the parameter field or the address fields according to the selected target. It also
    ''' shows the enable combo only when the channel has an enable register, and the type field only
    ''' for an address target with a RAM-type register.
    ''' </summary>
    Private Sub OnTargetUpdated()
        Dim targetParam As Boolean = CInt(Me.ComboBoxTraceTarget.SelectedValue).Equals(DataTarget.Parameter)
        Dim enableRamType As Boolean = False
        Dim enableMask As Boolean = False

        enableRamType = If(MyClass.mTraceInfo.SectChAnalogUnit(MyClass.mNumber).RegName_RamType Is Nothing, False, True)

        enableMask = If(MyClass.mTraceInfo.SectChAnalogUnit(MyClass.mNumber).RegName_CH_EnableA Is Nothing, False, True)
        Me.ComboBoxEnabled.Visible = enableMask

        Me.LabelParameter.Visible = targetParam
        Me.ComboBoxParameter.Visible = targetParam

        Me.LabelAddress.Visible = targetParam.Equals(False)
        Me.TextBoxAddress.Visible = targetParam.Equals(False)
        Me.LabelType.Visible = (targetParam.Equals(False) And enableRamType.Equals(True))
        Me.ComboBoxType.Visible = (targetParam.Equals(False) And enableRamType.Equals(True))

    End Sub

    ''' <summary>
    ''' Reapplies the saved channel's unit and decimal places. It fixes both range boxes to
    ''' RANGE_MIN..RANGE_MAX, then loads the saved limits.
    ''' </summary>
    Private Sub OnParameterUpdated()
        Me.TextBoxUnit.Text = MyClass.mSetting.Data.Channels(MyClass.mNumber).Unit
        Me.UpDownMinValue.DecimalPlaces = MyClass.mSetting.Data.Channels(MyClass.mNumber).DecimalPlaces
        Me.UpDownMaxValue.DecimalPlaces = MyClass.mSetting.Data.Channels(MyClass.mNumber).DecimalPlaces

        Dim min As Decimal = DataSettingControl.RANGE_MIN
        Dim max As Decimal = DataSettingControl.RANGE_MAX
        Me.UpDownMinValue.Maximum = max
        Me.UpDownMinValue.Minimum = min
        Me.UpDownMaxValue.Maximum = max
        Me.UpDownMaxValue.Minimum = min

        ' UpdateUpDownValue ignores values outside the bounds just set, so a saved limit outside
        ' -32768..65535 leaves the box unchanged.
        UpdateUpDownValue(Me.UpDownMinValue, MyClass.mSetting.Data.Channels(MyClass.mNumber).MinValue)
        UpdateUpDownValue(Me.UpDownMaxValue, MyClass.mSetting.Data.Channels(MyClass.mNumber).MaxValue)
    End Sub

    ''' <summary>
    ''' Loads defaults for the selected parameter: the selected key is looked up in Value_SourceA to
    ''' find a register name, whose parameter info supplies unit, decimal places and limits. If
    ''' either lookup fails, the method returns and leaves the fields as they were.
    ''' </summary>
    Private Sub OnParameterUpdatedInit()
        Dim sourceA As Double = CDbl(Me.ComboBoxParameter.SelectedValue)
        Dim data As InvTraceInfoClass.Key_RegnameValue = Nothing
        If (MyClass.mTraceInfo.SectChAnalogCommon.Value_SourceA.TryGetValue(sourceA, data)) = False Then
            Return
        End If

        Dim tObjectInfo As New INVInfoClass.ParamInfoTbl
        If MyClass.mDataAccess.GetParam(data.regname, tObjectInfo) = False Then
            Return
        End If
        Me.TextBoxUnit.Text = tObjectInfo.Unit
        Me.UpDownMinValue.DecimalPlaces = tObjectInfo.DecimalPlaces
        Me.UpDownMaxValue.DecimalPlaces = tObjectInfo.DecimalPlaces
        Dim min As Decimal = DataSettingControl.RANGE_MIN
        Dim max As Decimal = DataSettingControl.RANGE_MAX
        Me.UpDownMinValue.Maximum = max
        Me.UpDownMinValue.Minimum = min
        Me.UpDownMaxValue.Maximum = max
        Me.UpDownMaxValue.Minimum = min

        UpdateUpDownValue(Me.UpDownMinValue, tObjectInfo.MinValue)
        UpdateUpDownValue(Me.UpDownMaxValue, tObjectInfo.MaxValue)
    End Sub

    ''' <summary>
    ''' Loads default limits for an address target from the selected type or, with no selection,
    ''' from the channel's default RAM type. For example, CHAR gives -128..127.
    ''' </summary>
    Private Sub OnAddressUpdated()
        Dim minValue As Double = 0
        Dim maxValue As Double = 0

        ' When nothing is selected, the conversion yields a default pair whose Value is Nothing.
        Dim item As KeyValuePair(Of Double, ComboBoxTypeItem) = CType(Me.ComboBoxType.SelectedItem, KeyValuePair(Of Double, ComboBoxTypeItem))
        If item.Value Is Nothing Then
            ' if item null is default 
            ' if ramdefaultype not exists is 2byte unsigned
            Dim chInfo As InvTraceInfoClass.Section_ChAnalogUnit
            chInfo = MyClass.mTraceInfo.SectChAnalogUnit(MyClass.mNumber)

            If chInfo.Value_RamDefaultType IsNot Nothing Then
                ' An unrecognised default type string leaves both limits at 0.
                Select Case chInfo.Value_RamDefaultType.type
                    Case "BYTE"
                        minValue = 0
                        maxValue = 255
                    Case "CHAR"
                        minValue = -128
                        maxValue = 127
                    Case "WORD"
                        minValue = 0
                        maxValue = 65535
                    Case "SHORT"
                        minValue = -32768
                        maxValue = 32767
                    Case "DWORD"
                        minValue = 0
                        maxValue = 4294967295
                    Case "LONG"
                        minValue = -2147483648
                        maxValue = 2147483647
                End Select
            Else
                minValue = 0
                maxValue = 65535
            End If
        Else
            minValue = item.Value.MinValue
            maxValue = item.Value.MaxValue
        End If

        Me.TextBoxUnit.Text = "(None)"
        Me.UpDownMinValue.DecimalPlaces = 2
        Me.UpDownMaxValue.DecimalPlaces = 2
        ' These bounds are wide enough for every type range above, so both limits can always be
        ' shown.
        Dim min As Decimal = -4294967296
        Dim max As Decimal = 4294967295
        Me.UpDownMinValue.Maximum = max
        Me.UpDownMinValue.Minimum = min
        Me.UpDownMaxValue.Maximum = max
        Me.UpDownMaxValue.Minimum = min

        UpdateUpDownValue(Me.UpDownMinValue, minValue)
        UpdateUpDownValue(Me.UpDownMaxValue, maxValue)
    End Sub

    ''' <summary>
    ''' Enables the settings panel to match the enable combo and notifies listeners of the change.
    ''' </summary>
    Private Sub OnEnabledUpdated()
        If Me.ComboBoxEnabled.SelectedValue = True Then
            Me.Panel.Enabled = True
        Else
            Me.Panel.Enabled = False
        End If
        RaiseEvent EnabledChannelDelegate()
    End Sub

    ''' <summary>
    ''' Assigns a value only when it lies within the control's Minimum..Maximum, so out-of-range
    ''' values are skipped instead of raising an exception.
    ''' </summary>
    Private Sub UpdateUpDownValue(ByVal control As System.Windows.Forms.NumericUpDown, ByVal value As Double)
        With control
            If Convert.ToDouble(.Minimum) <= value And value <= Convert.ToDouble(.Maximum) Then
                .Value = New Decimal(value)
                ' Writes the text as well when it is empty, so the empty-text checks in
                ' UpdateSetting see the value.
                If .Text.Length = 0 Then
                    .Text = value.ToString
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' Load sequence: validate the channel, build the lists, restore saved or device values, update
    ''' visibility, and only then attach the change handlers.
    ''' </summary>
    Private Sub SettingDataControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        ' OrElse keeps the section from being indexed when the channel number is past the end.
        If CheckChannelEnable() = False OrElse MyClass.mTraceInfo.SectChAnalogUnit(MyClass.mNumber).IsValid = False Then
            Me.Enabled = False
            Return
        End If

        InitializeControl()

        Dim chInfo As InvTraceInfoClass.Section_ChAnalogUnit
        chInfo = MyClass.mTraceInfo.SectChAnalogUnit(MyClass.mNumber)

        Dim tObjectInfo As New INVInfoClass.ParamInfoTbl

        If MyClass.mNumber < MyClass.mSetting.Data.Channels.Count Then
            With MyClass.mSetting.Data.Channels(MyClass.mNumber)
                Me.ComboBoxEnabled.SelectedValue = .Enabled

                ' A saved setting must use a target that is still offered; otherwise a warning is
                ' shown, with literal "\n" in the resource text turned into line breaks.
                If .isValid Then

                    Try
                        Dim values As List(Of KeyValuePair(Of DataTarget, String)) = CType(Me.ComboBoxTraceTarget.DataSource, List(Of KeyValuePair(Of DataTarget, String)))
                        Dim isExist As Boolean = False
                        For Each value As KeyValuePair(Of DataTarget, String) In values
                            If .Target = value.Key Then
                                isExist = True
                                Exit For
                            End If
                        Next
                        If isExist = False Then
                            Dim msg As String = String.Format(My.Resources.Strings.TraceSourceTypeInCorrectText, MyClass.mNumber)
                            msg = msg.Replace("\n", System.Environment.NewLine)
                            MessageBox.Show(msg, My.Resources.Strings.TraceSourceTypeInCorrectTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End If
                    Catch ex As Exception

                    Finally
                        Me.ComboBoxTraceTarget.SelectedValue = .Target
                    End Try
                Else

                    ' レジスタが設定できるならパラメータで設定する
                    ' 初期はパラメータ
                    If chInfo.RegName_SourceA IsNot Nothing AndAlso MyClass.mDataAccess.GetParam(chInfo.RegName_SourceA.regname, tObjectInfo) Then
                        Me.ComboBoxTraceTarget.SelectedValue = DataTarget.Parameter
                    Else
                        ' 設定できないならアドレス
                        Me.ComboBoxTraceTarget.SelectedValue = DataTarget.Address
                    End If
                End If

                ' The parameter branch runs for a saved parameter channel, or for an unsaved
                ' channel whose combo ended on Parameter.
                If (.isValid AndAlso .Target = DataTarget.Parameter) OrElse (.isValid = False AndAlso DataTarget.Parameter.Equals(Me.ComboBoxTraceTarget.SelectedValue)) Then

                    If .isValid Then
                        Me.ComboBoxParameter.SelectedValue = .Parameter
                        ' Sets decimal places and bounds before the saved limits are assigned
                        ' directly.
                        OnParameterUpdated()
                        Me.UpDownMinValue.Value = CDec(.MinValue)
                        Me.UpDownMaxValue.Value = CDec(.MaxValue)
                        Me.TextBoxUnit.Text = .Unit
                        Me.TextBoxLegend.Text = .Legend
                    Else
                        ' Preselects the device's current SourceA value and stores it in the
                        ' channel, then takes unit and limits from that parameter.
                        If MyClass.mDataAccess.GetParam(chInfo.RegName_SourceA.regname, tObjectInfo) Then
                            Me.ComboBoxParameter.SelectedValue = tObjectInfo.UserValue
                            MyClass.mSetting.Data.Channels(MyClass.mNumber).Parameter = CType(tObjectInfo.UserValue, Double)
                        End If

                        OnParameterUpdatedInit()
                        Me.TextBoxLegend.Text = String.Empty
                    End If
                Else
                    If .isValid Then
                        ' The saved address is shown as 8 hex digits; for example, 7936 becomes
                        ' "0x00001F00".
                        Me.TextBoxAddress.Text = String.Format("0x{0:X8}", CULng(.Address))
                        Me.ComboBoxType.SelectedValue = .Type
                        OnAddressUpdated()
                        Me.UpDownMinValue.Value = CDec(.MinValue)
                        Me.UpDownMaxValue.Value = CDec(.MaxValue)
                        Me.TextBoxUnit.Text = .Unit
                        Me.TextBoxLegend.Text = .Legend
                    Else
                        ' The address is built from the high and low registers as high shifted
                        ' left 16 bits OR low; for example, 0x0012 and 0x3456 give "0x00123456".
                        ' An unreadable half counts as 0.
                        Dim ho As Double = 0
                        Dim lo As Double = 0
                        If MyClass.mDataAccess.GetParam(chInfo.RegName_RamAddrH.regname, tObjectInfo) Then
                            ho = tObjectInfo.UserValue
                        End If

                        If MyClass.mDataAccess.GetParam(chInfo.RegName_RamAddrL.regname, tObjectInfo) Then
                            lo = tObjectInfo.UserValue
                        End If
                        Me.TextBoxAddress.Text = String.Format("0x{0:X8}", (CULng(ho) << 16) Or CULng(lo))
                        ' Preselects the type held in the device's RAM-type register when there is
                        ' one.
                        If chInfo.RegName_RamType IsNot Nothing AndAlso MyClass.mDataAccess.GetParam(chInfo.RegName_RamType.regname, tObjectInfo) Then
                            Me.ComboBoxType.SelectedValue = tObjectInfo.UserValue
                        End If
                        OnAddressUpdated()
                        Me.TextBoxLegend.Text = String.Empty
                    End If
                End If
                Me.PictureBoxColor.BackColor = .LineColor
            End With
        End If

        OnTargetUpdated()


        ' Handlers are attached after restoring, so selecting saved values does not fire the
        ' default-refresh handlers and overwrite the restored unit and limits.
        AddHandler Me.ComboBoxTraceTarget.SelectedIndexChanged, AddressOf ComboBoxTraceTarget_SelectedIndexChanged
        AddHandler Me.ComboBoxParameter.SelectedIndexChanged, AddressOf ComboBoxParameter_SelectedIndexChanged
        AddHandler Me.ComboBoxType.SelectedIndexChanged, AddressOf ComboBoxType_SelectedIndexChanged
        AddHandler Me.ComboBoxEnabled.SelectedIndexChanged, AddressOf ComboBoxEnabled_SelectedIndexChanged

        ' Applies the initial panel state and raises the enable event only when the enable combo
        ' is shown.
        If CheckChannelEnable() Then
            If ComboBoxEnabled.Visible Then
                OnEnabledUpdated()
            End If
        Else
            Me.Enabled = False
        End If
    End Sub

    Private Sub ComboBoxEnabled_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As EventArgs)
        OnEnabledUpdated()
    End Sub

    ''' <summary>
    ''' On a target switch, the fields are shown or hidden first, then the defaults for the new
    ''' target are loaded.
    ''' </summary>
    Private Sub ComboBoxTraceTarget_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        OnTargetUpdated()

        Dim selectedValue As Integer = CInt(Me.ComboBoxTraceTarget.SelectedValue)
        Select Case selectedValue
            Case DataTarget.Parameter
                OnParameterUpdatedInit()
            Case Else
                OnAddressUpdated()
        End Select

    End Sub

    Private Sub ComboBoxParameter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OnParameterUpdatedInit()
    End Sub

    Private Sub ComboBoxType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OnAddressUpdated()
    End Sub

    ''' <summary>
    ''' Resets the legend to the parameter name or to the address as 8 hex digits, then reloads the
    ''' target's default unit and limits.
    ''' </summary>
    Private Sub ButtonDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDefault.Click
        Dim message As String = String.Empty
        Dim cation As String = String.Empty

        If Me.ComboBoxParameter.Visible Then
            Me.TextBoxLegend.Text = ComboBoxParameter.Text
        Else
            Dim ul As ULong = 0
            Try
                If Me.TextBoxAddress.Text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                    ' Base-16 conversion accepts the "0x" prefix, so "0x1f00" parses to 7936.
                    ul = Convert.ToUInt64(Me.TextBoxAddress.Text, 16)
                Else
                    ul = Convert.ToUInt64(Me.TextBoxAddress.Text)
                End If
            Catch ex As Exception
                message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                message = String.Format(My.Resources.Strings.InvalidValueMessage, _
                                        message, Me.LabelAddress.Text)
                MessageBox.Show(message, _
                            My.Resources.Strings.TitleTraceSetting, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.TextBoxAddress.Focus()
                Me.TextBoxAddress.SelectAll()
                Return
            End Try

            ' Legends are limited to 32-bit addresses; for example, 0x100000000 is rejected.
            If ul > System.UInt32.MaxValue Then
                message = String.Format(My.Resources.Strings.TraceData, Me.mNumber)
                message = String.Format(My.Resources.Strings.OutOfRangeMessage, _
                                        message, Me.LabelAddress.Text)
                MessageBox.Show(message, _
                            My.Resources.Strings.TitleTraceSetting, _
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.TextBoxAddress.Focus()
                Me.TextBoxAddress.SelectAll()
                Return
            Else
                If Me.TextBoxAddress.Text.StartsWith("0x", StringComparison.OrdinalIgnoreCase) Then
                    Me.TextBoxLegend.Text = String.Format("0x{0:X8}", ul)
                Else
                    ' Hex converts the decimal text to hex digits, so "7936" becomes "1F00" and
                    ' the legend becomes "0x00001F00".
                    message = Hex(Me.TextBoxAddress.Text)
                    Me.TextBoxLegend.Text = "0x" & message.PadLeft(8, "0"c)
                End If
            End If
        End If

        Select Case ComboBoxTraceTarget.SelectedValue
            Case DataTarget.Parameter
                OnParameterUpdatedInit()
            Case DataTarget.Address
                OnAddressUpdated()
        End Select
    End Sub

    ''' <summary>
    ''' Opens a colour dialog starting at the current line colour. Only OK changes it, and the
    ''' dialog is disposed afterwards.
    ''' </summary>
    Private Sub ButtonColor_Click(sender As System.Object, e As System.EventArgs) Handles ButtonColor.Click
        Using dlg As ColorDialog = New ColorDialog()
            dlg.Color = Me.PictureBoxColor.BackColor

            If dlg.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.PictureBoxColor.BackColor = dlg.Color
            End If

        End Using
    End Sub
End Class
End Namespace
