' Holds the trigger settings tab. On load, it fills the trigger-condition combo box and the
' trigger-point up-down from register parameter info, shows either the previous settings or the
' register values, and creates one TriggerSettingControl per trigger unit. UpdateSetting writes
' the tab's inputs into the shared mSetting.Trigger and then asks each child control to update.
' The trigger setting is marked valid only if every child succeeds.
Imports Draviria.Inverter.Trace.Data

Namespace Trace.Forms
''' <summary>
''' トリガー設定タブ
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class TriggerSettingTab
    Inherits BaseSettingTab

    '*** メンバー変数 ***
    '第n信号トリガ グループリスト
    Private mTriggerControls As New List(Of TriggerSettingControl)

    ''' <summary>
    ''' 【オーバーライド】設定の更新
    ''' </summary>
    ''' <returns>設定が有効な場合にTrueを戻す</returns>
    ''' <remarks>タブがアクティブになった時、OKボタン押下時のみコールされる</remarks>
    Public Overrides Function UpdateSetting() As Boolean
        Dim ret As Boolean = False

        mSetting.Trigger.isValid = False

        'タブの入力状態を設定全体に反映
        With mSetting.Trigger
            Dim ctrl As TriggerSettingControl

            .Condition = ComboBoxTriggerCondition.SelectedValue
            .Point = UpDownTriggerPoint.Value

            ' The first child that fails ends the loop, so later controls are not updated, while
            ' Condition and Point stay written.
            For Each ctrl In mTriggerControls
                If ctrl.UpdateSetting = False Then
                    ret = False
                    GoTo EXIT_UPDATE
                End If
            Next

        End With

        ' Also reached when the list is empty, for example when Load exited early and created no
        ' child controls.
        ret = True

EXIT_UPDATE:
        mSetting.Trigger.isValid = ret

        Return ret
    End Function

    ''' <summary>
    ''' ロード時の処理
    ''' </summary>
    ''' <param name="sender">イベント発生元</param>
    ''' <param name="e">パラメータを表すEventArgs</param>
    ''' <remarks></remarks>
    Private Sub SingalSettingTab_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Load
        If (Me.DesignMode) Then
            Exit Sub
        End If
        ' Without a valid trigger conversion section, both inputs keep their designer state and no
        ' trigger controls are built.
        If (Not mTraceInfo.SectTriggerConv.IsValid()) Then
            Exit Sub
        End If

        ' The same info object is passed to every GetParam call below.
        Dim info As New INVInfoClass.ParamInfoTbl

        'トリガー条件設定コンボボックス初期化
        With ComboBoxTriggerCondition
            .Items.Clear()
            .Enabled = False
            Dim values As List(Of KeyValuePair(Of Double, String))

            If (mDataAccess.GetParam(mTraceInfo.SectTriggerConv.RegName_TriggerCondition.regname, info) And (Not info.Values Is Nothing)) Then
                values = New List(Of KeyValuePair(Of Double, String))
                Dim index As Integer = 0
                ' Each value is paired with the display string at the same index, so the third
                ' value takes ValueStrings(2), and the key is stored as a Double.
                For Each val As Integer In info.Values
                    values.Add(New KeyValuePair(Of Double, String)(val, info.ValueStrings(index)))
                    index += 1
                Next val

                'リストを設定
                If (values.Count > 0) Then
                    ' Binding by Key makes SelectedValue the numeric condition that is stored in
                    ' the setting.
                    .ValueMember = "Key"
                    .DisplayMember = "Value"
                    .DataSource = values
                    .Enabled = True
                End If
            End If
        End With

        'トリガー位置設定初期化
        With UpDownTriggerPoint
            .Enabled = False
            If (mDataAccess.GetParam(mTraceInfo.SectTriggerConv.RegName_PreTrigger.regname, info)) Then
                ' The range is set before a value is assigned below, because a NumericUpDown
                ' rejects values outside Minimum and Maximum.
                .Minimum = info.MinValue
                .Maximum = info.MaxValue
                .Enabled = True
            End If
        End With

        ' 前回の設定に基づいて表示する
        If (mSetting.Trigger.isValid) Then
            'コントロールに反映
            ComboBoxTriggerCondition.SelectedValue = mSetting.Trigger.Condition
            UpDownTriggerPoint.Value = mSetting.Trigger.Point
        Else
            'レジスタから読み出した値を表示する
            If (mDataAccess.GetParam(mTraceInfo.SectTriggerConv.RegName_TriggerCondition.regname, info)) Then
                ' The register's current value drives both the display and the setting, so they
                ' start out matching.
                ComboBoxTriggerCondition.SelectedValue = info.UserValue
                mSetting.Trigger.Condition = ComboBoxTriggerCondition.SelectedValue
            End If
            If (mDataAccess.GetParam(mTraceInfo.SectTriggerConv.RegName_PreTrigger.regname, info)) Then
                UpDownTriggerPoint.Value = info.UserValue
                mSetting.Trigger.Point = UpDownTriggerPoint.Value
            End If

        End If

        'コンストラクト フェーズ
        For trIndex As Integer = 0 To mTraceInfo.SectTriggerUnit.Count - 1 Step 1
            ' Each control gets its unit index and the same shared setting that UpdateSetting
            ' later marks valid.
            Dim trgSetCtrl As New TriggerSettingControl(trIndex, mDataAccess, mSetting)
            'リストに追加
            mTriggerControls.Add(trgSetCtrl)
            'パネルに追加
            Me.FlowLayoutPanelTrigger.Controls.Add(trgSetCtrl)
        Next trIndex

    End Sub

End Class 'TriggerSettingTab
End Namespace 'Draviria.Inverter.Trace.Forms
