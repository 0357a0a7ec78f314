' A wizard tab that edits parameters A161 to A165 through four numeric up-down controls and one
' combo box, and draws a line graph from their values. ShowParam loads every control from
' GetParam, works out validity, sets mbInitialized and then draws the graph. Until that happens,
' ParamChanged, ShowGraph and the change handlers all return at once. After it, each user edit is
' written back with SetValue, then the graph is redrawn and validity is recomputed. Outside
' changes that arrive through ParamChanged refresh only the named controls. The graph plots A161
' and A162 as percentages of A004.
Imports NationalInstruments
Imports NationalInstruments.UI

Namespace Wizard.Forms.PID
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class InputTab4
    Inherits BaseEditControl
    ''' <summary>
    ''' Gates ParamChanged, ShowGraph and every change handler, so that loading the controls in
    ''' ShowParam does not write values back or draw a half-filled graph.
    ''' </summary>
    Private mbInitialized As Boolean = False

#Region "Constructor"

    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)
        'Initialize 処理
        Me.InitializeComponent()
    End Sub

#End Region

#Region "Override methods"

    ''' <summary>
    ''' The getter ignores any stored flag and re-checks the controls on every read. The setter only
    ''' passes the value to the base class, which is where UpdateValidity publishes the result.
    ''' </summary>
    Public Overrides Property IsValidated() As Boolean
        Get
            Return CheckParam()
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property

    Public Overrides Sub ShowParam()
        ' A161 sets a provisional Y axis here, but ShowGraph replaces that range and interval once
        ' the graph is drawn.
        ShowA163()
        ShowA164()
        ShowA161()
        ShowA162()
        ShowA165()

        UpdateValidity()
        ' Must be set before ShowGraph, because ShowGraph exits while this flag is False.
        mbInitialized = True

        ShowGraph()
    End Sub

    Public Overrides Function UpdateParam() As Boolean
        ' Unlike the IsValidated getter, this moves focus to the first invalid control so the user
        ' can see which value blocks the update.
        Return CheckParam(True)
    End Function

    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        ' Changes that arrive before ShowParam are ignored. Later changes refresh the controls and
        ' redraw the graph.
        If mbInitialized = False Then
            Exit Sub
        End If

        ' Passing False makes SetUpDownControl receive EnumValueKind.None instead of UserValue
        ' when the control is only refreshed.
        If e.Contains("A163") Then ShowA163(False)
        If e.Contains("A164") Then ShowA164(False)
        If e.Contains("A161") Then ShowA161(False)
        If e.Contains("A162") Then ShowA162(False)
        If e.Contains("A165") Then ShowA165(False)

        UpdateValidity()
        ShowGraph()
    End Sub

#End Region

