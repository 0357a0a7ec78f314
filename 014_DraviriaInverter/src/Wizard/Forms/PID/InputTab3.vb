' Edits six parameters (A103, A104, A101, A102, A105, A016) on a wizard tab and draws a line graph
' derived from them. ShowParam fills each control from its stored parameter, marks the tab
' initialized and only then draws the graph. Until then ParamChanged, ShowGraph and every change
' handler return early. User edits flow back through SetValue, then trigger a redraw and a
' revalidation, while outside parameter changes flow in through ParamChanged. Validity is
' recomputed from the controls by CheckParam rather than kept as separate state.
Imports NationalInstruments
Imports NationalInstruments.UI.WindowsForms
Imports NationalInstruments.UI

Namespace Wizard.Forms.PID
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class InputTab3
    Inherits BaseEditControl
    ''' <summary>
    ''' Set at the end of ShowParam; guards every path that would write parameters or draw the graph
    ''' before the controls hold loaded values.
    ''' </summary>
    Private mbInitialized As Boolean = False

    Public Sub New(ByVal oDataAccess As Wizard.DataAccess)
        MyBase.New(oDataAccess)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

#Region "パブリック メソッド"
    ''' <summary>
    ''' パラメータ値を検証してください。
    ''' </summary>
    Public Overrides Property IsValidated() As Boolean
        Get
            ' The getter ignores the stored base value and rechecks the controls on every read;
            ' the setter only forwards to the base so UpdateValidity can publish the result.
            Return CheckParam()
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property

    ''' <summary>
    ''' 画面の項目にパラメータの値を設定します。
    ''' </summary>
    Public Overrides Sub ShowParam()
        ' Controls are loaded first with bInitialize True, so UpdateValidity and the graph see
        ' loaded values; ShowA101 sets a Y axis scale that ShowGraph then replaces.
        ShowA103()
        ShowA104()
        ShowA101()
        ShowA102()
        ShowA105()
        ShowA016()

        UpdateValidity()
        ' Must be set before ShowGraph, which returns at once while this flag is False.
        mbInitialized = True
        ShowGraph()
    End Sub

    ''' <summary>
    ''' 画面の項目からパラメータ値へ反映を行います。
    ''' </summary>
    ''' <returns>True: 更新成功,False: 更新失敗</returns>
    Public Overrides Function UpdateParam() As Boolean
        ' Passing True moves focus to the first invalid control, so the user lands on the field
        ' that blocks the update.
        Return CheckParam(True)
    End Function

    ''' <summary>
    '''パラメータが変更された時に用います。
    ''' </summary>
    ''' <param name="e">変更されたパラメータ名</param>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        ' Changes arriving before ShowParam are ignored; ShowParam reads the current values
        ' anyway.
        If mbInitialized = False Then Return

        ' False passes EnumValueKind.None and skips the name labels, so only the changed value is
        ' refreshed.
        If e.Contains("A103") Then ShowA103(False)
        If e.Contains("A104") Then ShowA104(False)
        If e.Contains("A101") Then ShowA101(False)
        If e.Contains("A102") Then ShowA102(False)
        If e.Contains("A105") Then ShowA105(False)
        If e.Contains("A016") Then ShowA016(False)
        ' A004 is the base every graph coordinate is scaled by, so its change redraws even though
        ' no control here shows it.
        If e.Contains("A004") OrElse e.Contains("A101") Then ShowGraph()

        UpdateValidity()
    End Sub
#End Region

