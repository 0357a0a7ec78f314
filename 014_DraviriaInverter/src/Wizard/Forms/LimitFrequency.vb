' Provides a two-tab wizard page for editing frequency parameters: the first tab edits A003 and
' A004, and the second edits A020, A061 and A062. Each value sits in an up/down control that
' writes back through SetValue and redraws that tab's graph. The active tab, held in
' meEnumTabPage, decides which controls are initialized, validated, written and refreshed. The
' mbInitialized flag is cleared while a tab's controls are being filled, so value handlers and
' graph drawing stay quiet, and it is set again before the graph is drawn. Leaving a tab is
' blocked until its controls pass CheckParam, after which its values are written and committed.
Namespace Wizard.Forms
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class LimitFrequency
    Inherits BaseEditControl

#Region "ダイアログユニークパラメータ"
    ''' <summary>
    ''' Tracks which tab is active; CheckParam, UpdateParam, ParamChanged and the load and tab
    ''' handlers all branch on it, so it must be set before the matching Init call runs.
    ''' </summary>
    Private meEnumTabPage As EnumTabPage
#End Region

#Region "内部変数"
    'パラメータ設定中かを表すフラグ
    Private mbInitialized As Boolean
#End Region

#Region "ダイアログ構築/破棄処理"
    ''' <summary>
    ''' Starts on the Maximum tab, so the first Load fills and draws the A003/A004 page.
    ''' </summary>
    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

        '初期化
        meEnumTabPage = EnumTabPage.Maximum
    End Sub
#End Region

#Region "妥当なパラメータ設定／検証"
    ''' <summary>
    ''' The getter re-runs CheckParam on every read instead of returning a stored flag, so it
    ''' reflects the active tab's controls at that moment; the setter only forwards to the base
    ''' class, which is how UpdateValidity publishes the result.
    ''' </summary>
    Public Overrides Property IsValidated() As Boolean
        Get
            Return CheckParam()
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property
#End Region

#Region "画面遷移時処理"
    Private Sub LimitFrequency_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registers this page as the data access object's current edit control before any
        ' parameter is read or written.
        moDataAccess.EditControl = Me

        ' Layout is suspended while the initializer fills labels and controls, and resumed
        ' afterwards without forcing an immediate layout pass.
        Me.SuspendLayout()

        If meEnumTabPage = EnumTabPage.Maximum Then
            InitMaximum()

        ElseIf meEnumTabPage = EnumTabPage.Limit Then
            InitLimit()
        End If

        Me.ResumeLayout(False)

        ' Set only after the controls are filled, because the graph routines return early while it
        ' is False and the value handlers ignore the values pushed in during initialization.
        mbInitialized = True    '初期化完了

        If meEnumTabPage = EnumTabPage.Maximum Then
            ShowMaximumGraph()
        ElseIf meEnumTabPage = EnumTabPage.Limit Then
            ShowLimitGraph()
        End If

        UpdateValidity()
    End Sub

    ''' <summary>
    ''' Runs before the switch, while meEnumTabPage still names the page being left, so CheckParam
    ''' and UpdateParam act on that page; cancelling keeps the user on it.
    ''' </summary>
    Private Sub tabLimitFrequency_Selecting(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlCancelEventArgs) Handles tabLimitFrequency.Selecting
        Dim bValid As Boolean

        'Validation実施
        bValid = CheckParam()
        If Not bValid Then
            e.Cancel = True
            Exit Sub
        End If

        ' UpdateParam writes the leaving page's values with SetValue; a False result would also
        ' keep the user on the page.
        If Not UpdateParam() Then e.Cancel = True
    End Sub

    Private Sub tabLimitFrequency_Deselected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles tabLimitFrequency.Deselected
        ' Commits whatever was written while the page was active, only when the page passes its check.
        If Not CheckParam() Then Exit Sub
        moDataAccess.Commit(True)
    End Sub

    ''' <summary>
    ''' Follows Selecting, so the old page has already been checked and written; this handler
    ''' re-reads the newly shown page's parameters and redraws its graph.
    ''' </summary>
    Private Sub tabLimitFrequency_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabLimitFrequency.SelectedIndexChanged
        '初期化中を表す
        mbInitialized = False

        ' Tab index 0 maps to Maximum and 1 to Limit, matching the enum order; any other index
        ' leaves meEnumTabPage unchanged and skips initialization.
        Select Case (tabLimitFrequency.SelectedIndex)
            Case 0
                meEnumTabPage = EnumTabPage.Maximum
                InitMaximum()
            Case 1
                meEnumTabPage = EnumTabPage.Limit
                InitLimit()
        End Select

        '初期化完了
        mbInitialized = True

        If meEnumTabPage = EnumTabPage.Maximum Then
            ShowMaximumGraph()
        ElseIf meEnumTabPage = EnumTabPage.Limit Then
            ShowLimitGraph()
        End If

        UpdateValidity()
    End Sub