#Region "Parameter Control"

    Private Sub ShowA163(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfo As INVInfoClass.ParamInfoTbl

        oParamInfo = GetParam("A163")

#If TRACE_DEBUG Then
        Debug.WriteLine("ShowA163 initialized: " & bInitialize.ToString())
        Debug.WriteLine(oParamInfo.ToString)
#End If

        Dim kind As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            kind = EnumValueKind.UserValue
        End If

        ' True is passed here for every up-down control on this tab.
        Manager.SetUpDownControl(nudA163, oParamInfo, kind, True)

    End Sub

    Private Sub ShowA164(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfo As INVInfoClass.ParamInfoTbl

        oParamInfo = GetParam("A164")

#If TRACE_DEBUG Then
        Debug.WriteLine("ShowA164 initialized: " & bInitialize.ToString())
        Debug.WriteLine(oParamInfo.ToString)
#End If

        Dim kind As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            kind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudA164, oParamInfo, kind, True)

    End Sub

    Private Sub ShowA161(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfo As INVInfoClass.ParamInfoTbl

        oParamInfo = GetParam("A161")

        Debug.WriteLine("ShowA161 initialized: " & bInitialize.ToString())


#If TRACE_DEBUG Then
        Debug.WriteLine("ShowA161 initialized: " & bInitialize.ToString())
        Debug.WriteLine(oParamInfo.ToString)
#End If

        Dim kind As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            kind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudA161, oParamInfo, kind, True)
        ' Builds the Y range label with 2 as the first argument; the lblYRange text is refreshed
        ' whenever A161 is shown.
        lblYRange.Text = oParamInfo.GetUnitRangeString(2, Nothing, True)

        nigYAxis.Range = New Range(oParamInfo.MinValue, oParamInfo.MaxValue)

        ' For example, a MaxValue of 200 gives major divisions every 40.
        nigYAxis.MajorDivisions.Interval = oParamInfo.MaxValue / 5
    End Sub

    Private Sub ShowA162(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfo As INVInfoClass.ParamInfoTbl

        oParamInfo = GetParam("A162")

        Debug.WriteLine("ShowA162 initialized: " & bInitialize.ToString())


#If TRACE_DEBUG Then
        Debug.WriteLine("ShowA162 initialized: " & bInitialize.ToString())
        Debug.WriteLine(oParamInfo.ToString)
#End If

        Dim kind As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            kind = EnumValueKind.UserValue
        End If
        Manager.SetUpDownControl(nudA162, oParamInfo, kind, True)

    End Sub

    Private Sub ShowA165(Optional ByVal bInitialize As Boolean = True)
        Dim oParamInfo As INVInfoClass.ParamInfoTbl

        oParamInfo = GetParam("A165")


#If TRACE_DEBUG Then
        Debug.WriteLine("ShowA165 initialized: " & bInitialize.ToString())
        Debug.WriteLine(oParamInfo.ToString)
#End If

        Dim kind As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            ' The name label is set only on the first load, because a refresh from ParamChanged
            ' cannot change it.
            lblA165Name.Text = oParamInfo.GetNameLabel()
            kind = EnumValueKind.UserValue
        End If

        cmbA165.SetParam(oParamInfo, kind, Nothing)
    End Sub

    ''' <summary>
    ''' Checks run in fixed order (A163, A164, A161, A162, A165) and stop at the first failure, so
    ''' only that control can receive focus.
    ''' </summary>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean

        Debug.WriteLine("InputTab4 CheckParam.")

        If nudA163.IsValidated = False Then
            If bFocus Then
                nudA163.Focus()
            End If
            Return False
        End If

        If nudA164.IsValidated = False Then
            If bFocus Then
                nudA164.Focus()
            End If
            Return False
        End If

        If nudA161.IsValidated = False Then
            If bFocus Then
                nudA161.Focus()
            End If
            Return False
        End If

        If nudA162.IsValidated = False Then
            If bFocus Then
                nudA162.Focus()
            End If
            Return False
        End If

        If cmbA165.IsValidated = False Then
            If bFocus Then
                cmbA165.Focus()
            End If
            Return False
        End If

        Return True

    End Function

    Private Sub UpdateValidity()
        Me.IsValidated = CheckParam()
    End Sub

#End Region

    ''' <summary>
    ''' Rescales the Y axis from the larger of A161 and A162 relative to A004, then plots a
    ''' five-point line when all inputs are valid.
    ''' </summary>
    Private Sub ShowGraph()
        If mbInitialized = False Then
            Exit Sub
        End If

        nigPlot.ClearData()

        Dim oA004 As Object

        Dim tmp As Object
        Dim a161 As Object
        Dim a162 As Object
        Dim intv As Object
        Dim a161_dev As Integer
        Dim a162_dev As Object
        Dim axisMax As Integer
        Dim chIntv As Integer
        Dim maxValue As Double

        Dim point As New NationalInstruments.ComplexDouble

        oA004 = GetParam("A004").UserValue
        intv = GetParam("C198").UserValue
        a161 = nudA161.Value
        a162 = nudA162.Value

        axisMax = 0
        chIntv = 10
        maxValue = 0


        ' When the two values are equal, A162 is taken; the result is the same either way.
        If a161 > a162 Then
            maxValue = a161
        Else
            maxValue = a162
        End If

        ' Sets the axis step from the raw maximum: over 1000 gives 200, over 400 gives 100, over
        ' 240 gives 40, over 200 gives 20, and anything else keeps 10.
        If maxValue > 1000 Then
            chIntv = 200
        ElseIf maxValue > 400 Then
            chIntv = 100
        ElseIf maxValue > 240 Then
            chIntv = 40
        ElseIf maxValue > 200 Then
            chIntv = 20
        End If

        ' The percentage is rounded when it is stored into an Integer. It is then raised to the
        ' next multiple of chIntv that lies strictly above it. If the result is under 100, one
        ' more step is added. Example: maxValue 150 with A004 100 gives 150, then 160 as axisMax.
        ' Example: maxValue 50 gives 50, then 60, then 70.
        a161_dev = (maxValue / oA004) * 100
        tmp = a161_dev Mod chIntv

        a162_dev = a161_dev - tmp + chIntv
        If a162_dev < 100 Then
            axisMax = a162_dev + chIntv
        Else
            axisMax = a162_dev
        End If

        nigYAxis.MajorDivisions.Interval = chIntv
        nigYAxis.Range = New Range(0, axisMax)

        ' Converts both values into the same percentage-of-A004 scale that the Y axis uses.
        Dim last_nrm As Integer = (a161 / oA004) * 100
        Dim inv_nrm As Integer = (a162 / oA004) * 100

        ' The axis is rescaled even when the inputs are invalid, but the plot is left cleared.
        If IsValidated = False Then
            Exit Sub
        End If

        ' The path is the origin, then either a rise to (0, last_nrm) or a run to (A163, 0), then
        ' (A163, last_nrm), (A164, inv_nrm) and (100, inv_nrm). Example: with A163=20, A164=80,
        ' last_nrm=50, inv_nrm=30 and selection 0, the points are (0,0), (0,50), (20,50), (80,30),
        ' (100,30).
        point.Real = 0
        point.Imaginary = 0
        nigPlot.PlotComplexAppend(point)

        If cmbA165.SelectedValue = 0 Then '0:開始
            point.Real = 0
            point.Imaginary = last_nrm
            nigPlot.PlotComplexAppend(point)
        Else '1:保留中（または無出力）
            point.Real = nudA163.Value
            point.Imaginary = 0
            nigPlot.PlotComplexAppend(point)
        End If

        point.Real = nudA163.Value
        point.Imaginary = last_nrm
        nigPlot.PlotComplexAppend(point)

        point.Real = nudA164.Value
        point.Imaginary = inv_nrm
        nigPlot.PlotComplexAppend(point)

        point.Real = 100
        point.Imaginary = inv_nrm
        nigPlot.PlotComplexAppend(point)
    End Sub


    ''' <summary>
    ''' Static bRunning makes the handler ignore a nested ValueChanged from this same control while
    ''' its own SetValue is running. Finally clears the flag even when SetValue or ShowGraph throws.
    ''' </summary>
    Private Sub nudA163_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudA163.ValueChanged

        Static bRunning As Boolean = False

        If bRunning = True Then
            Return
        End If

        If mbInitialized = False Then
            Exit Sub
        End If

        Try
            bRunning = True
            SetValue("A163", CDbl(nudA163.Value))
            ShowGraph()

            ' Runs after ShowGraph, so the graph reads IsValidated through the getter, which
            ' re-checks the controls itself.
            UpdateValidity()
        Finally
            bRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Same guarded write, redraw and revalidate sequence as the A163 handler.
    ''' </summary>
    Private Sub nudA164_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudA164.ValueChanged
        Static bRunning As Boolean = False

        If bRunning = True Then
            Return
        End If

        If mbInitialized = False Then
            Exit Sub
        End If

        Try
            bRunning = True
            SetValue("A164", CDbl(nudA164.Value))
            ShowGraph()

            UpdateValidity()
        Finally
            bRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Same guarded sequence as the A163 handler. A161 also feeds the axis scale and last_nrm in
    ''' ShowGraph.
    ''' </summary>
    Private Sub nudA161_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudA161.ValueChanged
        Static bRunning As Boolean = False

        If bRunning = True Then
            Return
        End If

        If mbInitialized = False Then
            Exit Sub
        End If

        Try
            bRunning = True
            SetValue("A161", CDbl(nudA161.Value))
            ShowGraph()

            UpdateValidity()
        Finally
            bRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Same guarded sequence as the A163 handler. A162 feeds the axis scale and inv_nrm in
    ''' ShowGraph.
    ''' </summary>
    Private Sub nudA162_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudA162.ValueChanged
        Static bRunning As Boolean = False

        If bRunning = True Then
            Return
        End If

        If mbInitialized = False Then
            Exit Sub
        End If

        Try
            bRunning = True
            SetValue("A162", CDbl(nudA162.Value))
            ShowGraph()

            UpdateValidity()
        Finally
            bRunning = False
        End Try
    End Sub

    ''' <summary>
    ''' Writes SelectedValue unchanged, with no CDbl conversion. ShowGraph branches on 0 against any
    ''' other value to choose the second plot point.
    ''' </summary>
    Private Sub cmbA165_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbA165.SelectedIndexChanged
        Static bRunning As Boolean = False

        If bRunning = True Then
            Return
        End If

        If mbInitialized = False Then
            Exit Sub
        End If

        Try
            bRunning = True
            SetValue("A165", cmbA165.SelectedValue)
            ShowGraph()

            UpdateValidity()
        Finally
            bRunning = False
        End Try

    End Sub
End Class
End Namespace