#Region "プライベート メソッド"
    ''' <summary>
    ''' パラメータA103を表示します。
    ''' </summary>
    ''' <param name="bInitialize">True(デフォルト):初期値を設定、False:パラメータの変更値を表示、</param>
    Private Sub ShowA103(Optional ByVal bInitialize As Boolean = True)
        ' Each Show method follows this pattern: the flag chooses between UserValue on first load
        ' and None on later refreshes.
        Dim graphItem As INVInfoClass.ParamInfoTbl = GetParam("A103")

        Dim flgParam As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            flgParam = EnumValueKind.UserValue
        End If
        Manager.SetUpDownControl(nudA103, graphItem, flgParam, True)
    End Sub

    ''' <summary>
    ''' パラメータA104を表示します。
    ''' </summary>
    ''' <param name="bInitialize">True(デフォルト):初期値を設定、False:パラメータの変更値を表示、</param>
    Private Sub ShowA104(Optional ByVal bInitialize As Boolean = True)
        Dim verFreq As INVInfoClass.ParamInfoTbl = GetParam("A104")

        Dim flgParam As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            flgParam = EnumValueKind.UserValue
        End If
        Manager.SetUpDownControl(nudA104, verFreq, flgParam, True)
    End Sub

    ''' <summary>
    ''' パラメータA101を表示します。
    ''' </summary>
    ''' <param name="bInitialize">True(デフォルト):初期値を設定、False:パラメータの変更値を表示、</param>
    Private Sub ShowA101(Optional ByVal bInitialize As Boolean = True)
        Dim paramInfo As INVInfoClass.ParamInfoTbl = GetParam("A101")

        Dim flgParam As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            flgParam = EnumValueKind.UserValue
        End If
        Manager.SetUpDownControl(nudA101, paramInfo, flgParam, True)
        ' The Y axis is scaled to A101's full min to max range with five major divisions, e.g. a
        ' max of 500 gives an interval of 100; ShowGraph overwrites both once the tab is
        ' initialized.
        lblYRange.Text = paramInfo.GetUnitRangeString(2, Nothing, True)
        nigYAxis.Range = New Range(paramInfo.MinValue, paramInfo.MaxValue)
        nigYAxis.MajorDivisions.Interval = paramInfo.MaxValue / 5
    End Sub

    ''' <summary>
    ''' パラメータA102を表示します。
    ''' </summary>
    ''' <param name="bInitialize">True(デフォルト):初期値を設定、False:パラメータの変更値を表示、</param>
    Private Sub ShowA102(Optional ByVal bInitialize As Boolean = True)
        Dim graphItem As INVInfoClass.ParamInfoTbl = GetParam("A102")

        Dim flgParam As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            flgParam = EnumValueKind.UserValue
        End If
        Manager.SetUpDownControl(nudA102, graphItem, flgParam, True)
    End Sub

    ''' <summary>
    ''' パラメータA105を表示します。
    ''' </summary>
    ''' <param name="bInitialize">True(デフォルト):初期値を設定、False:パラメータの変更値を表示、</param>
    Private Sub ShowA105(Optional ByVal bInitialize As Boolean = True)
        Dim graphTpItem As INVInfoClass.ParamInfoTbl = GetParam("A105")

        Dim flgParam As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            ' The name label is set only on first load; later refreshes touch only the selection.
            lblA105Name.Text = graphTpItem.GetNameLabel()
            flgParam = EnumValueKind.UserValue
        End If
        cmbA105.SetParam(graphTpItem, flgParam, Nothing)
    End Sub

    ''' <summary>
    ''' パラメータA016を表示します。
    ''' </summary>
    ''' <param name="bInitialize">True(デフォルト):初期値を設定、False:パラメータの変更値を表示、</param>
    Private Sub ShowA016(Optional ByVal bInitialize As Boolean = True)
        Dim paramInfo As INVInfoClass.ParamInfoTbl = GetParam("A016")

        Dim flgParam As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            lblA016Name.Text = paramInfo.GetNameLabel()
            flgParam = EnumValueKind.UserValue
        End If
        Manager.SetUpDownControl(nudA016, paramInfo, flgParam, False)
        lblA016Unit.Text = paramInfo.GetUnitRangeString(1, "*2ms", False)
    End Sub

    ''' <summary>
    ''' 入力項目のエラーチェックを行います。
    ''' </summary>
    ''' <param name="bFocus">エラーコントロールにフォーカスを設定</param>
    ''' <returns>True:エラーなし False:エラーあり</returns>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        ' Controls are checked in display order and the first failure ends the check, so at most
        ' one control receives focus.
        If nudA103.IsValidated = False Then
            If bFocus = True Then nudA103.Focus()
            Return False
        End If

        If nudA104.IsValidated = False Then
            If bFocus = True Then nudA104.Focus()
            Return False
        End If

        If nudA101.IsValidated = False Then
            If bFocus = True Then nudA101.Focus()
            Return False
        End If

        If nudA102.IsValidated = False Then
            If bFocus = True Then nudA102.Focus()
            Return False
        End If

        If cmbA105.IsValidated = False Then
            If bFocus = True Then cmbA105.Focus()
            Return False
        End If

        If nudA016.IsValidated = False Then
            If bFocus = True Then nudA016.Focus()
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 検証状態を更新します。
    ''' </summary>
    Private Sub UpdateValidity()
        ' Writes through the property setter into the base, which is how the base class learns the
        ' current validity.
        IsValidated = CheckParam(False)
    End Sub

    Private Sub ShowGraph()
        If mbInitialized = False Then Return

        ' Y axis scaling takes the larger of A101 and A102 as a percentage of A004, chooses a grid
        ' step from the larger raw value, and rounds up past the next step boundary.
        nigPlot.ClearData()
        Dim vMoveVal As Object
        Dim vCalcVal As Integer
        Dim a4 As Object = GetParam("A004").UserValue
        Dim c198 As Object = GetParam("C198").UserValue
        Dim a101 As Object = nudA101.Value
        Dim a102 As Object = nudA102.Value
        Dim sngPlotYMax As Integer = 0
        Dim DivideVal As Integer = 10

        Dim sngMaxValuebel As Double = 0
        ' a101 and a102 are Object, so this comparison and the later divisions are resolved at run
        ' time.
        If a101 > a102 Then
            sngMaxValuebel = CType(a101, Double)
        Else
            sngMaxValuebel = CType(a102, Double)
        End If
        If sngMaxValuebel > 1000 Then
            DivideVal = 200
        ElseIf sngMaxValuebel > 400 Then
            DivideVal = 100
        ElseIf sngMaxValuebel > 240 Then
            DivideVal = 40
        ElseIf sngMaxValuebel > 200 Then
            DivideVal = 20
        End If
        ' Example: A101 300, A102 250, A004 200 gives max 300, step 40, vCalcVal 150, remainder
        ' 30, vMoveVal 160, so the axis runs 0 to 160 in steps of 40.
        vCalcVal = CInt(sngMaxValuebel / a4 * 100)
        Dim vDiv As Object
        vDiv = vCalcVal Mod DivideVal
        vMoveVal = vCalcVal - vDiv + DivideVal
        ' Below 100 one more step is added, e.g. max 50 over A004 200 gives 25, rounded up to 30,
        ' then a top of 40.
        If vMoveVal < 100 Then
            sngPlotYMax = CInt(vMoveVal + DivideVal)
        Else
            sngPlotYMax = CInt(vMoveVal)
        End If

        ' Replaces the scale set in ShowA101.
        nigYAxis.MajorDivisions.Interval = DivideVal
        nigYAxis.Range = New Range(0, sngPlotYMax)

        Dim xstart As Integer = 0, _
            ystart As Integer = 0

        ' xstart and ystart are A101 and A102 as percentages of A004, used as the heights of the
        ' plotted points.
        xstart = CInt(a101 / a4 * 100)
        ystart = CInt(a102 / a4 * 100)

        ' With invalid input the plot stays cleared, but the axis keeps its new scale.
        If IsValidated = False Then Return

        ' Points are appended with Real as X and Imaginary as Y, forming one polyline from the
        ' origin.
        Dim data As NationalInstruments.ComplexDouble = New ComplexDouble()
        data.Real = 0
        data.Imaginary = 0
        nigPlot.PlotComplexAppend(data)

        ' A105 value 0 makes the line rise vertically to xstart at X 0 before running flat to
        ' A103; any other value runs along the X axis to A103 and then climbs to xstart.
        If cmbA105.SelectedValue = 0 Then
            data.Real = 0
            data.Imaginary = xstart
            nigPlot.PlotComplexAppend(data)
        Else
            data.Real = nudA103.Value
            data.Imaginary = 0
            nigPlot.PlotComplexAppend(data)
        End If

        data.Real = nudA103.Value
        data.Imaginary = xstart
        nigPlot.PlotComplexAppend(data)

        data.Real = nudA104.Value
        data.Imaginary = ystart
        nigPlot.PlotComplexAppend(data)

        ' The line ends flat at ystart out to X 100.
        data.Real = 100
        data.Imaginary = ystart
        nigPlot.PlotComplexAppend(data)

    End Sub
