' Edits six numeric parameters and one mode selection on a wizard page, and draws a
' piecewise-linear graph of them with time on the X axis and frequency on the Y axis. On Load, the
' page registers itself with the data access and fills every control from its parameter table.
' Only after that does it draw the graph and compute validity. Each numeric ValueChanged handler
' writes its value back with SetValue, redraws and revalidates, while ParamChanged refreshes
' controls from outside changes. mbInitialized gates the handlers, ParamChanged and the graph
' until InitAccDec has finished filling all controls.
Imports NationalInstruments
Imports NationalInstruments.UI

Namespace Wizard.Forms
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class AccelDecelTime
    Inherits BaseEditControl

#Region " Fields "

    ''' <summary>
    ''' Stays False while InitAccDec fills the controls, so ValueChanged events raised by that
    ''' filling neither write values back nor draw the graph with half-filled inputs; it is set True
    ''' once at the end of InitAccDec.
    ''' </summary>
    Private mbInitialized As Boolean = False

#End Region

#Region " Constructors "

    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
#End Region

#Region " EditControl members "

#Region " IsValidated "
    ''' <summary>
    ''' The getter ignores the stored base value and re-runs CheckParam on every read; the setter
    ''' only stores into the base class, which is how UpdateValidity publishes the result.
    ''' </summary>
    Public Overloads Overrides Property IsValidated() As Boolean
        Get
            Return CheckParam()
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property
#End Region

#End Region

#Region " Events "
    Private Sub AccelDecelTime_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Registration comes first, then InitAccDec, and only then the graph and validity, because
        ' ShowAccDecGraph returns early until InitAccDec has set mbInitialized.
        moDataAccess.EditControl = Me

        InitAccDec()
        ShowAccDecGraph()
        UpdateValidity()
    End Sub

#Region " Numeric text box event "
    Private Sub pcmdAccdecA094_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmdAccdecA094.SelectedIndexChanged
        ' Selected value 1 is the only mode whose graph uses A095 and A096, so their inputs are
        ' enabled only then. The redraw below is a no-op while InitAccDec is still filling the
        ' combo, because mbInitialized is False.
        If pcmdAccdecA094.SelectedValue = 1 Then
            nudAccdecA095.Enabled = True
            nudAccdecA096.Enabled = True
        Else
            nudAccdecA095.Enabled = False
            nudAccdecA096.Enabled = False
        End If
        ShowAccDecGraph()
    End Sub

    ''' <summary>
    ''' The mode choice is not written back here; A094 reaches SetValue only through UpdateParam.
    ''' </summary>
    Private Sub pcmdAccdecA094_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles pcmdAccdecA094.Validated
        UpdateValidity()
    End Sub

    Private Sub nudAccdecF002_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudAccdecF002.ValueChanged
        ' Static, so one flag per handler persists across calls: if anything inside this handler
        ' raises ValueChanged on the same control again, the nested call returns at once. The
        ' Finally clears the flag even when SetValue or drawing throws, so later edits are not
        ' blocked.
        Static bExecuting As Boolean = False

        If bExecuting Then
            Return
        End If

        If Not mbInitialized Then
            Return
        End If

        Try
            bExecuting = True

            ' The edited value is written immediately, so other pages see it before UpdateParam
            ' runs; the graph then reads the control values directly.
            SetValue("F002", CDbl(nudAccdecF002.Value))
            ShowAccDecGraph()
            UpdateValidity()

        Finally
            bExecuting = False
        End Try
    End Sub

    ''' <summary>
    ''' Same guard-write-redraw-revalidate sequence as the F002 handler, for F003.
    ''' </summary>
    Private Sub nudAccdecF003_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudAccdecF003.ValueChanged
        Static bExecuting As Boolean = False

        If bExecuting Then
            Return
        End If

        If Not mbInitialized Then
            Return
        End If

        Try
            bExecuting = True

            SetValue("F003", CDbl(nudAccdecF003.Value))
            ShowAccDecGraph()
            UpdateValidity()

        Finally
            bExecuting = False
        End Try
    End Sub

    ''' <summary>
    ''' Same sequence for A092, which only affects the graph's time span and points in modes 1 and
    ''' 2.
    ''' </summary>
    Private Sub nudAccdecA092_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudAccdecA092.ValueChanged
        Static bExecuting As Boolean = False

        If bExecuting Then
            Return
        End If

        If Not mbInitialized Then
            Return
        End If

        Try
            bExecuting = True

            SetValue("A092", CDbl(nudAccdecA092.Value))
            ShowAccDecGraph()
            UpdateValidity()

        Finally
            bExecuting = False
        End Try
    End Sub

    Private Sub nudAccdecA093_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudAccdecA093.ValueChanged
        Static bExecuting As Boolean = False

        If bExecuting Then
            Return
        End If

        If Not mbInitialized Then
            Return
        End If

        Try
            bExecuting = True

            SetValue("A093", CDbl(nudAccdecA093.Value))
            ShowAccDecGraph()
            UpdateValidity()

        Finally
            bExecuting = False
        End Try
    End Sub

    Private Sub nudAccdecA095_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudAccdecA095.ValueChanged
        Static bExecuting As Boolean = False

        If bExecuting Then
            Return
        End If

        If Not mbInitialized Then
            Return
        End If

        Try
            bExecuting = True

            ' A095 and A096 can still change while disabled by the mode combo, and are then
            ' written even though the current mode does not draw them.
            SetValue("A095", CDbl(nudAccdecA095.Value))
            ShowAccDecGraph()
            UpdateValidity()

        Finally
            bExecuting = False
        End Try
    End Sub

    Private Sub nudAccdecA096_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudAccdecA096.ValueChanged
        Static bExecuting As Boolean = False

        If bExecuting Then
            Return
        End If

        If Not mbInitialized Then
            Return
        End If

        Try
            bExecuting = True

            SetValue("A096", CDbl(nudAccdecA096.Value))
            ShowAccDecGraph()
            UpdateValidity()

        Finally
            bExecuting = False
        End Try
    End Sub

    ''' <summary>
    ''' A ValidChanged event only recomputes page validity; no value is written and the graph is not
    ''' redrawn.
    ''' </summary>
    Private Sub nudAccdecF002_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudAccdecF002.ValidChanged
        UpdateValidity()
    End Sub

    Private Sub nudAccdecF003_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudAccdecF003.ValidChanged
        UpdateValidity()
    End Sub

    Private Sub nudAccdecA092_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudAccdecA092.ValidChanged
        UpdateValidity()
    End Sub

    Private Sub nudAccdecA093_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudAccdecA093.ValidChanged
        UpdateValidity()
    End Sub

    Private Sub nudAccdecA095_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudAccdecA095.ValidChanged
        UpdateValidity()
    End Sub

    Private Sub nudAccdecA096_ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs) Handles nudAccdecA096.ValidChanged
        UpdateValidity()
    End Sub

#End Region

#End Region

#Region " Base class member's overrides "

#Region " UpdateParam "
    ''' <summary>
    ''' Writes all seven values in one pass, including A094, which no change handler writes. It
    ''' always returns True, even when CheckParam would fail.
    ''' </summary>
    Public Overrides Function UpdateParam() As Boolean
        '変更値の反映                 
        SetValue("F002", CDbl(nudAccdecF002.Value))
        SetValue("F003", CDbl(nudAccdecF003.Value))
        SetValue("A092", CDbl(nudAccdecA092.Value))
        SetValue("A093", CDbl(nudAccdecA093.Value))
        SetValue("A095", CDbl(nudAccdecA095.Value))
        SetValue("A096", CDbl(nudAccdecA096.Value))
        SetValue("A094", pcmdAccdecA094.SelectedValue)

        Return True
    End Function
#End Region

#Region " ParamChanged "
    ''' <summary>
    ''' For each key named in the event, the matching control is refreshed with bInitialize False,
    ''' so its label is left alone and EnumValueKind.None is passed. Keys not shown on this page,
    ''' such as A004, are ignored here.
    ''' </summary>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        '初期化完了していない場合、無視する.
        If Not mbInitialized Then
            Return
        End If

        If e.Contains("F002") Then
            ShowF002(False)
        End If
        If e.Contains("F003") Then
            ShowF003(False)
        End If
        If e.Contains("A092") Then
            ShowA092(False)
        End If
        If e.Contains("A093") Then
            ShowA093(False)
        End If
        If e.Contains("A094") Then
            ShowA094(False)
        End If
        If e.Contains("A095") Then
            ShowA095(False)
        End If
        If e.Contains("A096") Then
            ShowA096(False)
        End If
        UpdateValidity()
    End Sub
