' Edits three parameters, A061, A062 and A078, through up-down controls and graphs them against a
' fixed sample ramp. ShowParam runs from Load. It fills the controls, records validity, sets
' mbInitialized and draws the graph. Until that flag is set, ParamChanged, ShowGraph and the
' ValueChanged handlers do nothing. A user edit writes the value back with SetValue, then redraws
' and re-checks validity; an outside change reported through ParamChanged refreshes only the named
' controls.
Option Strict On
Option Explicit On

Namespace Wizard.Forms.PID

    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Class FunctionTab1
        Inherits BaseEditControl

        ''' <summary>Ç±ÇÃÉRÉìÉgÉçÅ[Éãàïçêóp</summary>
        Public Overrides Property IsValidated() As Boolean
            Get
                ' The getter ignores the stored base value and recomputes from the controls on
                ' every read; the setter only feeds the base class.
                Return CheckParam()
            End Get
            Set(ByVal value As Boolean)
                MyBase.IsValidated = value
            End Set
        End Property

        Public Sub New(ByVal oDataAccess As DataAccess)
            MyBase.New(oDataAccess)

            InitializeComponent()

            ' Captions are looked up in the resources named after the runtime type.
            Dim oRm As New System.Resources.ResourceManager(Me.GetType())
            Me.nigLegendSample.Text = oRm.GetString("SampleLineCaption")
            Me.nigLegendRange.Text = oRm.GetString("RangeLineCaption")
        End Sub

        Public Overrides Sub ShowParam()
            ' Passing True also sets the name labels; this runs before mbInitialized is set, so
            ' ValueChanged events raised while filling the controls are not written back.
            Me.ShowA061(True)
            Me.ShowA062(True)
            Me.ShowA078(True)

            Me.UpdateValidity()
            ' ShowGraph returns early unless this flag is set, so it must be set before the call
            ' below.
            Me.mbInitialized = True

            Me.ShowGraph()
        End Sub

        Public Overrides Function UpdateParam() As Boolean
            ' Unlike the IsValidated getter, this moves focus to the first invalid control.
            Return Me.CheckParam(True)
        End Function

        Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
            ' Notifications before ShowParam are dropped, since ShowParam reads all three values
            ' anyway.
            If Not Me.mbInitialized Then Exit Sub

            ' Only parameters named in the event are refreshed, with bInitialize False so name
            ' labels are left as set at load.
            If e.Contains("A061") Then
                Me.ShowA061(False)
            End If
            If e.Contains("A062") Then
                Me.ShowA062(False)
            End If
            If e.Contains("A078") Then
                Me.ShowA078(False)
            End If

            Me.UpdateValidity()
            Me.ShowGraph()
        End Sub

        ''' <summary>
        ''' On initialize it sets the name label and passes the user value kind; otherwise it passes
        ''' EnumValueKind.None. The unit and range label is rebuilt each time.
        ''' </summary>
        Private Sub ShowA061(Optional ByVal bInitialize As Boolean = True)
            Dim pt As INVInfoClass.ParamInfoTbl = Me.GetParam("A061")
            Dim eValueKind As EnumValueKind = EnumValueKind.None
            If bInitialize Then
                Me.lblA061Name.Text = pt.GetNameLabel()
                eValueKind = EnumValueKind.UserValue
            End If
            Manager.SetUpDownControl(Me.nudA061, pt, eValueKind, True)
            Me.lblA061Unit.Text = pt.GetUnitRangeString(1, , True)
        End Sub

        Private Sub ShowA062(Optional ByVal bInitialize As Boolean = True)
            Dim pt As INVInfoClass.ParamInfoTbl = Me.GetParam("A062")
            Dim eValueKind As EnumValueKind = EnumValueKind.None
            If bInitialize Then
                Me.lblA062Name.Text = pt.GetNameLabel()
                eValueKind = EnumValueKind.UserValue
            End If
            Manager.SetUpDownControl(Me.nudA062, pt, eValueKind, True)
            Me.lblA062Unit.Text = pt.GetUnitRangeString(1, , True)
        End Sub

        Private Sub ShowA078(Optional ByVal bInitialize As Boolean = True)
            Dim pt As INVInfoClass.ParamInfoTbl = Me.GetParam("A078")
            Dim eValueKind As EnumValueKind = EnumValueKind.None
            If bInitialize Then
                Me.lblA078Name.Text = pt.GetNameLabel()
                eValueKind = EnumValueKind.UserValue
            End If
            Manager.SetUpDownControl(Me.nudA078, pt, eValueKind, True)
            Me.lblA078Unit.Text = pt.GetUnitRangeString(1, , True)
        End Sub

        ''' <summary>
        ''' Checks A061, A062, then A078 and stops at the first failure, so with bFocus only that
        ''' first invalid control gets focus.
        ''' </summary>
        Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
            If Not Me.nudA061.IsValidated Then
                If bFocus Then
                    Me.nudA061.Focus()
                End If
                Return False
            End If
            If Not Me.nudA062.IsValidated Then
                If bFocus Then
                    Me.nudA062.Focus()
                End If
                Return False
            End If
            If Not Me.nudA078.IsValidated Then
                If bFocus Then
                    Me.nudA078.Focus()
                End If
                Return False
            End If
            Return True
        End Function

        Private Sub UpdateValidity()
            Me.IsValidated = CheckParam()
        End Sub

        Private Sub ShowGraph()
            If Not Me.mbInitialized Then
                Return
            End If

            ' dFH is the base for the percentages below; a zero user value falls back to the
            ' parameter's default.
            Dim dFH As Double = Me.GetParam("A004").UserValue
            If dFH = 0 Then
                dFH = Me.GetParam("A004").DefaultValue
            End If

            Dim YAXIS_MAX As Integer = 100 ' %
            Me.nigYAxis.Range = New NationalInstruments.UI.Range(0, YAXIS_MAX)
            Me.nigYAxis.MajorDivisions.Interval = 10

            Const XAXIS_MAX As Double = 60
            ' dXVMax is 100 * 1.2 / 30 = 4, the slope of the sample ramp (100 over x 0 to 25), so
            ' x = (y ± dH) / 4 puts a point on that ramp shifted by dH.
            Dim dXVMax As Double = YAXIS_MAX * 1.2 / (XAXIS_MAX * 0.5)
            Dim dH As Double = Me.nudA078.Value

            ' sample plot
            Dim cd As New NationalInstruments.ComplexDouble()
            ' When invalid, the method returns here and the earlier range plots stay on screen.
            If Not Me.IsValidated Then
                Return
            ElseIf Not Me.mbSamplePlotted Then
                Me.nigPlotSample.ClearData()
                cd.Real = 0
                cd.Imaginary = 0
                Me.nigPlotSample.PlotComplexAppend(cd)
                cd.Real = XAXIS_MAX * 25 / 60
                cd.Imaginary = YAXIS_MAX
                Me.nigPlotSample.PlotComplexAppend(cd)
                cd.Real = XAXIS_MAX * 35 / 60
                cd.Imaginary = YAXIS_MAX
                Me.nigPlotSample.PlotComplexAppend(cd)
                cd.Real = XAXIS_MAX
                cd.Imaginary = 0
                Me.nigPlotSample.PlotComplexAppend(cd)

                Me.mbSamplePlotted = True
            End If

            ' range plot
            Dim nLimH As Integer = CInt(Me.nudA061.Value / dFH * 100)
            ' Both limits are percentages of dFH rounded by CInt; A061 = 50 with dFH = 60 gives
            ' 83.33, stored as 83.
            Dim nLimL As Integer = CInt(Me.nudA062.Value / dFH * 100)
            Me.nigPlotLower.ClearData()

            cd.Real = 0
            cd.Imaginary = nLimL
            Me.nigPlotLower.PlotComplexAppend(cd)

            ' The lower curve follows y = 4x - dH and its mirror y = 4(60 - x) - dH. With nLimL
            ' 20, nLimH 80 and dH 4 it runs (0,20), (6,20), (21,80), (39,80), (54,20), (100,20).
            ' If nLimL + dH reaches 120, only the flat line at nLimL is drawn.
            If nLimL + dH < YAXIS_MAX * 1.2 Then
                cd.Real = (nLimL + dH) / dXVMax
                cd.Imaginary = nLimL
                Me.nigPlotLower.PlotComplexAppend(cd)
                If nLimH + dH < YAXIS_MAX * 1.2 Then
                    cd.Real = (nLimH + dH) / dXVMax
                    cd.Imaginary = nLimH
                    Me.nigPlotLower.PlotComplexAppend(cd)
                    cd.Real = XAXIS_MAX - (nLimH + dH) / dXVMax
                    cd.Imaginary = nLimH
                    Me.nigPlotLower.PlotComplexAppend(cd)
                Else
                    ' When nLimH + dH reaches 120, the rising and falling lines meet below nLimH
                    ' at x = 30, y = 4 * 30 - dH = 120 - dH, so a single apex replaces the flat
                    ' top.
                    cd.Real = XAXIS_MAX * 0.5
                    cd.Imaginary = YAXIS_MAX * 1.2 - dH
                    Me.nigPlotLower.PlotComplexAppend(cd)
                End If
                cd.Real = XAXIS_MAX - (nLimL + dH) / dXVMax
                cd.Imaginary = nLimL
                Me.nigPlotLower.PlotComplexAppend(cd)
            End If
            ' The curve ends at x = 100, past the ramp's 60 span, still at nLimL.
            cd.Real = 100
            cd.Imaginary = nLimL
            Me.nigPlotLower.PlotComplexAppend(cd)

            ' with H range
            Me.nigPlotUpper.ClearData()
            ' The upper curve is the same shape on y = 4x + dH, with no test against 120; the
            ' example above gives (0,20), (4,20), (19,80), (41,80), (56,20), (100,20).
            cd.Real = 0
            cd.Imaginary = nLimL
            Me.nigPlotUpper.PlotComplexAppend(cd)
            cd.Real = (nLimL - dH) / dXVMax
            cd.Imaginary = nLimL
            Me.nigPlotUpper.PlotComplexAppend(cd)
            cd.Real = (nLimH - dH) / dXVMax
            cd.Imaginary = nLimH
            Me.nigPlotUpper.PlotComplexAppend(cd)
            cd.Real = XAXIS_MAX - (nLimH - dH) / dXVMax
            cd.Imaginary = nLimH
            Me.nigPlotUpper.PlotComplexAppend(cd)
            cd.Real = XAXIS_MAX - (nLimL - dH) / dXVMax
            cd.Imaginary = nLimL
            Me.nigPlotUpper.PlotComplexAppend(cd)
            cd.Real = 100
            cd.Imaginary = nLimL
            Me.nigPlotUpper.PlotComplexAppend(cd)
        End Sub

#Region "ÉvÉçÉpÉeÉBÅ["

#End Region

#Region "ÉuÉâÉEÉUÇ©ÇÁÇÃÉCÉxÉìÉg"

        ''' <summary>
        ''' Load is where the controls are first filled and mbInitialized is set.
        ''' </summary>
        Private Sub Control_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.ShowParam()
        End Sub