#End Region

#Region "アンダーフローアップダウン操作検出処理(Motor)"
    ''' <summary>
    ''' Writes A003 to the data as the user edits it and redraws the Maximum graph. The static flag
    ''' belongs to this handler alone and stops a nested ValueChanged from re-entering while
    ''' SetValue, drawing or validation runs.
    ''' </summary>
    Private Sub nudMotorA003_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudMotorA003.ValueChanged
        Static bProcessing As Boolean = False

        'ValueChangedイベントは同一データに対して実行されることはない(コントロール側で制御してある)のでガードしなくても良い
        '無限ループ防止用ガード
        If bProcessing Then Exit Sub

        '初期化中はイベント無効
        If Not mbInitialized Then Exit Sub

        ' Finally clears the guard even if SetValue or drawing throws; otherwise this handler
        ' would ignore every later change.
        Try
            '処理中ガード
            bProcessing = True

            'データ反映
            SetValue("A003", nudMotorA003.Value)

            'グラフ描画
            ShowMaximumGraph()

            'OK/NG反映
            UpdateValidity()
        Finally
            '処理中ガード解除
            bProcessing = False
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same pattern as the A003 handler. A004 also sets the X-axis span of the Limit
    ''' graph, but only the Maximum graph is redrawn here.
    ''' </summary>
    Private Sub nudMotorA004_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudMotorA004.ValueChanged
        Static bProcessing As Boolean = False

        'ValueChangedイベントは同一データに対して実行されることはない(コントロール側で制御してある)のでガードしなくても良い
        '無限ループ防止用ガード
        If bProcessing Then Exit Sub

        '初期化中はイベント無効
        If Not mbInitialized Then Exit Sub

        Try
            '処理中ガード
            bProcessing = True

            'データ反映
            SetValue("A004", nudMotorA004.Value)

            'グラフ描画
            ShowMaximumGraph()

            'OK/NG反映
            UpdateValidity()
        Finally
            '処理中ガード解除
            bProcessing = False
        End Try
    End Sub

    ''' <summary>
    ''' A change in a control's own validity re-runs CheckParam, so the page's OK/NG state follows
    ''' the control.
    ''' </summary>
    Private Sub nudMotorA003_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudMotorA003.ValidChanged
        'コントロール検証結果反映
        UpdateValidity()
    End Sub

    Private Sub nudMotorA004_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudMotorA004.ValidChanged
        'コントロール検証結果反映
        UpdateValidity()
    End Sub
#End Region

#Region "アンダーフローアップダウン操作検出処理(Drive)"
    ''' <summary>
    ''' The drive-side handlers mirror the motor ones but redraw the Limit graph, which depends on
    ''' A020, A061, A062 and the Maximum tab's A004.
    ''' </summary>
    Private Sub nudDriveA020_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDriveA020.ValueChanged
        Static bProcessing As Boolean = False

        'ValueChangedイベントは同一データに対して実行されることはない(コントロール側で制御してある)のでガードしなくても良い
        '無限ループ防止用ガード
        If bProcessing Then Exit Sub

        '初期化中はイベント無効
        If Not mbInitialized Then Exit Sub

        Try
            '処理中ガード
            bProcessing = True

            'データ反映
            SetValue("A020", nudDriveA020.Value)

            'グラフ描画
            ShowLimitGraph()

            'OK/NG反映
            UpdateValidity()
        Finally
            bProcessing = False
        End Try
    End Sub

    Private Sub nudDriveA061_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDriveA061.ValueChanged
        Static bProcessing As Boolean = False

        'ValueChangedイベントは同一データに対して実行されることはない(コントロール側で制御してある)のでガードしなくても良い
        '無限ループ防止用ガード
        If bProcessing Then Exit Sub

        '初期化中はイベント無効
        If Not mbInitialized Then Exit Sub

        Try
            '処理中ガード
            bProcessing = True

            'データ反映
            SetValue("A061", nudDriveA061.Value)

            'グラフ描画
            ShowLimitGraph()

            'OK/NG反映
            UpdateValidity()
        Finally
            bProcessing = False
        End Try
    End Sub

    Private Sub nudDriveA062_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudDriveA062.ValueChanged
        Static bProcessing As Boolean = False

        'ValueChangedイベントは同一データに対して実行されることはない(コントロール側で制御してある)のでガードしなくても良い
        '無限ループ防止用ガード
        If bProcessing Then Exit Sub

        '初期化中はイベント無効
        If Not mbInitialized Then Exit Sub

        Try
            '処理中ガード
            bProcessing = True

            'データ反映
            SetValue("A062", nudDriveA062.Value)

            'グラフ描画
            ShowLimitGraph()

            'OK/NG反映
            UpdateValidity()
        Finally
            bProcessing = False
        End Try
    End Sub

    Private Sub nudDriveA020_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudDriveA020.ValidChanged
        'コントロール検証結果反映
        UpdateValidity()
    End Sub

    Private Sub nudDriveA061_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudDriveA061.ValidChanged
        'コントロール検証結果反映
        UpdateValidity()
    End Sub

    Private Sub nudDriveA062_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudDriveA062.ValidChanged
        'コントロール検証結果反映
        UpdateValidity()
    End Sub
#End Region

#Region "UpdateValidity(OK/NG反映)/CheckParam(論理検証)/UpdateParam(値反映)"
    ''' <summary>
    ''' Writes only the active tab's controls through SetValue and reports success unconditionally;
    ''' tabLimitFrequency_Selecting calls it before allowing a switch.
    ''' </summary>
    Public Overrides Function UpdateParam() As Boolean
        '表示パラメータを更新

        If meEnumTabPage = EnumTabPage.Maximum Then
            SetValue("A003", nudMotorA003.Value)
            SetValue("A004", nudMotorA004.Value)

        ElseIf meEnumTabPage = EnumTabPage.Limit Then
            SetValue("A020", nudDriveA020.Value)
            SetValue("A061", nudDriveA061.Value)
            SetValue("A062", nudDriveA062.Value)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Refreshes controls for parameters changed elsewhere, for the active tab only. It passes
    ''' False so name labels are kept and the value kind is None, and it does nothing while a tab is
    ''' being initialized.
    ''' </summary>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        If Not mbInitialized Then Exit Sub

        If meEnumTabPage = EnumTabPage.Maximum Then
            If e.Contains("A003") Then ShowA003(False)
            If e.Contains("A004") Then ShowA004(False)

        ElseIf meEnumTabPage = EnumTabPage.Limit Then
            If e.Contains("A020") Then ShowA020(False)
            If e.Contains("A061") Then ShowA061(False)
            If e.Contains("A062") Then ShowA062(False)
        End If

        UpdateValidity()
    End Sub

    Private Sub UpdateValidity()
        'パラメータ検証結果反映
        IsValidated = CheckParam()
    End Sub

    ''' <summary>
    ''' Checks the active tab's controls in display order and stops at the first invalid one; when
    ''' bFocus is True, that control receives focus.
    ''' </summary>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        '選択されている画面に必要なデータをチェック
        If meEnumTabPage = EnumTabPage.Maximum Then
            If Not nudMotorA003.IsValidated Then
                If bFocus Then nudMotorA003.Focus()
                Return False
            End If

            If Not nudMotorA004.IsValidated Then
                If bFocus Then nudMotorA004.Focus()
                Return False
            End If

        ElseIf meEnumTabPage = EnumTabPage.Limit Then
            If Not nudDriveA020.IsValidated Then
                If bFocus Then nudDriveA020.Focus()
                Return False
            End If

            If Not nudDriveA061.IsValidated Then
                If bFocus Then nudDriveA061.Focus()
                Return False
            End If

            If Not nudDriveA062.IsValidated Then
                If bFocus Then nudDriveA062.Focus()
                Return False
            End If
        End If

        Return True
    End Function