#End Region

#End Region

#Region " Function "

#Region " Initialize "
    ''' <summary>
    ''' The combo is hidden and mbInitialized cleared while every control is filled with bInitialize
    ''' True; the flag is set only after the last control, so no handler acts on a partly filled
    ''' page.
    ''' </summary>
    Private Sub InitAccDec()
        pcmdAccdecA094.Visible = False
        mbInitialized = False
        ShowF002()
        ShowF003()

        ShowA092()
        ShowA093()
        ShowA094()

        ShowA095()
        ShowA096()
        mbInitialized = True
        pcmdAccdecA094.Visible = True
    End Sub
#End Region

#Region " ShowF002 "

    ''' <summary>
    ''' With bInitialize True, as during InitAccDec, the label is set from the table's Identifier
    ''' and UserValue is passed. With False, as from ParamChanged, only the control is refreshed and
    ''' None is passed. ShowF003, A092, A093, A095 and A096 follow the same pattern.
    ''' </summary>
    Private Sub ShowF002(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfoTbl As INVInfoClass.ParamInfoTbl
        Dim oEnumValueKind As EnumValueKind
        oParamInfoTbl = GetParam("F002")

        oEnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblAccdecF002Name.Text = oParamInfoTbl.Identifier
            oEnumValueKind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudAccdecF002, oParamInfoTbl, oEnumValueKind, True)

    End Sub