#End Region

#Region "ユーザー操作イベント メソッド"
    Private Sub nudA103_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudA103.ValueChanged
        ' Static locals persist across calls; the flag stops a nested ValueChanged raised while
        ' this update runs from recursing.
        Static s_flg As Boolean = False
        If s_flg Then Return
        If mbInitialized = False Then Return

        Try
            s_flg = True

            SetValue("A103", CType(nudA103.Value, Double))
            ShowGraph()
            UpdateValidity()
        Finally
            ' Cleared in Finally so an exception in SetValue or drawing does not leave the handler
            ' disabled.
            s_flg = False
        End Try
    End Sub

    Private Sub nudA104_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudA104.ValueChanged
        Static s_flg As Boolean = False
        If s_flg Then Return
        If mbInitialized = False Then Return

        Try
            s_flg = True

            SetValue("A104", CType(nudA104.Value, Double))
            ShowGraph()
            UpdateValidity()
        Finally
            s_flg = False
        End Try
    End Sub

    Private Sub nudA101_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudA101.ValueChanged
        Static s_flg As Boolean = False
        If s_flg Then Return
        If mbInitialized = False Then Return

        Try
            s_flg = True

            SetValue("A101", CType(nudA101.Value, Double))
            ShowGraph()
            UpdateValidity()
        Finally
            s_flg = False
        End Try
    End Sub

    Private Sub nudA102_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudA102.ValueChanged
        Static s_flg As Boolean = False
        If s_flg Then Return
        If mbInitialized = False Then Return

        Try
            s_flg = True

            SetValue("A102", CType(nudA102.Value, Double))
            ShowGraph()
            UpdateValidity()
        Finally
            s_flg = False
        End Try
    End Sub

    Private Sub cmbA105_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbA105.SelectedIndexChanged
        Static s_flg As Boolean = False
        If s_flg Then Return
        If mbInitialized = False Then Return

        Try
            s_flg = True

            ' A105 is stored as the combo's selected value without conversion, unlike the numeric
            ' handlers, which convert to Double.
            SetValue("A105", cmbA105.SelectedValue)
            ShowGraph()
            UpdateValidity()

        Finally
            s_flg = False
        End Try
    End Sub

    Private Sub nudA016_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles nudA016.ValueChanged
        Static s_flg As Boolean = False
        If s_flg Then Return
        If mbInitialized = False Then Return

        Try
            s_flg = True

            SetValue("A016", CType(nudA016.Value, Double))
            ' A016 is not used by ShowGraph, but the handler still redraws and revalidates like
            ' the others.
            ShowGraph()
            UpdateValidity()

        Finally
            s_flg = False
        End Try
    End Sub


#End Region
End Class
End Namespace