#End Region

#Region "ÉRÉìÉgÉçÅ[ÉãÇÃÉCÉxÉìÉg"

        Private Sub nudA061_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudA061.ValueChanged
            ' The Static flag persists across calls, so a nested ValueChanged for this control,
            ' raised during SetValue or the redraw, returns at once; Finally clears it even if an
            ' exception escapes.
            Static sbUnderChange As Boolean = False
            If sbUnderChange Then Exit Sub

            If Not Me.mbInitialized Then Exit Sub
            Try
                sbUnderChange = True
                Me.SetValue("A061", CDbl(Me.nudA061.Value))
                ' ShowGraph reads IsValidated through the recomputing getter, so redrawing before
                ' UpdateValidity still sees current validity.
                Me.ShowGraph()
                Me.UpdateValidity()
            Finally
                sbUnderChange = False
            End Try
        End Sub

        ''' <summary>
        ''' Same guard and write-back as nudA061_ValueChanged, for A062.
        ''' </summary>
        Private Sub nudA062_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudA062.ValueChanged
            Static sbUnderChange As Boolean = False
            If sbUnderChange Then Exit Sub

            If Not Me.mbInitialized Then Exit Sub
            Try
                sbUnderChange = True
                Me.SetValue("A062", CDbl(Me.nudA062.Value))
                Me.ShowGraph()
                Me.UpdateValidity()
            Finally
                sbUnderChange = False
            End Try
        End Sub

        ''' <summary>
        ''' Same guard and write-back, for A078; dH is read from this control, so a change shifts
        ''' both range curves.
        ''' </summary>
        Private Sub nudA078_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudA078.ValueChanged
            Static sbUnderChange As Boolean = False
            If sbUnderChange Then Exit Sub

            If Not Me.mbInitialized Then Exit Sub
            Try
                sbUnderChange = True
                Me.SetValue("A078", CDbl(Me.nudA078.Value))
                Me.ShowGraph()
                Me.UpdateValidity()
            Finally
                sbUnderChange = False
            End Try
        End Sub

#End Region

#Region "Ç‹ÇƒÇ¢ÇÂÇ§ÇµÅ[Ç‘"

        ''' <summary>
        ''' Set only by ShowParam; gates ParamChanged, ShowGraph and the three ValueChanged
        ''' handlers.
        ''' </summary>
        Private mbInitialized As Boolean = False
        ''' <summary>
        ''' Never cleared in this class, so the sample trapezoid is drawn once per instance.
        ''' </summary>
        Private mbSamplePlotted As Boolean = False

#End Region

    End Class

End Namespace