#End Region

#Region " ShowF003 "

    Private Sub ShowF003(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfoTbl As INVInfoClass.ParamInfoTbl
        Dim oEnumValueKind As EnumValueKind
        oParamInfoTbl = GetParam("F003")

        oEnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblAccdecF003Name.Text = oParamInfoTbl.Identifier
            oEnumValueKind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudAccdecF003, oParamInfoTbl, oEnumValueKind, True)

    End Sub
#End Region

#Region " ShowA092 "

    Private Sub ShowA092(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfoTbl As INVInfoClass.ParamInfoTbl
        Dim oEnumValueKind As EnumValueKind
        oParamInfoTbl = GetParam("A092")

        oEnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblAccdecA092Name.Text = oParamInfoTbl.Identifier
            oEnumValueKind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudAccdecA092, oParamInfoTbl, oEnumValueKind, True)
    End Sub
#End Region

#Region " ShowA093 "

    Private Sub ShowA093(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfoTbl As INVInfoClass.ParamInfoTbl
        Dim oEnumValueKind As EnumValueKind
        oParamInfoTbl = GetParam("A093")

        oEnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblAccdecA093Name.Text = oParamInfoTbl.Identifier
            oEnumValueKind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudAccdecA093, oParamInfoTbl, oEnumValueKind, True)
    End Sub
#End Region

