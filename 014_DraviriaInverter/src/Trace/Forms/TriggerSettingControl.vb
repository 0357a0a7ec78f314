' Edits one trigger unit of the trace settings, chosen by a zero-based index into both the shared
' Setting and the trace info. Load fills the trigger-source box with parameter values accepted by
' the unit's bitmask items, fills the analog and digital action boxes and the level range, then
' restores either the saved unit or the parameters' user values. OnSelectUpdated shows the action
' box and level controls that fit the chosen source type. UpdateSetting writes the visible
' controls back into the same unit and stores an isValid flag, which a later Load reads to decide
' whether to restore saved values.
Option Explicit On
Option Strict On

Imports Draviria.Inverter.Trace.Data

Namespace Trace.Forms
Public Class TriggerSettingControl
    ''' <summary>
    ''' Pairs a display name with its trigger source type; the combo box shows the KeyValuePair's
    ''' Value, whose ToString returns the name.
    ''' </summary>
    Private Class ComboBoxSelectItem
        Private mName As String
        Private mTriggerSrcType As TriggerSrcType

        Public Sub New(ByVal name As String, ByVal type As TriggerSrcType)
            Me.mName = name
            Me.mTriggerSrcType = type
        End Sub

        Public ReadOnly Property TriggerSrcType() As TriggerSrcType
            Get
                Return mTriggerSrcType
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return mName
        End Function
    End Class

    ''' <summary>
    ''' Zero-based unit index used for Trigger.Units and SectTriggerUnit; shown to the user as
    ''' number + 1, so index 0 appears as 1.
    ''' </summary>
    Private mNumber As Integer
    Private mDataAccess As DataAccess
    Private mSetting As Setting
    Private mTraceInfo As InvTraceInfoClass

    Public Sub New(ByVal number As Integer, ByVal dataAccess As DataAccess, ByVal setting As Setting)
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加してください。
        Me.mNumber = number
        Me.mDataAccess = dataAccess
        Me.mSetting = setting
        Me.mTraceInfo = Me.mDataAccess.mInvTraceInfo
        ' LabelTitle.Text holds a format pattern whose placeholder receives the one-based unit
        ' number.
        LabelTitle.Text = String.Format(LabelTitle.Text, number + 1)
    End Sub

    ''' <summary>
    ''' Returns False only when the level box is visible but empty; in that case it warns, focuses
    ''' the box and leaves the unit marked invalid. A disabled control counts as valid without
    ''' writing any value.
    ''' </summary>
    Public Function UpdateSetting() As Boolean
        Dim isValid As Boolean = False
        Dim title As String = String.Empty
        Dim msg As String = String.Empty
        Dim item As KeyValuePair(Of Double, ComboBoxSelectItem)

        ' The flag is cleared before any field is written, so it stays False unless the code
        ' reaches the end.
        Me.mSetting.Trigger.Units(Me.mNumber).isValid = False

        With Me.mSetting.Trigger.Units(Me.mNumber)
            If Me.Enabled = False Then
                isValid = True
            Else
                ' When the source box is disabled, the previously stored Selection is kept.
                If Me.ComboBoxTriggerSelect.Enabled = True Then
                    .Selection = CDbl(ComboBoxTriggerSelect.SelectedValue)
                End If

                item = DirectCast(ComboBoxTriggerSelect.SelectedItem, KeyValuePair(Of Double, ComboBoxSelectItem))
                ' The action comes from the box that matches the source type; Trip leaves Action
                ' unchanged.
                If item.Value.TriggerSrcType = Data.TriggerSrcType.Analog Then
                    .Action = CDbl(ComboBoxActionA.SelectedValue)
                ElseIf item.Value.TriggerSrcType = Data.TriggerSrcType.Digital Then
                    .Action = CDbl(ComboBoxActionD.SelectedValue)
                ElseIf item.Value.TriggerSrcType = Data.TriggerSrcType.Trip Then
                    'None
                End If

                ' Only the analog source makes the level box visible, so only analog triggers are
                ' checked for a level. Text is checked because NumericUpDown keeps its last Value
                ' even after the text is cleared.
                If UpDownTriggerLevel.Visible = True Then
                    'アナログ入力、ポジション入力の場合に入力されているかチェックする
                    If UpDownTriggerLevel.Text.Length = 0 Then
                        ' The title carries the one-based unit number and is embedded in the
                        ' message along with the level label's text.
                        title = String.Format(My.Resources.Strings.TraceTrigger, Me.mNumber + 1)
                        msg = String.Format(My.Resources.Strings.SelectValueMessage, title, LabelTriggerLevel.Text)
                        MessageBox.Show(msg, My.Resources.Strings.TitleTraceSetting, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        UpDownTriggerLevel.Focus()
                        isValid = False
                    Else
                        .Level = Convert.ToDouble(UpDownTriggerLevel.Value)
                        isValid = True
                    End If
                Else
                    isValid = True
                End If
            End If
        End With

        Me.mSetting.Trigger.Units(Me.mNumber).isValid = isValid
        Return isValid
    End Function

    '--------------------------------------------
    '概　要：アクションのリストボックスを設定します
    '引　数：コンボボックス, パラメータ情報
    '戻り値：なし
    Private Sub SetActionComboBox(ByVal comboBox As ComboBox, ByVal paramInfo As InvTraceInfoClass.Key_Regname)
        ' Clears and disables the box first, so a missing register name or parameter leaves it
        ' empty and disabled. A Nothing paramInfo also disables the action label.
        With comboBox
            .Items.Clear()
            .Enabled = False

            If paramInfo Is Nothing Then
                LabelActionSelect.Enabled = False
                Exit Sub
            End If

            Dim param As New INVInfoClass.ParamInfoTbl
            If mDataAccess.GetParam(paramInfo.regname, param) = False _
                    Or param.Values Is Nothing Then Exit Sub
            Dim valueList As New List(Of KeyValuePair(Of Double, String))
            Dim no As Integer = 0
            ' Pairs each value with the string at the same index, so ValueStrings must be at least
            ' as long as Values; values {0,1} with strings {s0,s1} bind as (0,s0),(1,s1), with Key
            ' as the selected value.
            For Each val As Integer In param.Values
                valueList.Add(New KeyValuePair(Of Double, String)(val, param.ValueStrings(no)))
                no = no + 1
            Next
            If valueList.Count > 0 Then
                .ValueMember = "Key"
                .DisplayMember = "Value"
                .DataSource = valueList
                .Enabled = True
            End If
        End With
    End Sub

    ''' <summary>
    ''' With initialAction True (from Load), it also sets the action boxes: it restores the saved
    ''' Action when the unit is valid, otherwise it selects index 0, and resets the other type's box
    ''' to index 0. With False (user change), it only switches visibility.
    ''' </summary>
    Private Sub OnSelectUpdated(ByVal initialAction As Boolean)
        Dim item As KeyValuePair(Of Double, ComboBoxSelectItem) = DirectCast(ComboBoxTriggerSelect.SelectedItem, KeyValuePair(Of Double, ComboBoxSelectItem))
        With Me.mSetting.Trigger.Units(Me.mNumber)
            If item.Value.TriggerSrcType = Data.TriggerSrcType.Analog Then
                'アナログ入力
                If initialAction = True Then
                    If ComboBoxActionA.Enabled = True Then
                        If Me.mSetting.Trigger.Units(mNumber).isValid = True Then
                            'トレース設定を基に戻す
                            ComboBoxActionA.SelectedValue = .Action
                            ' SelectedValue stays Nothing when the saved Action is not among the
                            ' list's keys, so the first entry is used instead.
                            If ComboBoxActionA.SelectedValue Is Nothing Then
                                ComboBoxActionA.SelectedIndex = 0
                            End If
                        Else
                            'ConfirmInvErrorInfoが設定されていない場合
                            '一度SelectIndexを0にする(SelectIndexChangedイベントを確実に発生させるため)
                            ComboBoxActionA.SelectedIndex = 0
                            Dim value As Object = ComboBoxActionA.SelectedValue
                        End If
                    End If

                    If ComboBoxActionD.Enabled = True Then
                        '一度SelectIndexを0にする(SelectIndexChangedイベントを確実に発生させるため)
                        ComboBoxActionD.SelectedIndex = 0
                    End If
                End If

                ComboBoxActionD.Visible = False
                ComboBoxActionA.Visible = True
                LabelActionSelect.Visible = True

                ' UpdateSetting relies on these visibility flags to decide whether a level must be
                ' entered.
                UpDownTriggerLevel.Visible = True
                LabelTriggerLevel.Visible = True
                LabelPercent.Visible = True
            ElseIf item.Value.TriggerSrcType = Data.TriggerSrcType.Digital Then
                'デジタル入力
                If initialAction = True Then
                    If ComboBoxActionD.Enabled = True Then
                        If .isValid = True Then
                            'トレース設定を基に戻す
                            ComboBoxActionD.SelectedValue = .Action

                            If ComboBoxActionD.SelectedValue Is Nothing Then
                                ComboBoxActionD.SelectedIndex = 0
                            End If
                        Else
                            'ConfirmInvErrorInfoが設定されていない場合
                            '一度SelectIndexを0にする(SelectIndexChangedイベントを確実に発生させるため)
                            ComboBoxActionD.SelectedIndex = 0

                            ' In this branch the first digital action is also stored in the unit
                            ' right away.
                            If Not ComboBoxActionD.SelectedValue Is Nothing Then
                                .Action = CDbl(ComboBoxActionD.SelectedValue)
                            End If
                        End If
                    End If

                    If ComboBoxActionA.Enabled = True Then
                        '一度SelectIndexを0にする(SelectIndexChangedイベントを確実に発生させるため)
                        ComboBoxActionA.SelectedIndex = 0
                    End If
                End If

                ComboBoxActionA.Visible = False
                ComboBoxActionD.Visible = True
                LabelActionSelect.Visible = True

                UpDownTriggerLevel.Visible = False
                LabelTriggerLevel.Visible = False
                LabelPercent.Visible = False
            ElseIf item.Value.TriggerSrcType = Data.TriggerSrcType.Trip Then
                'トリップ
                ComboBoxActionD.Visible = False
                ComboBoxActionA.Visible = False
                LabelActionSelect.Visible = False

                UpDownTriggerLevel.Visible = False
                LabelTriggerLevel.Visible = False
                LabelPercent.Visible = False
            End If
        End With
    End Sub

    '--------------------------------------------
    '概　要：コントロールをロードします
    '引　数：なし
    '戻り値：なし
    Private Sub TriggerSettingControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim trigUnit As InvTraceInfoClass.Section_TriggerUnit = _
            Me.mTraceInfo.SectTriggerUnit(Me.mNumber)

        Dim param As New INVInfoClass.ParamInfoTbl
        With ComboBoxTriggerSelect
            .Items.Clear()
            .Enabled = False
        End With
        With UpDownTriggerLevel
            .Enabled = False
        End With

        ' An invalid trace-info unit leaves every input empty and disabled and returns before
        ' AddHandler, so source changes never call OnSelectUpdated.
        If Me.mTraceInfo.SectTriggerUnit(Me.mNumber).IsValid() = False Then Exit Sub

        With ComboBoxTriggerSelect
            If mDataAccess.GetParam(trigUnit.RegName_TriggerSelect.regname, param) = True And
                    Not param.Values Is Nothing AndAlso trigUnit.Item_TriggerSelect IsNot Nothing Then
                Dim valueList As New List(Of KeyValuePair(Of Double, ComboBoxSelectItem))
                Dim no As Integer = 0
                ' A value is kept only if a bitmask item accepts it, and the first match supplies
                ' its source type. The index still advances for skipped values, so values {0,1,2}
                ' with 1 rejected give entries 0 and 2 with strings at indexes 0 and 2.
                For Each val As Integer In param.Values
                    For Each item As InvTraceInfoClass.Key_ValueBitmaskType In trigUnit.Item_TriggerSelect.Values
                        If item.CheckValue(val) = True Then
                            valueList.Add(New KeyValuePair(Of Double, ComboBoxSelectItem)(val, New ComboBoxSelectItem(param.ValueStrings(no), CType(item.type, TriggerSrcType))))
                            Exit For
                        End If
                    Next
                    no = no + 1
                Next

                If valueList.Count > 0 Then
                    .ValueMember = "Key"
                    .DisplayMember = "Value"
                    .DataSource = valueList
                    .Enabled = True
                End If
            End If
        End With

        'アクションコンボボックスの設定
        SetActionComboBox(ComboBoxActionA, trigUnit.RegName_TriggerActionA)
        SetActionComboBox(ComboBoxActionD, trigUnit.RegName_TriggerActionD)

        'トリガーレベルの設定
        With UpDownTriggerLevel
            ' The level range comes from the level parameter's min and max. With no register name,
            ' only the label is disabled and the box stays disabled.
            If trigUnit.RegName_TriggerLevel Is Nothing = False Then
                If mDataAccess.GetParam(trigUnit.RegName_TriggerLevel.regname, param) = True Then
                    .Minimum = CType(param.MinValue, Decimal)
                    .Maximum = CType(param.MaxValue, Decimal)

                    .Enabled = True
                End If
            Else
                LabelTriggerLevel.Enabled = False
            End If
        End With

        With Me.mSetting.Trigger.Units(Me.mNumber)
            ' A unit saved as valid is restored as is. The saved level must lie within the Minimum
            ' and Maximum set above, because NumericUpDown rejects values outside its range.
            If Me.mSetting.Trigger.Units(Me.mNumber).isValid = True Then
                'トレース設定を基に戻す
                ComboBoxTriggerSelect.SelectedValue = mSetting.Trigger.Units(mNumber).Selection
                OnSelectUpdated(True)

                UpDownTriggerLevel.Value = CDec(mSetting.Trigger.Units(mNumber).Level)

            Else
                'ConfirmInvErrorInfoが設定されていない場合
                'トリガー選択
                If mDataAccess.GetParam(trigUnit.RegName_TriggerSelect.regname, param) Then
                    ComboBoxTriggerSelect.SelectedValue = param.UserValue
                    Me.mSetting.Trigger.Units(Me.mNumber).Selection = _
                        CDbl(ComboBoxTriggerSelect.SelectedValue)

                    OnSelectUpdated(True)
                End If

                'トリガーレベル
                If mDataAccess.GetParam(Me.mTraceInfo.SectTriggerConv.RegName_PreTrigger.regname, _
                        param) Then
                    UpDownTriggerLevel.Value = CDec(param.UserValue)
                    Me.mSetting.Trigger.Units(Me.mNumber).Level = Convert.ToDouble(UpDownTriggerLevel.Value)
                End If
            End If
        End With

        ' The handler is attached only after the initial selections, so the programmatic changes
        ' above do not fire it; OnSelectUpdated(True) was already called directly.
        AddHandler ComboBoxTriggerSelect.SelectedIndexChanged, AddressOf ComboBoxTriggerSelect_SelectedIndexChanged
    End Sub

    '--------------------------------------------
    '概　要：トリガ選択によって表示の切り替えをする
    '引　数：なし
    '戻り値：なし
    Private Sub ComboBoxTriggerSelect_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' User changes pass False, so the current action selections are kept and only visibility
        ' changes.
        OnSelectUpdated(False)
    End Sub
End Class
End Namespace