#End Region

#Region "パラメータの初期化/値設定(Maximum)"
    Private Sub InitMaximum()
        ShowA003()
        ShowA004()
    End Sub

    ''' <summary>
    ''' With bInitialize True (initial fill), the name label is set and the control is loaded with
    ''' EnumValueKind.UserValue; with False (from ParamChanged), the label is left alone and None is
    ''' passed. The unit label is rebuilt each time from the parameter's range with Hz.
    ''' </summary>
    Private Sub ShowA003(Optional ByVal bInitialize As Boolean = True)

        'パラメータ取得
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A003")
        Dim eValueKind As EnumValueKind = EnumValueKind.None

        '初期化
        If bInitialize Then
            '名称欄
            lblMotorA003Name.Text = oParam.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        'コントロール設定
        Manager.SetUpDownControl(nudMotorA003, oParam, eValueKind, True)

        '単位 = Hz
        lblMotorA003Unit.Text = oParam.GetUnitRangeString(1, "Hz", False)
    End Sub

    ''' <summary>
    ''' Same pattern as ShowA003, applied to A004.
    ''' </summary>
    Private Sub ShowA004(Optional ByVal bInitialize As Boolean = True)

        'パラメータ取得
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A004")
        Dim eValueKind As EnumValueKind = EnumValueKind.None

        '初期化
        If bInitialize Then
            '名称欄
            lblMotorA004Name.Text = oParam.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        'コントロール設定
        Manager.SetUpDownControl(nudMotorA004, oParam, eValueKind, True)

        '単位 = Hz
        lblMotorA004Unit.Text = oParam.GetUnitRangeString(1, "Hz", False)
    End Sub