#Region " ShowA094 "

    Private Sub ShowA094(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfoTbl As INVInfoClass.ParamInfoTbl
        Dim oEnumValueKind As EnumValueKind
        oParamInfoTbl = GetParam("A094")

        oEnumValueKind = EnumValueKind.None

        If bInitialize Then
            ' Unlike the numeric fields, the label comes from GetNameLabel and the combo fills
            ' itself through its own SetParam.
            lblAccdecA094Name.Text = oParamInfoTbl.GetNameLabel()
            oEnumValueKind = EnumValueKind.UserValue
        End If

        pcmdAccdecA094.SetParam(oParamInfoTbl, oEnumValueKind, Nothing)

    End Sub
#End Region

#Region " ShowA095 "

    Private Sub ShowA095(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfoTbl As INVInfoClass.ParamInfoTbl
        Dim oEnumValueKind As EnumValueKind
        oParamInfoTbl = GetParam("A095")

        oEnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblAccdecA095Name.Text = oParamInfoTbl.Identifier
            oEnumValueKind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudAccdecA095, oParamInfoTbl, oEnumValueKind, True)
    End Sub
#End Region

#Region " ShowA096 "

    Private Sub ShowA096(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfoTbl As INVInfoClass.ParamInfoTbl
        Dim oEnumValueKind As EnumValueKind
        oParamInfoTbl = GetParam("A096")

        oEnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblAccdecA096Name.Text = oParamInfoTbl.Identifier
            oEnumValueKind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudAccdecA096, oParamInfoTbl, oEnumValueKind, True)
    End Sub
#End Region

#Region " CheckParam "

    ''' <summary>
    ''' Checks the controls in screen order and stops at the first invalid one, focusing it only
    ''' when bFocus is True. Every caller here uses the default False. The disabled A095 and A096
    ''' inputs are still checked.
    ''' </summary>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean

        If Not nudAccdecF002.IsValidated Then
            If bFocus Then nudAccdecF002.Focus()
            Return False
        End If

        If Not nudAccdecF003.IsValidated Then
            If bFocus Then nudAccdecF003.Focus()
            Return False
        End If

        If Not nudAccdecA092.IsValidated Then
            If bFocus Then nudAccdecA092.Focus()
            Return False
        End If

        If Not nudAccdecA093.IsValidated Then
            If bFocus Then nudAccdecA093.Focus()
            Return False
        End If

        If Not pcmdAccdecA094.IsValidated Then
            If bFocus Then pcmdAccdecA094.Focus()
            Return False
        End If

        If Not nudAccdecA095.IsValidated Then
            If bFocus Then nudAccdecA095.Focus()
            Return False
        End If

        If Not nudAccdecA096.IsValidated Then
            If bFocus Then nudAccdecA096.Focus()
            Return False
        End If

        Return True

    End Function
#End Region

#Region "UpdateValidity"
    Private Sub UpdateValidity()
        ' Reading IsValidated runs CheckParam, and assigning it stores the result in the base
        ' class.
        IsValidated = CheckParam()
    End Sub
#End Region

#Region " GraphView "

    Private Sub ShowAccDecGraph()
        'init or invalidated, not run
        If Not mbInitialized Then
            Return
        End If

        ' Old points are cleared first; otherwise each redraw would append to the previous curve.
        nigAccDecGraph.ClearData()

        Dim A004 As Object
        Dim F002 As Object
        Dim F003 As Object
        Dim A092 As Object
        Dim A093 As Object
        Dim A094_MODE As Integer
        Dim A095 As Object
        Dim A096 As Object

        Dim MaxTime As Integer
        Dim MaxFrequency As Integer
        Dim Scale As Double
        Dim tmpPointA As Double
        Dim MinFrequency As Double

        Dim Point As New ComplexDouble


        Dim Remainder As Object

        Dim oParamInfoTbl As INVInfoClass.ParamInfoTbl

        oParamInfoTbl = GetParam("A004")
        ' A004 comes from the stored parameter table rather than a control on this page, so only
        ' the other six values reflect unsaved edits.
        A004 = oParamInfoTbl.UserValue
        F002 = nudAccdecF002.Value
        F003 = nudAccdecF003.Value
        A092 = nudAccdecA092.Value
        A093 = nudAccdecA093.Value
        A094_MODE = pcmdAccdecA094.SelectedValue
        A095 = nudAccdecA095.Value
        A096 = nudAccdecA096.Value

        ' MaxFrequency
        MaxFrequency = 0


        ' Max Time, auto-scale
        MaxTime = 0
        Scale = 0
        ' Modes 0 and 1 span F002+F003, and other modes add A092+A093, rounded up. For example,
        ' with F002=10.5 and F003=10, MaxTime is 21, Scale is Floor(21/10)=2, and the X axis
        ' becomes 0..23 with a grid every 2.
        If A094_MODE = 0 Or A094_MODE = 1 Then
            MaxTime = Math.Ceiling(F002 + F003)
        Else
            MaxTime = Math.Ceiling(F002 + F003 + A092 + A093)
        End If
        ' A zero total falls back to the parameters' default values. If those also sum to zero,
        ' Scale becomes 1 and the axis is 0..1.
        If MaxTime = 0 Then
            If A094_MODE = 0 Or A094_MODE = 1 Then
                MaxTime = GetParam("F002").DefaultValue + _
                                      GetParam("F003").DefaultValue
            Else
                MaxTime = GetParam("F002").DefaultValue + _
                                      GetParam("F003").DefaultValue + _
                                      GetParam("A092").DefaultValue + _
                                      GetParam("A093").DefaultValue
            End If
        End If
        ' auto-scale
        Scale = Math.Floor(MaxTime / 10)
        If Scale = 0 Then
            Scale = 1
        End If
        MaxTime = MaxTime + Scale

        ' set range & grid
        nigAccDecXAxis.Range = New Range(0, MaxTime)
        nigAccDecXAxis.MajorDivisions.Interval = Scale

        ' A004 & G003 to maxFrequency 
        MaxFrequency = CInt(A004)
        If MaxFrequency = 0 Then
            MaxFrequency = GetParam("A004").DefaultValue
        End If

        ' auto-scale
        Scale = 10.0#
        ' Grid step by A004: above 400 it is 100, above 240 it is 40, above 100 it is 20, and
        ' otherwise 10. Mode 2 doubles the step when A004 exceeds 100, because its Y axis also
        ' covers negative values.
        If A004 > 400 Then
            Scale = 100.0#
        ElseIf A004 > 240 Then
            Scale = 40.0#
        ElseIf A004 > 100 Then
            Scale = 20.0#
        End If
        If (A004 > 100) And A094_MODE = 2 Then
            Scale = Scale * 2
        End If

        ' Adjust Range
        If A004 >= MaxFrequency Then
            ' Rounds A004 down to a multiple of Scale and adds one step. With A004=60 and Scale 10
            ' the top is 70. With A004=250 and Scale 40 the remainder is 10, so the top is 280; in
            ' mode 2, Scale 80 gives 250-10+80=320.
            Remainder = A004 Mod Scale

            ' set range & grid
            MaxFrequency = A004 - Remainder + Scale
        Else
            Remainder = A004 Mod Scale

            ' set range & grid
            MaxFrequency = A004 - Remainder + Scale
        End If

        nigAccDecYAxis.Range = New Range(0, MaxFrequency)
        nigAccDecYAxis.MajorDivisions.Interval = Scale

        ' The axes are rescaled even when a field is invalid, but points are plotted only when
        ' every control passes CheckParam.
        If Not IsValidated Then
            Return
        End If

        ' Every curve starts at the origin; a mode other than 0, 1 or 2 draws only this point.
        Point.Real = 0
        Point.Imaginary = 0
        nigAccDecPlot.PlotComplexAppend(Point)

        If A094_MODE = 0 Then
            ' A094 = 0, A004 -> F002 -> F003

            ' (F002,A004)
            Point.Real = F002
            Point.Imaginary = A004
            nigAccDecPlot.PlotComplexAppend(Point)
            ' (F002+F003,A004)
            Point.Real += F003
            Point.Imaginary = 0
            nigAccDecPlot.PlotComplexAppend(Point)

        ElseIf A094_MODE = 1 Then
            ' A094 = 1, A004 -> A095 -> A096 -> F002 -> F003

            ' (A095,A004)
            If A095 > A004 Then
                A095 = A004
            End If
            If A096 > A004 Then
                A096 = A004
            End If
            ' A095,A096-Time auto-scale
            tmpPointA = 0.0#
            ' The slope is A004/F002, and a zero slope becomes 1. With A004=60, F002=10 and
            ' A095=30 the slope is 6, so the first bend is at (5,30).
            tmpPointA = A004 / F002
            If tmpPointA = 0 Then
                tmpPointA = 1
            End If
            Point.Real = A095 / tmpPointA
            If MaxFrequency < A095 Then
                Point.Imaginary = MaxFrequency
            Else
                Point.Imaginary = A095
            End If
            nigAccDecPlot.PlotComplexAppend(Point)

            ' (A092,A004)
            If A092 < F002 Then
                tmpPointA = A004 / A092
                If tmpPointA = 0 Then
                    tmpPointA = 1
                End If
                Point.Real += (A004 - A095) / tmpPointA
            Else
                Point.Real = F002
            End If
            Point.Imaginary = A004
            nigAccDecPlot.PlotComplexAppend(Point)

            ' (A093,A004)
            If A093 < F003 Then
                tmpPointA = A004 / A093
                If tmpPointA = 0 Then
                    tmpPointA = 1
                End If
                Point.Real += (A004 - A096) / tmpPointA
                If MaxFrequency < A096 Then
                    Point.Imaginary = MaxFrequency
                Else
                    Point.Imaginary = A096
                End If
                nigAccDecPlot.PlotComplexAppend(Point)

                tmpPointA = A004 / F003
                If tmpPointA = 0 Then
                    tmpPointA = 1
                End If
                Point.Real += A096 / tmpPointA
                Point.Imaginary = 0
                nigAccDecPlot.PlotComplexAppend(Point)

            Else
                ' (A093+F002+F003,A004)
                Point.Real += F003
                Point.Imaginary = 0
                nigAccDecPlot.PlotComplexAppend(Point)
            End If

        ElseIf A094_MODE = 2 Then
            ' A094 = 2, -1 * A004 -> A004 -> F002 -> A092 -> F003

            ' Min Frequency
            MinFrequency = -MaxFrequency

            ' set range & grid
            nigAccDecYAxis.Range = New Range(MinFrequency, MaxFrequency)

            ' (F002,A004)
            Point.Real = F002
            Point.Imaginary = A004
            nigAccDecPlot.PlotComplexAppend(Point)
            ' (F002+A093,A004)
            Point.Real += A093
            Point.Imaginary = 0
            nigAccDecPlot.PlotComplexAppend(Point)
            ' (F002+A093+A092,-1 * A004)
            Point.Real += A092
            Point.Imaginary = 0 - A004
            nigAccDecPlot.PlotComplexAppend(Point)
            ' (F002+A093+A092+F003,-1 * A004)
            Point.Real += F003
            Point.Imaginary = 0
            nigAccDecPlot.PlotComplexAppend(Point)
        End If ' If A094_MODE = 0 Then
    End Sub
#End Region

#End Region

End Class
End Namespace
