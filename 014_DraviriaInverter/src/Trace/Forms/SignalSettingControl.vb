' Builds the settings panel for one trace channel, fills it from the inverter's parameter tables,
' and writes the user's choices back into the shared trace setting. The constructor stores the
' channel index, the data access, the setting and the trace info. The Load handler checks that the
' channel exists, fills the combo boxes, restores the saved or current inverter values, and only
' then wires the selection handlers. UpdateSetting is called later to copy the controls back into
' Signal.Channels at the same index. OnEnabledUpdated raises EnabledChannelDelegate so the owner
' can react when the channel is switched on or off.
Imports Draviria.Inverter.INVInfoClass
Imports Draviria.Inverter.Trace.Data

Namespace Trace.Forms
''' <summary>
''' 信号タブ内チャンネル別信号設定
''' </summary>
''' <remarks></remarks>
Partial Public Class SignalSettingControl
    Public Sub New(ByVal number As Integer, ByVal dataAccess As DataAccess, ByVal setting As Data.Setting)
        InitializeComponent()

        mNumber = number
        mDataAccess = dataAccess
        mSetting = setting
        mTraceInfo = mDataAccess.mInvTraceInfo

        ' The designer text of LabelTitle is used as a format string, so the channel number fills
        ' its placeholder.
        LabelTitle.Text = String.Format(LabelTitle.Text, number)
    End Sub

    Public Delegate Sub EnabledChannelEventHandler()

    ''' <summary>
    ''' Raised by OnEnabledUpdated, both at the end of Load and on each later change of the enable
    ''' combo.
    ''' </summary>
    Public Event EnabledChannelDelegate As EnabledChannelEventHandler

    ''' <summary>
    ''' Zero-based index used both into Signal.Channels of the setting and into SectChDigitalUnit of
    ''' the trace info.
    ''' </summary>
    Dim mNumber As Integer
    Dim mDataAccess As DataAccess
    Dim mSetting As Data.Setting
    Dim mTraceInfo As InvTraceInfoClass

    ''' <summary>
    ''' Always returns True once it gets through; isValid is cleared first and set again only at the
    ''' end, so an exception while reading a control leaves the channel marked invalid.
    ''' </summary>
    Public Function UpdateSetting() As Boolean
        Dim isUpdate As Boolean = False

        mSetting.Signal.Channels(mNumber).isValid = False

        Dim setChannel As SignalSettingChannel = mSetting.Signal.Channels(mNumber)
        Dim chDU As InvTraceInfoClass.Section_ChDigitalUnit = mTraceInfo.SectChDigitalUnit(mNumber)

        ' When the trace-count register exists, a channel counts as enabled simply because its
        ' control was enabled at Load. Otherwise the per-channel enable combo decides. With
        ' neither register, the stored value is left unchanged.
        If mTraceInfo.SectGeneral.RegName_TraceCountD IsNot Nothing Then
            setChannel.Enabled = Me.Enabled
        ElseIf chDU.RegName_CH_EnableD IsNot Nothing Then
            setChannel.Enabled = ComboBoxEnabled.SelectedValue
        End If
        ' An empty IO combo means no selectable direction was found, so the channel is treated as
        ' an input.
        If ComboBoxIO.Items.Count > 0 Then
            setChannel.IO = ComboBoxIO.SelectedValue
        Else
            setChannel.IO = IOType.Input
        End If
        ' Only the terminal combo that matches the chosen direction is read; the other keeps
        ' whatever it holds.
        If setChannel.IO = IOType.Input Then
            setChannel.Terminal = ComboBoxInputTerminal.SelectedValue
        Else
            setChannel.Terminal = ComboBoxOutputTerminal.SelectedValue
        End If
        setChannel.Legend = TextBoxLegend.Text
        setChannel.LineColor = PictureBoxColor.BackColor
        setChannel = Nothing

        isUpdate = True

        mSetting.Signal.Channels(mNumber).isValid = isUpdate

        Return isUpdate
    End Function

    Private Sub InitializeControl()
        ' The enable combo gets its two entries only when there is no trace-count register;
        ' otherwise it stays empty.
        If mTraceInfo.SectGeneral.RegName_TraceCountD Is Nothing Then
            With ComboBoxEnabled
                .Items.Clear()
                Dim items As New List(Of KeyValuePair(Of Boolean, String))
                items.Add(New KeyValuePair(Of Boolean, String)(False, My.Resources.Strings.TraceChannelDisable))
                items.Add(New KeyValuePair(Of Boolean, String)(True, My.Resources.Strings.TraceChannelEnable))
                .ValueMember = "Key"
                .DisplayMember = "Value"
                .DataSource = items
            End With
        End If

        Dim chinfo As InvTraceInfoClass.Section_ChDigitalUnit = mTraceInfo.SectChDigitalUnit(mNumber)
        Dim paraminfo As New ParamInfoTbl
        With ComboBoxIO
            .Items.Clear()
            ' Stays disabled unless at least one direction entry is built below.
            .Enabled = False

            '入力/出力選択
            Dim IOItems As New List(Of KeyValuePair(Of IOType, String))
            If chinfo.RegName_DIO IsNot Nothing Then
                If mDataAccess.GetParam(chinfo.RegName_DIO.regname, paraminfo) = True And paraminfo.Values IsNot Nothing Then
                    Dim cnt As Integer = 0
                    ' Each value of the DIO register may add an input entry, an output entry or
                    ' both, labelled with the string at the same position. For example, Values {0,
                    ' 1}, where the input check accepts 0 and the output check accepts 1, gives
                    ' (Input, Strings(0)) and (Output, Strings(1)).
                    For Each val As Integer In paraminfo.Values
                        If chinfo.Value_DIO_Input IsNot Nothing AndAlso chinfo.Value_DIO_Input.CheckValue(val) Then
                            IOItems.Add(New KeyValuePair(Of IOType, String)(IOType.Input, paraminfo.Strings(cnt)))
                        End If
                        If chinfo.Value_DIO_Output IsNot Nothing AndAlso chinfo.Value_DIO_Output.CheckValue(val) Then
                            IOItems.Add(New KeyValuePair(Of IOType, String)(IOType.Output, paraminfo.Strings(cnt)))
                        End If
                        cnt += 1
                    Next
                End If
            Else
                ' Without a DIO register the channel is input only, shown as a single
                ' parenthesised entry.
                Dim str As String = "(" + My.Resources.Strings.TraceIOType_Input + ")"
                IOItems.Add(New KeyValuePair(Of IOType, String)(IOType.Input, str))
            End If
            If IOItems.Count > 0 Then
                .ValueMember = "Key"
                .DisplayMember = "Value"
                .DataSource = IOItems
                .Enabled = True
            End If
        End With

        '入力端子番号
        SetTerminalComboBox(ComboBoxInputTerminal, chinfo.RegName_SourceD_Input.regname)

        '出力端子番号
        SetTerminalComboBox(ComboBoxOutputTerminal, chinfo.RegName_SourceD_Output.regname)

        ' Hooked only after the DataSource is bound, so filling the combo does not run
        ' OnEnabledUpdated.
        AddHandler ComboBoxEnabled.SelectedIndexChanged, AddressOf ComboBoxEnabled_SelectedIndexChanged
    End Sub

    ''' <summary>
    ''' Fills a terminal combo from the named register. Keys are the register values widened to
    ''' Double and the text is the matching ValueStrings entry. If GetParam fails or yields no
    ''' values, the combo stays empty and disabled, and Load then skips restoring it.
    ''' </summary>
    Private Sub SetTerminalComboBox(ByVal comboBox As ComboBox, ByVal paramId As String)
        With comboBox
            .Items.Clear()
            .Enabled = False
            Dim paraminfo As New ParamInfoTbl
            If mDataAccess.GetParam(paramId, paraminfo) = True And paraminfo.Values IsNot Nothing Then
                Dim items As New List(Of KeyValuePair(Of Double, String))
                Dim cnt As Integer = 0
                For Each val As Integer In paraminfo.Values
                    items.Add(New KeyValuePair(Of Double, String)(val, paraminfo.ValueStrings(cnt)))
                    cnt += 1
                Next
                If items.Count > 0 Then
                    .ValueMember = "Key"
                    .DisplayMember = "Value"
                    .DataSource = items
                    .Enabled = True
                End If
            End If
        End With
    End Sub

    Private Sub OnIOUpdated()
        Dim enabledVisible As Boolean = False
        Dim chinfo As InvTraceInfoClass.Section_ChDigitalUnit = mTraceInfo.SectChDigitalUnit(mNumber)
        ' The enable combo is shown only when the channel has its own enable register.
        If chinfo.RegName_CH_EnableD Is Nothing Then
            enabledVisible = False
        Else
            enabledVisible = True
        End If
        ComboBoxEnabled.Visible = enabledVisible

        Dim IO As IOType
        Dim ioVisible As Boolean
        ' With no direction entries the IO combo is hidden and the input terminal combo is shown.
        ' Only one terminal combo is visible at a time, which ButtonDefault_Click relies on.
        If ComboBoxIO.Items.Count > 0 Then
            IO = ComboBoxIO.SelectedValue
            ioVisible = True
        Else
            IO = IOType.Input
            ioVisible = False
        End If
        ComboBoxIO.Visible = ioVisible

        If IO = IOType.Input Then
            ComboBoxOutputTerminal.Visible = False
            ComboBoxInputTerminal.Visible = True
        Else
            ComboBoxInputTerminal.Visible = False
            ComboBoxOutputTerminal.Visible = True
        End If
    End Sub

    Private Sub OnEnabledUpdated()
        ' Disabling Panel greys out the channel's detail controls.
        If ComboBoxEnabled.SelectedValue = True Then
            '有効
            Panel.Enabled = True
        Else
            '無効
            Panel.Enabled = False
        End If

        RaiseEvent EnabledChannelDelegate()
    End Sub

    Private Function CheckChannelEnable() As Boolean
        ' SectChDigitalUnit may hold fewer sections than there are channel controls; indices
        ' beyond it are unusable.
        If mTraceInfo.SectChDigitalUnit.Count <= mNumber Then
            Return False
        End If
        Return True
    End Function

    Private Sub SignalSettingControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An out-of-range or invalid section leaves the whole control disabled, with no items and
        ' no handlers attached.
        If CheckChannelEnable() = False OrElse mTraceInfo.SectChDigitalUnit(mNumber).IsValid = False Then
            Me.Enabled = False
            Return
        End If

        'Handlerが有効になる
        InitializeControl()

        Dim chinfo As InvTraceInfoClass.Section_ChDigitalUnit = mTraceInfo.SectChDigitalUnit(mNumber)
        Dim paraminfo As New ParamInfoTbl

        ' A channel that has a saved entry restores it. If the saved data was never marked valid,
        ' the direction is taken from the inverter's current DIO value and the legend is cleared.
        If mNumber < mSetting.Signal.Channels.Count Then
            Dim setChannel As SignalSettingChannel = mSetting.Signal.Channels(mNumber)
            ComboBoxEnabled.SelectedValue = setChannel.Enabled
            If setChannel.isValid = True Then
                ComboBoxIO.SelectedValue = setChannel.IO
                TextBoxLegend.Text = setChannel.Legend
            Else
                If chinfo.RegName_DIO IsNot Nothing AndAlso mDataAccess.GetParam(chinfo.RegName_DIO.regname, paraminfo) Then
                    ' The inverter's current DIO value selects the matching direction.
                    Dim dio As Integer = CInt(paraminfo.UserValue)
                    If ComboBoxIO.Items.Count > 0 Then
                        If chinfo.Value_DIO_Input IsNot Nothing AndAlso chinfo.Value_DIO_Input.CheckValue(dio) Then
                            ComboBoxIO.SelectedValue = IOType.Input
                        ElseIf chinfo.Value_DIO_Output IsNot Nothing AndAlso chinfo.Value_DIO_Output.CheckValue(dio) Then
                            ComboBoxIO.SelectedValue = IOType.Output
                        End If
                    End If
                End If
                TextBoxLegend.Text = String.Empty
            End If
            ' The terminal restore must follow the direction actually selected, which for an
            ' invalid entry is whatever the IO combo ended up showing.
            Dim selIO As IOType = setChannel.IO
            If setChannel.isValid = False Then
                If ComboBoxIO.Items.Count > 0 Then
                    selIO = ComboBoxIO.SelectedValue
                Else
                    selIO = IOType.Input
                End If
            End If
            If selIO = IOType.Input Then
                '入力
                If ComboBoxInputTerminal.Enabled = True Then
                    '入力端子設定
                    If setChannel.isValid = True Then
                        ComboBoxInputTerminal.SelectedValue = setChannel.Terminal
                    ElseIf mDataAccess.GetParam(chinfo.RegName_SourceD_Input.regname, paraminfo) Then
                        ComboBoxInputTerminal.SelectedValue = paraminfo.UserValue
                    End If
                End If
            Else
                '出力
                If ComboBoxOutputTerminal.Enabled = True Then
                    '出力端子設定
                    If setChannel.isValid = True Then
                        ComboBoxOutputTerminal.SelectedValue = setChannel.Terminal
                    ElseIf mDataAccess.GetParam(chinfo.RegName_SourceD_Output.regname, paraminfo) Then
                        ComboBoxOutputTerminal.SelectedValue = paraminfo.UserValue
                    End If
                End If
            End If
            ' The line colour is taken from the setting even when isValid is False.
            PictureBoxColor.BackColor = setChannel.LineColor
            setChannel = Nothing
        End If

        ' Visibility is set once here. The IO handler is added afterwards so the selections made
        ' above do not trigger it.
        OnIOUpdated()
        AddHandler ComboBoxIO.SelectedIndexChanged, AddressOf ComboBoxIO_SelectedIndexChanged

        If CheckChannelEnable() = False Then
            Me.Enabled = False
            Return
        End If

        ' Only when the enable combo is shown does its value drive the panel state and raise the
        ' event at load.
        If ComboBoxEnabled.Visible = True Then
            'コントロール有効設定
            OnEnabledUpdated()
        End If
    End Sub

    ''' <summary>
    ''' 有効設定変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboBoxEnabled_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OnEnabledUpdated()
    End Sub

    ''' <summary>
    ''' 入出力変更
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ComboBoxIO_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        OnIOUpdated()
    End Sub

    ''' <summary>
    ''' デフォルト凡例
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonDefault.Click
        ' Copies the visible terminal's display text into the legend; if both were visible, the
        ' output terminal would win.
        If ComboBoxInputTerminal.Visible = True Then
            TextBoxLegend.Text = ComboBoxInputTerminal.Text
        End If
        If ComboBoxOutputTerminal.Visible = True Then
            TextBoxLegend.Text = ComboBoxOutputTerminal.Text
        End If
    End Sub

    ''' <summary>
    ''' 色設定
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ButtonColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonColor.Click
        ' The dialog opens on the current colour, only OK changes it, and Using disposes the
        ' dialog.
        Using color As New ColorDialog
            color.Color = PictureBoxColor.BackColor
            If color.ShowDialog = Windows.Forms.DialogResult.OK Then
                PictureBoxColor.BackColor = color.Color
            End If
        End Using
    End Sub
End Class
End Namespace