#End Region

#Region "パラメータの初期化/値設定(Limit)"
    ''' <summary>
    ''' Fills the three Limit controls in the same order CheckParam validates them.
    ''' </summary>
    Private Sub InitLimit()
        ShowA020()
        ShowA061()
        ShowA062()
    End Sub

    ''' <summary>
    ''' Same pattern as ShowA003, applied to the drive-side parameters here and in the two methods
    ''' below.
    ''' </summary>
    Private Sub ShowA020(Optional ByVal bInitialize As Boolean = True)

        'パラメータ取得
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A020")
        Dim eValueKind As EnumValueKind = EnumValueKind.None

        '初期化
        If bInitialize Then
            '名称欄
            lblDriveA020Name.Text = oParam.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        'コントロール設定
        Manager.SetUpDownControl(nudDriveA020, oParam, eValueKind, True)

        '単位 = Hz
        lblDriveA020Unit.Text = oParam.GetUnitRangeString(1, "Hz", False)
    End Sub

    Private Sub ShowA061(Optional ByVal bInitialize As Boolean = True)

        'パラメータ取得
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A061")
        Dim eValueKind As EnumValueKind = EnumValueKind.None

        '初期化
        If bInitialize Then
            '名称欄
            lblDriveA061Name.Text = oParam.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        'コントロール設定
        Manager.SetUpDownControl(nudDriveA061, oParam, eValueKind, True)

        '単位 = Hz
        lblDriveA061Unit.Text = oParam.GetUnitRangeString(1, "Hz", False)
    End Sub

    Private Sub ShowA062(Optional ByVal bInitialize As Boolean = True)

        'パラメータ取得
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A062")
        Dim eValueKind As EnumValueKind = EnumValueKind.None

        '初期化
        If bInitialize Then
            '名称欄
            lblDriveA062Name.Text = oParam.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        'コントロール設定
        Manager.SetUpDownControl(nudDriveA062, oParam, eValueKind, True)

        '単位 = Hz
        lblDriveA062Unit.Text = oParam.GetUnitRangeString(1, "Hz", False)
    End Sub
#End Region

#Region "グラフィック描画処理(Maximum)"
    ''' <summary>
    ''' Draws the Maximum graph as a line from the origin up to (A003, level) and then across to
    ''' (A004, level), where level comes from the A082 selection scaled by A045 as a percentage.
    ''' </summary>
    Private Sub ShowMaximumGraph()
        If Not mbInitialized Then Exit Sub

        'ClearData
        Call nigMotorGraph.ClearData()

        Dim cd As NationalInstruments.ComplexDouble
        cd = New NationalInstruments.ComplexDouble

        Dim oParam As INVInfoClass.ParamInfoTbl

        'モーター定格電流
        Dim dA045 As Object
        oParam = GetParam("A045")
        dA045 = oParam.UserValue

        '定格電流开始时的频率

        Dim iB082Ind As Integer     '对应 INV 相关设定栏的下标
        Dim iB082 As Integer        '对应 INV 相关设定栏的值

        ' A082's user value is used as an index into a fixed table; indices outside 0 to 4 give a
        ' level of 0, which puts the plotted line flat on the X axis.
        oParam = GetParam("A082")
        iB082Ind = oParam.UserValue

        ' For example, index 1 gives 215, and an A045 of 80 gives 215 × 80 / 100 = 172; the
        ' product is stored back into an Integer, so fractional results are rounded to a whole
        ' number.
        Select Case iB082Ind
            Case 0 'A082-0
                iB082 = 200
            Case 1 'A082-1 
                iB082 = 215
            Case 2 'A082-2
                iB082 = 220
            Case 3 'A082-3
                iB082 = 230
            Case 4 'A082-4
                iB082 = 240
            Case Else
                iB082 = 0
        End Select

        '最終値 = 定格電流開始周波数×モーター定格電流 /100
        iB082 = iB082 * (dA045 / 100)


        '= ComplexYAxis の設定 = Start
        '縦軸はいつもおんなじ
        '縦軸Scale設定
        nigMotorYAxis.Range = New NationalInstruments.UI.Range(0, 480)
        '縦軸Scale Intervalの設定
        nigMotorYAxis.MajorDivisions.Interval = 100
        '= ComplexXAxis の設定 = Start

        '横軸Scale設定
        Dim iA003 As Object
        Dim iA004 As Object
        Dim immIndex As Integer
        Dim vmod As Object
        Dim iXsa As Integer '実質横軸をずらす量

        iXsa = 0
        immIndex = 10
        iA003 = nudMotorA003.Value
        iA004 = nudMotorA004.Value

        iXsa = nigMotorXAxis.Range.Maximum

        ' Chooses the X-axis tick interval from A004: above 400 gives 100, above 240 gives 40,
        ' above 100 gives 20, and anything else keeps 10.
        If iA004 > 400 Then
            immIndex = 100
        ElseIf iA004 > 240 Then
            immIndex = 40
        ElseIf iA004 > 100 Then
            immIndex = 20
        End If

        ' Rounds the axis end up to the next multiple of the interval beyond A004. For example,
        ' A004 = 60 gives 60 - 0 + 10 = 70, and A004 = 250 uses 40 and gives 250 - 10 + 40 = 280.
        vmod = iA004 Mod immIndex
        iXsa = iA004 - vmod + immIndex
        Me.nigMotorXAxis.Range = New NationalInstruments.UI.Range(0, iXsa)

        'x軸の間隔 
        nigMotorXAxis.MajorDivisions.Interval = immIndex

        'NGならグラフ描画さがさない
        If nudMotorA003.BackColor = CType(Manager.ErrorColor, Color) Or _
           nudMotorA004.BackColor = CType(Manager.ErrorColor, Color) Then
            ' The axes are still rescaled when either control shows the error color, but no points
            ' are plotted, so the cleared graph stays empty.
            Exit Sub
        End If

        'OK時のみグラフ描画 start
        '原点
        cd.Real = 0
        cd.Imaginary = 0
        Me.nigMotorPlot.PlotComplexAppend(cd)

        '１ポイント目
        cd.Real = iA003
        cd.Imaginary = iB082
        Me.nigMotorPlot.PlotComplexAppend(cd)

        '２ポイント目
        cd.Real = iA004
        cd.Imaginary = iB082
        Me.nigMotorPlot.PlotComplexAppend(cd)

    End Sub
#End Region


#Region "グラフィック描画処理(Limit)"
    ''' <summary>
    ''' Draws the Limit graph. It reads A004 from the Maximum tab's control, so that control's value
    ''' drives the X span even while the Limit tab is active.
    ''' </summary>
    Private Sub ShowLimitGraph()
        If Not mbInitialized Then Exit Sub

        'ClearData
        Call nigDriveGraph.ClearData()

        '上限周波数
        Dim dA004 As Object
        dA004 = nudMotorA004.Value
        '下限周波数
        Dim dA020 As Object
        dA020 = nudDriveA020.Value
        '上限周波数アナログ入力電圧
        Dim dA061 As Object
        dA061 = nudDriveA061.Value
        '下限周波数アナログ入力電圧
        Dim dA062 As Object
        dA062 = nudDriveA062.Value

        Dim iXsa As Integer '実質縦軸と横軸をずらす量
        Dim iYsa As Integer '実質縦軸と横軸をずらす量

        iXsa = 0
        iYsa = 0

        '横軸Scale Intervalの設定
        Dim iImmIndex As Integer
        iImmIndex = 10
        ' Uses the same interval rule as the Maximum graph, driven by A004.
        If dA004 > 400 Then
            iImmIndex = 100
        ElseIf dA004 > 240 Then
            iImmIndex = 40
        ElseIf dA004 > 100 Then
            iImmIndex = 20
        End If

        '横軸Scale設定
        iXsa = dA004 + iImmIndex
        ' Both branches give the same rounded-up end, the next interval multiple beyond A004; for
        ' example, A004 = 120 uses 20 and gives 120 - 0 + 20 = 140.
        If dA004 >= iXsa Then
            Dim vmod As Object
            vmod = dA004 Mod iImmIndex
            iXsa = dA004 - vmod + iImmIndex
        Else
            Dim vmod As Object
            vmod = dA004 Mod iImmIndex
            iXsa = dA004 - vmod + iImmIndex
        End If

        Me.nigDriveXAxis.Range = New NationalInstruments.UI.Range(0, iXsa)
        'x軸の間隔
        Me.nigDriveXAxis.MajorDivisions.Interval = iImmIndex

        'x軸と同じ
        iYsa = iXsa
        ' The Y axis reuses the X span and interval, so both axes share one scale.
        Me.nigDriveYAxis.Range = New NationalInstruments.UI.Range(0, iYsa)
        'y軸の間隔
        Me.nigDriveYAxis.MajorDivisions.Interval = iImmIndex

        ' Reading IsValidated re-runs CheckParam; if any active-tab control is invalid, only the
        ' axes are updated and no line is drawn.
        If IsValidated = False Then
            Exit Sub
        End If

        ''''''グラフ描画
        Dim cd As NationalInstruments.ComplexDouble
        cd = New NationalInstruments.ComplexDouble

        'グラフを描画
        '原点
        cd.Real = 0
        ' The main plot is a stepped line: flat at A062 from x = 0 to x = A062, then a segment to
        ' (A061, A061), then flat at A061 out to x = A004.
        cd.Imaginary = dA062
        Me.nigDrivePlot.PlotComplexAppend(cd)
        '点１
        cd.Real = dA062
        cd.Imaginary = dA062
        Me.nigDrivePlot.PlotComplexAppend(cd)
        '点２
        cd.Real = dA061
        cd.Imaginary = dA061
        Me.nigDrivePlot.PlotComplexAppend(cd)
        '点３
        cd.Real = dA004
        cd.Imaginary = dA061
        Me.nigDrivePlot.PlotComplexAppend(cd)

        '点x
        '＊＊[A020]第1-N周波数設定（設定OK）の場合,のみ
        If nudDriveA020.IsValidated = True Then
            cd.Real = Convert.ToDouble(nudDriveA020.Value)
            cd.Imaginary = 0
            Me.nigDrivePlotA020.PlotComplexAppend(cd)

            '点x'
            cd.Real = Convert.ToDouble(nudDriveA020.Value)
            cd.Imaginary = iYsa
            Me.nigDrivePlotA020.PlotComplexAppend(cd)
        End If
    End Sub
#End Region

#Region "本ページ対応の内部列挙体"
    ''' <summary>
    ''' Member order gives Maximum = 0 and Limit = 1, matching the tab indices handled in
    ''' tabLimitFrequency_SelectedIndexChanged.
    ''' </summary>
    Private Enum EnumTabPage As Int16
        Maximum
        Limit
    End Enum
#End Region
End Class
End Namespace
