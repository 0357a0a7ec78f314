' Binds six parameters (A013, A014, A011, A012, A015 and A016) to up-down controls and a combo
' box, writes each edit back through SetValue, and redraws a line graph from the current values.
' ShowParam fills every control first and only then sets mbInitialized, which unlocks the change
' handlers, ParamChanged and ShowGraph. After any edit or outside change, the page redraws the
' graph and recomputes validity, and every validity check goes through CheckParam. The graph's Y
' values are the A011 and A012 values expressed as a percentage of parameter A004.
Namespace Wizard.Forms.PID
Public Class InputTab2
    Inherits BaseEditControl

    ''' <summary>
    ''' Stays False until ShowParam has filled every control. Until then the change handlers,
    ''' ParamChanged and ShowGraph return at once, so control events raised during the first fill
    ''' write nothing back.
    ''' </summary>
    Private mbInitialized As Boolean = False

    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    ''' <summary>
    ''' Reading always re-runs CheckParam against the controls rather than returning a stored flag.
    ''' Writing stores the flag in the base class, which is how UpdateValidity publishes the result.
    ''' </summary>
    Public Overrides Property IsValidated() As Boolean
        Get
            Return CheckParam()
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property

    ''' <summary>
    ''' Controls are filled before mbInitialized is set, so their change events during the fill are
    ''' ignored. ShowGraph must come after the flag, because it returns early while the flag is
    ''' False.
    ''' </summary>
    Public Overrides Sub ShowParam()
        ShowA013()
        ShowA014()
        ShowA011()
        ShowA012()
        ShowA015()
        ShowA016()
        UpdateValidity()

        mbInitialized = True
        ShowGraph()
    End Sub

    ''' <summary>
    ''' Focus moves to the first invalid control, so the user sees which control blocks the update.
    ''' </summary>
    Public Overrides Function UpdateParam() As Boolean
        Return CheckParam(True)
    End Function

    ''' <summary>
    ''' Each control is refreshed only when its key is in the event. bInitialize is False here, so
    ''' the name labels set at first display are left as they are.
    ''' </summary>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        If mbInitialized = False Then
            Return
        End If

        If e.Contains("A013") Then
            ShowA013(False)
        End If
        If e.Contains("A014") Then
            ShowA014(False)
        End If
        If e.Contains("A011") Then
            ShowA011(False)
        End If
        If e.Contains("A012") Then
            ShowA012(False)
        End If
        If e.Contains("A015") Then
            ShowA015(False)
        End If
        If e.Contains("A016") Then
            ShowA016(False)
        End If
        UpdateValidity()
        ShowGraph()
    End Sub

    Private Sub ShowA013(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A013")

        ' All six Show methods share this pattern. The first fill from ShowParam requests
        ' EnumValueKind.UserValue, while refreshes from ParamChanged pass EnumValueKind.None.
        Dim eKindMask As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            eKindMask = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudA013, oParam, eKindMask, True)
    End Sub

    Private Sub ShowA014(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A014")

        Dim eKindMask As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            eKindMask = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudA014, oParam, eKindMask, True)
    End Sub

    Private Sub ShowA011(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A011")

        Dim eKindMask As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            eKindMask = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudA011, oParam, eKindMask, True)

        ' グラフ
        Me.lblYRange.Text = oParam.GetUnitRangeString(2, Nothing, True)
        ' ShowGraph runs after this method in both ShowParam and ParamChanged, and it sets the
        ' axis range and interval again from the plotted values.
        Me.nigYAxis.Range = New NationalInstruments.UI.Range(oParam.MinValue, oParam.MaxValue)
        Me.nigYAxis.MajorDivisions.Interval = oParam.MaxValue / 5
    End Sub

    Private Sub ShowA012(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A012")

        Dim eKindMask As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            eKindMask = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudA012, oParam, eKindMask, True)
    End Sub

    Private Sub ShowA015(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A015")

        Dim eKindMask As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            Me.lblA015Name.Text = oParam.GetNameLabel()
            eKindMask = EnumValueKind.UserValue
        End If

        Me.cmbA015.SetParam(oParam, eKindMask, Nothing)
    End Sub

    Private Sub ShowA016(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A016")

        Dim eKindMask As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            Me.lblA016Name.Text = oParam.GetNameLabel()
            eKindMask = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudA016, oParam, eKindMask, False)
        ' Unlike the name label, the unit and range text is rebuilt on every refresh.
        Me.lblA016Unit.Text = oParam.GetUnitRangeString(1, "*2ms", False)
    End Sub

    ''' <summary>
    ''' Checks the controls in a fixed order and stops at the first failure, so with bFocus True the
    ''' earliest invalid control in that order gets focus. Returns True only when all six pass.
    ''' </summary>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        If Me.nudA013.IsValidated = False Then
            If bFocus Then
                Me.nudA013.Focus()
            End If
            Return False
        End If
        If Me.nudA014.IsValidated = False Then
            If bFocus Then
                Me.nudA014.Focus()
            End If
            Return False
        End If
        If Me.nudA011.IsValidated = False Then
            If bFocus Then
                Me.nudA011.Focus()
            End If
            Return False
        End If
        If Me.nudA012.IsValidated = False Then
            If bFocus Then
                Me.nudA012.Focus()
            End If
            Return False
        End If
        If Me.cmbA015.IsValidated = False Then
            If bFocus Then
                Me.cmbA015.Focus()
            End If
            Return False
        End If
        If Me.nudA016.IsValidated = False Then
            If bFocus Then
                Me.nudA016.Focus()
            End If
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Stores the live result in the base class flag through the IsValidated setter.
    ''' </summary>
    Private Sub UpdateValidity()
        Me.IsValidated = CheckParam()
    End Sub

    Private Sub ShowGraph()
        If mbInitialized = False Then
            Return
        End If

        Me.nigPlot.ClearData()

        ' A004 is the divisor for both Y values, so each plotted height is a percentage of it.
        Dim oA004 As Object = GetParam("A004").UserValue
        Dim oC198 As Object = GetParam("C198").UserValue
        Dim oSp1 As Object = Me.nudA011.Value
        Dim oSp2 As Object = Me.nudA012.Value

        Dim nYMax As Integer = 0
        Dim nDiv As Integer = 10
        Dim nBase As Double = 0
        ' The larger of the two values picks the grid step nDiv: above 1000 gives 200, above 400
        ' gives 100, above 240 gives 40, above 200 gives 20, and anything else keeps 10.
        If oSp1 > oSp2 Then
            nBase = CType(oSp1, Double)
        Else
            nBase = CType(oSp2, Double)
        End If
        If nBase > 1000 Then
            nDiv = 200
        ElseIf nBase > 400 Then
            nDiv = 100
        ElseIf nBase > 240 Then
            nDiv = 40
        ElseIf nBase > 200 Then
            nDiv = 20
        End If
        ' Rounds nSp up to the next multiple of nDiv, adding a full step even when it is already
        ' on one, then adds one more step if the result is under 100. Example: nBase 300 gives
        ' nDiv 40; with A004 at 600, nSp is 50, nPlus 10 and nTemp 80, which is below 100, so
        ' nYMax is 120. With nBase 150 and A004 at 100, nDiv is 10, nSp 150 and nTemp 160, so
        ' nYMax is 160.
        Dim nSp As Integer = CType(nBase / oA004 * 100, Integer)
        Dim nPlus As Object = nSp Mod nDiv
        Dim nTemp As Object = nSp - nPlus + nDiv
        If nTemp < 100 Then
            nYMax = nTemp + nDiv
        Else
            nYMax = nTemp
        End If
        Me.nigYAxis.MajorDivisions.Interval = nDiv
        Me.nigYAxis.Range = New NationalInstruments.UI.Range(0, nYMax)

        Dim nY1, nY2 As Integer
        ' Assigning the Double quotient to an Integer rounds to the nearest whole number, with
        ' halves going to the even one, so the heights are whole percentages.
        nY1 = oSp1 / oA004 * 100
        nY2 = oSp2 / oA004 * 100

        '検証エラーがある場合はグラフを描画しない
        If IsValidated = False Then
            ' The axis has already been rescaled and ClearData has already run, so an invalid page
            ' shows the new scale with an empty plot.
            Return
        End If

        ' Points are appended to one polyline that starts at the origin and ends at X 100 at
        ' height nY2. The X positions in between come from A013 and A014.
        Dim oValue As New NationalInstruments.ComplexDouble

        oValue.Real = 0
        oValue.Imaginary = 0
        Me.nigPlot.PlotComplexAppend(oValue)

        ' With A015 at 0, the line rises straight up to nY1 at X 0 and then runs to A013. Any
        ' other value keeps the line on the X axis up to A013 and rises there instead.
        If Me.cmbA015.SelectedValue = 0 Then
            oValue.Real = 0
            oValue.Imaginary = nY1
            Me.nigPlot.PlotComplexAppend(oValue)
        Else
            oValue.Real = CDbl(Me.nudA013.Value)
            oValue.Imaginary = 0
            Me.nigPlot.PlotComplexAppend(oValue)
        End If
        oValue.Real = CDbl(Me.nudA013.Value)
        oValue.Imaginary = nY1
        Me.nigPlot.PlotComplexAppend(oValue)
        oValue.Real = CDbl(Me.nudA014.Value)
        oValue.Imaginary = nY2
        Me.nigPlot.PlotComplexAppend(oValue)
        oValue.Real = 100
        oValue.Imaginary = nY2
        Me.nigPlot.PlotComplexAppend(oValue)
    End Sub

    Private Sub nudA013_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudA013.ValueChanged
        ' A Static local in an instance method keeps its value between calls on the same instance.
        ' If anything inside the Try raises this event again, the nested call returns at once.
        Static bBusy As Boolean = False

        If bBusy Then
            Return
        End If

        If mbInitialized = False Then
            Return
        End If

        Try
            ' The order of ShowGraph and UpdateValidity does not change the plot, because
            ' ShowGraph reads IsValidated, whose getter re-runs CheckParam.
            bBusy = True

            SetValue("A013", CDbl(Me.nudA013.Value))

            ShowGraph()
            UpdateValidity()
        Finally
            bBusy = False
        End Try
    End Sub

    Private Sub nudA014_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudA014.ValueChanged
        ' Same re-entry guard and flow as nudA013_ValueChanged.
        Static bBusy As Boolean = False

        If bBusy Then
            Return
        End If

        If mbInitialized = False Then
            Return
        End If

        Try
            bBusy = True

            SetValue("A014", CDbl(Me.nudA014.Value))

            ShowGraph()
            UpdateValidity()
        Finally
            bBusy = False
        End Try
    End Sub

    Private Sub nudA011_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudA011.ValueChanged
        ' Same re-entry guard and flow as nudA013_ValueChanged.
        Static bBusy As Boolean = False

        If bBusy Then
            Return
        End If

        If mbInitialized = False Then
            Return
        End If

        Try
            bBusy = True

            SetValue("A011", CDbl(Me.nudA011.Value))

            ShowGraph()
            UpdateValidity()
        Finally
            bBusy = False
        End Try
    End Sub

    Private Sub nudA012_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudA012.ValueChanged
        ' Same re-entry guard and flow as nudA013_ValueChanged.
        Static bBusy As Boolean = False

        If bBusy Then
            Return
        End If

        If mbInitialized = False Then
            Return
        End If

        Try
            bBusy = True

            SetValue("A012", CDbl(Me.nudA012.Value))

            ShowGraph()
            UpdateValidity()
        Finally
            bBusy = False
        End Try
    End Sub

    Private Sub cmbA015_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbA015.SelectedIndexChanged
        ' Same re-entry guard as the other handlers. SelectedValue goes to SetValue without
        ' conversion, unlike the up-down values, which pass through CDbl.
        Static bBusy As Boolean = False

        If bBusy Then
            Return
        End If

        If mbInitialized = False Then
            Return
        End If

        Try
            bBusy = True

            SetValue("A015", Me.cmbA015.SelectedValue)

            ShowGraph()
            UpdateValidity()
        Finally
            bBusy = False
        End Try
    End Sub

    Private Sub nudA016_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudA016.ValueChanged
        ' Same re-entry guard and flow as nudA013_ValueChanged. This value does not feed the
        ' graph, but the graph is still redrawn.
        Static bBusy As Boolean = False

        If bBusy Then
            Return
        End If

        If mbInitialized = False Then
            Return
        End If

        Try
            bBusy = True

            SetValue("A016", CDbl(Me.nudA016.Value))

            ShowGraph()
            UpdateValidity()
        Finally
            bBusy = False
        End Try
    End Sub

End Class
End Namespace
