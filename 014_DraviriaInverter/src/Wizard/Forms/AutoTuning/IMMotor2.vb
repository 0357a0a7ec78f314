' Runs an online auto-tuning sequence on the drive, then lets the user review and apply the
' results. Start checks C198, moves the page to the Executing state and hands the sequence to a
' BackgroundWorker. The worker temporarily overrides A002, writes the chosen mode to H001, runs
' the drive forward, polls until H001 reads 0, restores A002 and reads back the H02x, H03x and
' A044 values. On success the Result state fills a five-row grid that pairs each H02x standard
' value with its H03x measured value; the Tags on rows 3 and 4 and the A044 combo then decide
' validity. Apply asks about H002, and UpdateParam writes H033, H034 and A044 before H002 is
' written.
Imports Draviria.Inverter.Wizard.Controls
Imports System.ComponentModel
Imports System.Threading
Imports System.Runtime.InteropServices

Namespace Wizard.Forms.AutoTuning
<ComVisible(False)> Public Class IMMotor2
    Inherits BaseEditControl
    Implements IAutoTuningControl

    ''' <summary>
    ''' Each H02x standard code is paired with the H03x measured code ten higher, which is the
    ''' pairing the grid displays, plus A044.
    ''' </summary>
    Public Shared USING_PARAMS() As String = {"H020", "H030", "H021", "H031", "H022", "H032", _
                                              "H023", "H033", "H024", "H034", "A044"}
    ''' <summary>
    ''' The measured codes H030 to H034 plus A044, that is USING_PARAMS without the H02x standard
    ''' codes.
    ''' </summary>
    Public Shared WRITE_PARAMS() As String = {"H030", "H031", "H032", "H033", "H034", "A044"}
    Public Shared BACK_PARAMS() As String = {}

    ''' <summary>
    ''' Normal flow is NotStarted to Executing to Result; a failed or faulted run returns to
    ''' NotStarted, and Start can be pressed again from Result.
    ''' </summary>
    Private Enum EnumTuningState
        NotStarted
        Executing
        Result
    End Enum
    ''' <summary>
    ''' CheckParam treats any state other than Result as invalid, so nothing can be applied before a
    ''' successful run.
    ''' </summary>
    Private meTuningState As EnumTuningState = EnumTuningState.NotStarted

    ''' <summary>
    ''' Values are used directly as column indices in dgvData.Item, so this order must match the
    ''' grid's column order.
    ''' </summary>
    Private Enum EnumGridColumn
        DataId
        DataName
        StandardValue
        MeasuredValue
    End Enum

    ''' <summary>
    ''' Set by the worker from rdbRotate. When True, the measured column is read-only, rows 3 and 4
    ''' count as valid without checking, and UpdateParam does not write H033 or H034.
    ''' </summary>
    Private mbTuningRotate As Boolean
    ''' <summary>
    ''' Receives error text from ReadOnline and WriteOnline; it is cleared at the start of each
    ''' worker run and shown when the C198 read fails.
    ''' </summary>
    Private msTuningError As String = String.Empty

    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    ''' <summary>
    ''' The getter ignores any stored flag and recomputes through CheckParam without moving focus;
    ''' the setter only forwards to the base class.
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
    ''' Validates with focus moved to the first bad input, then writes in order and stops at the
    ''' first failed write, returning False.
    ''' </summary>
    Public Overrides Function UpdateParam() As Boolean
        Dim sError As String

        If Not CheckParam(True) Then
            sError = String.Format(My.Resources.Strings.WizardWriteOnlineError, "")
            MessageBox.Show(sError, Me.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If

        '** Write parameter **
        Dim dValue As Double

        ' After a rotating run the drive's own H033 and H034 results stand unedited, so only a
        ' non-rotating run writes the grid values back.
        If Not mbTuningRotate Then
            'Standard Value <-> Motor 1's R1 and R2
            dValue = CType(dgvData.Item(EnumGridColumn.MeasuredValue, 3).Value, Double)
            If Not WriteOnline("H033", dValue, True, Nothing) Then Return False
            dValue = CType(dgvData.Item(EnumGridColumn.MeasuredValue, 4).Value, Double)
            If Not WriteOnline("H034", dValue, True, Nothing) Then Return False
        End If

        'A044
        If Not WriteOnline("A044", cmbA044.SelectedValue, True, Nothing) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Stores the state, then sets control enablement, the progress bar, the result panel and the
    ''' ChangeButton flags for that state.
    ''' </summary>
    Private Sub ChangeTuningState(ByVal eState As EnumTuningState)
        meTuningState = eState
        Select Case meTuningState
            Case EnumTuningState.NotStarted
                grpMotor.Enabled = True
                btnStart.Enabled = True
                pgbTuning.Visible = False
                pnlTuningResult.Visible = False
                ChangeButton(False, True, False, True)
            Case EnumTuningState.Executing
                grpMotor.Enabled = False
                btnStart.Enabled = False
                pgbTuning.Visible = True
                pnlTuningResult.Visible = False
                ChangeButton(False, False, False, False)
            Case EnumTuningState.Result
                grpMotor.Enabled = True
                btnStart.Enabled = True
                pgbTuning.Visible = False
                ' ShowTuningResult must run before ChangeButton, because IsValidated reads the row
                ' 3 and 4 Tags that it sets.
                ShowTuningResult()
                ChangeButton(IsValidated, True, False, True)
        End Select
    End Sub

    ''' <summary>
    ''' With the default True, the label is also set and the combo gets EnumValueKind.None; with
    ''' False it is bound to the UserValue.
    ''' </summary>
    Private Sub ShowA044(Optional ByVal bInitialize As Boolean = True)
        Dim ipt As INVInfoClass.ParamInfoTbl
        Dim eKind As EnumValueKind

        ipt = GetParam("A044")
        eKind = EnumValueKind.UserValue
        If bInitialize Then
            lblA044Name.Text = ipt.GetNameLabel()
            eKind = EnumValueKind.None
        End If
        cmbA044.SetParam(ipt, eKind, Nothing)

    End Sub

    ''' <summary>
    ''' Outside the Result state, focus goes to btnStart whatever bFocus is. Otherwise rows 3 and 4
    ''' must carry a True Tag and the A044 combo must validate; the first failure moves focus there
    ''' only when bFocus is True.
    ''' </summary>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        If meTuningState <> EnumTuningState.Result Then
            btnStart.Focus()
            Return False
        End If

        If dgvData.Item(EnumGridColumn.MeasuredValue, 3).Tag = False Then
            If bFocus Then
                dgvData.Focus()
                dgvData.CurrentCell = dgvData.Item(EnumGridColumn.MeasuredValue, 3)
            End If
            Return False
        End If
        If dgvData.Item(EnumGridColumn.MeasuredValue, 4).Tag = False Then
            If bFocus Then
                dgvData.Focus()
                dgvData.CurrentCell = dgvData.Item(EnumGridColumn.MeasuredValue, 4)
            End If
            Return False
        End If

        If Not cmbA044.IsValidated Then
            If bFocus Then
                cmbA044.Focus()
            End If
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Pushes the recomputed result through the IsValidated setter into the base class.
    ''' </summary>
    Private Sub UpdateValidity()
        IsValidated = CheckParam()
    End Sub

    ''' <summary>
    ''' Copies each pair's UserValue, as read back by the worker, into the grid. Only H033 and H034
    ''' are range-checked, because those two rows can be edited.
    ''' </summary>
    Private Sub ShowTuningResult()
        Dim ipt As INVInfoClass.ParamInfoTbl
        Dim bValidH033 As Boolean
        Dim bValidH034 As Boolean


        ipt = GetParam("H020") : dgvData.Item(EnumGridColumn.StandardValue, 0).Value = ipt.UserValue
        ipt = GetParam("H030") : dgvData.Item(EnumGridColumn.MeasuredValue, 0).Value = ipt.UserValue
        ipt = GetParam("H021") : dgvData.Item(EnumGridColumn.StandardValue, 1).Value = ipt.UserValue
        ipt = GetParam("H031") : dgvData.Item(EnumGridColumn.MeasuredValue, 1).Value = ipt.UserValue
        ipt = GetParam("H022") : dgvData.Item(EnumGridColumn.StandardValue, 2).Value = ipt.UserValue
        ipt = GetParam("H032") : dgvData.Item(EnumGridColumn.MeasuredValue, 2).Value = ipt.UserValue
        ipt = GetParam("H023") : dgvData.Item(EnumGridColumn.StandardValue, 3).Value = ipt.UserValue
        ' Validity is taken from the drive's value itself, so an out-of-range tuning result opens
        ' with an error-coloured, invalid cell.
        ipt = GetParam("H033") : bValidH033 = ipt.ValidateValue(ipt.UserValue) : dgvData.Item(EnumGridColumn.MeasuredValue, 3).Value = ipt.UserValue
        ipt = GetParam("H024") : dgvData.Item(EnumGridColumn.StandardValue, 4).Value = ipt.UserValue
        ipt = GetParam("H034") : bValidH034 = ipt.ValidateValue(ipt.UserValue) : dgvData.Item(EnumGridColumn.MeasuredValue, 4).Value = ipt.UserValue

        ' After a rotating run the whole measured column is locked; CellBeginEdit also refuses
        ' editing in that case.
        dgcMeasuredValue.ReadOnly = mbTuningRotate

        ' Rotating results are accepted as they are: both Tags are forced True and any earlier
        ' colour is cleared.
        If mbTuningRotate Then
            dgvData.Item(EnumGridColumn.MeasuredValue, 3).Tag = True
            dgvData.Item(EnumGridColumn.MeasuredValue, 3).Style.BackColor = Nothing
            dgvData.Item(EnumGridColumn.MeasuredValue, 4).Tag = True
            dgvData.Item(EnumGridColumn.MeasuredValue, 4).Style.BackColor = Nothing
        Else
            dgvData.Item(EnumGridColumn.MeasuredValue, 3).Tag = bValidH033
            If bValidH033 Then
                dgvData.Item(EnumGridColumn.MeasuredValue, 3).Style.BackColor = Color.PaleGreen
            Else
                dgvData.Item(EnumGridColumn.MeasuredValue, 3).Style.BackColor = Manager.ErrorColor
            End If
            dgvData.Item(EnumGridColumn.MeasuredValue, 4).Tag = bValidH034
            If bValidH034 Then
                dgvData.Item(EnumGridColumn.MeasuredValue, 4).Style.BackColor = Color.PaleGreen
            Else
                dgvData.Item(EnumGridColumn.MeasuredValue, 4).Style.BackColor = Manager.ErrorColor
            End If
        End If

        'A044
        ipt = GetParam("A044")
        ' The combo is selected by integer value, so the A044 value read back is truncated with
        ' CInt before matching.
        cmbA044.SelectedValue = CInt(ipt.UserValue)

        pnlTuningResult.Visible = True

    End Sub

    ''' <summary>
    ''' Builds five rows in fixed order H030 to H034, so row index equals the measured code minus 30
    ''' (H033 is row 3). Standard cells use the H02x format and measured cells the H03x format, both
    ''' typed Double. The page registers itself as the EditControl last.
    ''' </summary>
    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim ipt As INVInfoClass.ParamInfoTbl
        Dim nIndex As Integer
        Dim iptPrev As INVInfoClass.ParamInfoTbl

        ChangeTuningState(EnumTuningState.NotStarted)

        'dgvData
        dgvData.Rows.Clear()
        ipt = GetParam("H030")
        nIndex = dgvData.Rows.Add(New Object() {ipt.Identifier, ipt.Name})
        iptPrev = GetParam("H020")
        dgvData.Item(EnumGridColumn.StandardValue, nIndex).Style.Format = iptPrev.GetStringFormat(True)
        dgvData.Item(EnumGridColumn.StandardValue, nIndex).ValueType = GetType(Double)
        dgvData.Item(EnumGridColumn.MeasuredValue, nIndex).Style.Format = ipt.GetStringFormat(True)
        dgvData.Item(EnumGridColumn.MeasuredValue, nIndex).ValueType = GetType(Double)

        ipt = GetParam("H031")
        nIndex = dgvData.Rows.Add(New Object() {ipt.Identifier, ipt.Name})
        iptPrev = GetParam("H021")
        dgvData.Item(EnumGridColumn.StandardValue, nIndex).Style.Format = iptPrev.GetStringFormat(True)
        dgvData.Item(EnumGridColumn.StandardValue, nIndex).ValueType = GetType(Double)
        dgvData.Item(EnumGridColumn.MeasuredValue, nIndex).Style.Format = ipt.GetStringFormat(True)
        dgvData.Item(EnumGridColumn.MeasuredValue, nIndex).ValueType = GetType(Double)

        ipt = GetParam("H032")
        nIndex = dgvData.Rows.Add(New Object() {ipt.Identifier, ipt.Name})
        iptPrev = GetParam("H022")
        dgvData.Item(EnumGridColumn.StandardValue, nIndex).Style.Format = iptPrev.GetStringFormat(True)
        dgvData.Item(EnumGridColumn.StandardValue, nIndex).ValueType = GetType(Double)
        dgvData.Item(EnumGridColumn.MeasuredValue, nIndex).Style.Format = ipt.GetStringFormat(True)
        dgvData.Item(EnumGridColumn.MeasuredValue, nIndex).ValueType = GetType(Double)

        ipt = GetParam("H033")
        nIndex = dgvData.Rows.Add(New Object() {ipt.Identifier, ipt.Name})
        iptPrev = GetParam("H023")
        dgvData.Item(EnumGridColumn.StandardValue, nIndex).Style.Format = iptPrev.GetStringFormat(True)
        dgvData.Item(EnumGridColumn.StandardValue, nIndex).ValueType = GetType(Double)
        dgvData.Item(EnumGridColumn.MeasuredValue, nIndex).Style.Format = ipt.GetStringFormat(True)
        dgvData.Item(EnumGridColumn.MeasuredValue, nIndex).ValueType = GetType(Double)

        ipt = GetParam("H034")
        nIndex = dgvData.Rows.Add(New Object() {ipt.Identifier, ipt.Name})
        iptPrev = GetParam("H024")
        dgvData.Item(EnumGridColumn.StandardValue, nIndex).Style.Format = iptPrev.GetStringFormat(True)
        dgvData.Item(EnumGridColumn.StandardValue, nIndex).ValueType = GetType(Double)
        dgvData.Item(EnumGridColumn.MeasuredValue, nIndex).Style.Format = ipt.GetStringFormat(True)
        dgvData.Item(EnumGridColumn.MeasuredValue, nIndex).ValueType = GetType(Double)

        'A044
        ipt = GetParam("A044")
        lblA044Name.Text = ipt.GetNameLabel()
        cmbA044.SetParam(ipt, EnumValueKind.UserValue, Nothing)

        moDataAccess.EditControl = Me
    End Sub

    ''' <summary>
    ''' The WizardNotRunAutoTuning resource is split on ";": part 0 is the caption, part 1 the
    ''' message shown when C198 reads 1 or 2. A failed C198 read shows msTuningError instead, and in
    ''' both cases the state does not change.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click
        Dim dValue As Double = 0
        Dim arMsg() As String
        If Not ReadOnline("C198", dValue, EnumValueKind.ReadValue, msTuningError) Then
            arMsg = My.Resources.Strings.WizardNotRunAutoTuning.Split(";")
            MessageBox.Show(msTuningError, arMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If dValue = 1 Or dValue = 2 Then
            arMsg = My.Resources.Strings.WizardNotRunAutoTuning.Split(";")
            MessageBox.Show(arMsg(1), arMsg(0), MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ChangeTuningState(EnumTuningState.Executing)

        bgwTuning.RunWorkerAsync()

    End Sub

    ''' <summary>
    ''' e.Result starts False, so every early Exit Sub counts as a failed run and RunWorkerCompleted
    ''' returns the page to NotStarted.
    ''' </summary>
    Private Sub bgwTuning_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwTuning.DoWork
        e.Result = False

        msTuningError = String.Empty

        Dim oCtrl As DtmCommunication = Nothing
        Dim dControl As Double
        ' If several online entries are tagged "Main", the last one enumerated is used.
        For Each dc As DtmCommunication In moDataAccess.moInterface.OnlineList.Values
            If dc.Tag = "Main" Then
                oCtrl = dc
            End If
        Next
        If oCtrl Is Nothing Then Exit Sub
        Dim bRes As Boolean

        ' This read refreshes A002's ReadValue, which the next line keeps so it can be restored
        ' after the run; dControl is only scratch here.
        If Not ReadOnline("A002", dControl, EnumValueKind.ReadValue, msTuningError) Then
            Exit Sub
        End If
        Dim dA002 As Double = GetParam("A002").ReadValue
        ' A002 is set to 3.0 locally and then written from the UserValue; if that write fails, the
        ' drive is never started.
        SetValue("A002", 3.0)
        If Not WriteOnline("A002", EnumValueKind.UserValue, msTuningError) Then
            Exit Sub
        End If

        ' H001 gets 2 for a rotating run and 1 otherwise, and mbTuningRotate records which mode
        ' produced the results.
        If rdbRotate.Checked Then
            mbTuningRotate = True
            dControl = 2
        Else
            mbTuningRotate = False
            dControl = 1
        End If
        If Not WriteOnline("H001", dControl, False, msTuningError) Then Exit Sub

        bRes = False

        ' A stop command is sent before the forward run; if either command fails, the worker exits
        ' before A002 is restored.
        bRes = oCtrl.CommandRun(BasicCommunication.Commands.DrivingRun, BasicCommunication.RunTypes.RunStop)
        If Not bRes Then
            Exit Sub
        End If
        bRes = oCtrl.CommandRun(BasicCommunication.Commands.DrivingRun, BasicCommunication.RunTypes.RunFW)
        If Not bRes Then
            Exit Sub
        End If

        Dim bOk As Boolean = False
        ' After one second J002 must read exactly 1, or bOk stays False and the polling loop is
        ' skipped.
        Thread.Sleep(1000)
        If ReadOnline("J002", dControl, EnumValueKind.None, msTuningError) Then
            If dControl = 1 Then
                bOk = True
            End If
        End If

        Dim nRetry As Integer = 0
        ' dControl enters as 1 from J002 and is replaced by each successful H001 read, once per
        ' second, until it reads 0. Failed reads are counted and never reset, so the fourth
        ' failure in total ends the run as failed.
        Do While bOk And dControl <> 0
            If ReadOnline("H001", dControl, EnumValueKind.None, msTuningError) Then
            Else
                nRetry += 1
                If nRetry > 3 Then bOk = False
            End If
            Thread.Sleep(1000)
        Loop

        ' A002 is restored whatever the outcome; the local value is updated only when the write
        ' succeeds.
        If WriteOnline("A002", dA002, False, msTuningError) Then
            SetValue("A002", dA002)
        End If

        If bOk Then
            Dim i As Integer
            ' "H0" & i builds H020 to H024 and then H030 to H034; each read updates the UserValue
            ' that ShowTuningResult displays.
            For i = 20 To 24
                If Not ReadOnline("H0" & i.ToString(), dControl, EnumValueKind.UserValue, msTuningError) Then
                    Exit Sub
                End If
            Next
            For i = 30 To 34
                If Not ReadOnline("H0" & i.ToString(), dControl, EnumValueKind.UserValue, msTuningError) Then
                    Exit Sub
                End If
            Next
            'A044
            If Not ReadOnline("A044", dControl, EnumValueKind.UserValue, msTuningError) Then
                Exit Sub
            End If
            e.Result = True
        Else
            ' On a failed run H001 is written back to 0; e.Result stays False either way.
            If Not WriteOnline("H001", 0, False, msTuningError) Then
                Exit Sub 'cannot write h01=0
            End If
        End If
    End Sub

    ''' <summary>
    ''' If the worker raised an error or returned False, the page goes back to NotStarted; otherwise
    ''' it shows the results.
    ''' </summary>
    Private Sub bgwTuning_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwTuning.RunWorkerCompleted
        If e.Error IsNot Nothing OrElse e.Result = False Then
            ChangeTuningState(EnumTuningState.NotStarted)
        Else
            ChangeTuningState(EnumTuningState.Result)
        End If

    End Sub

    ''' <summary>
    ''' Only the measured column of rows 3 and 4 is editable, and only after a non-rotating run. The
    ''' display format is cleared so the raw number is edited.
    ''' </summary>
    Private Sub dgvData_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles dgvData.CellBeginEdit
        If e.ColumnIndex <> EnumGridColumn.MeasuredValue Then
            e.Cancel = True
            Exit Sub
        End If
        If Not (Not mbTuningRotate And (e.RowIndex = 3 Or e.RowIndex = 4)) Then
            e.Cancel = True
            Exit Sub
        End If
        dgvData.Item(e.ColumnIndex, e.RowIndex).Style.Format = Nothing
    End Sub

    ''' <summary>
    ''' Restores the parameter's display format and rounds a numeric entry to its DecimalPlaces;
    ''' with 2 places, 1.2345 becomes 1.23. Text that does not parse is left as typed.
    ''' </summary>
    Private Sub dgvData_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvData.CellEndEdit
        Dim ipt As INVInfoClass.ParamInfoTbl
        Dim sId As String
        Dim sValue As String
        Dim dValue As Double
        sId = dgvData.Item(EnumGridColumn.DataId, e.RowIndex).Value
        ipt = GetParam(sId)
        dgvData.Item(e.ColumnIndex, e.RowIndex).Style.Format = ipt.GetStringFormat(True)
        sValue = dgvData.Item(e.ColumnIndex, e.RowIndex).Value
        dValue = 0
        If Double.TryParse(sValue, dValue) Then
            dgvData.Item(e.ColumnIndex, e.RowIndex).Value = Round(dValue, ipt.DecimalPlaces)
        End If
    End Sub

    ''' <summary>
    ''' Runs only for a cell being edited. The Tag records whether the text parses and passes the
    ''' parameter's range check, and UpdateValidity then recomputes page validity from all the Tags.
    ''' </summary>
    Private Sub dgvData_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvData.CellValidating
        If Not dgvData.Item(e.ColumnIndex, e.RowIndex).IsInEditMode Then Return

        Dim bOk As Boolean = False
        Dim dValue As Double
        If Double.TryParse(e.FormattedValue.ToString(), dValue) Then
            Dim sId As String = dgvData.Item(EnumGridColumn.DataId, e.RowIndex).Value
            Dim ipt As INVInfoClass.ParamInfoTbl = GetParam(sId)
            bOk = ipt.ValidateValue(dValue)
        End If
        dgvData.Item(e.ColumnIndex, e.RowIndex).Tag = bOk
        If bOk Then
            dgvData.Item(e.ColumnIndex, e.RowIndex).ValueType = GetType(Double)
            dgvData.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = Color.PaleGreen
        Else
            dgvData.Item(e.ColumnIndex, e.RowIndex).ValueType = Nothing
            dgvData.Item(e.ColumnIndex, e.RowIndex).Style.BackColor = Manager.ErrorColor
        End If
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' Choosing another A044 entry can change page validity, so it is recomputed here.
    ''' </summary>
    Private Sub cmbA044_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbA044.SelectedIndexChanged
        UpdateValidity()
    End Sub

#Region " IAutoTuningControl "

    Public ReadOnly Property Title() As String Implements IAutoTuningControl.Title
        Get
            Return "IM"
        End Get
    End Property

    ''' <summary>
    ''' The WizardUseAutoTuningMessage resource is split on ";" into caption and format text. Yes
    ''' sets H002 to 2 and No sets it to 0; any other dialog result returns False. H002 is written
    ''' only after UpdateParam succeeds.
    ''' </summary>
    Public Function Apply() As Boolean Implements IAutoTuningControl.Apply
        Dim res As Windows.Forms.DialogResult
        Dim arMsg() As String
        Dim bOk As Boolean = False

        arMsg = My.Resources.Strings.WizardUseAutoTuningMessage.Split(";")
        ' The prompt is formatted with the code "H002" and the value "2" that a Yes answer
        ' applies.
        Dim sMsg As String = String.Format(arMsg(1), "H002", "2")
        res = MessageBox.Show(sMsg, arMsg(0), MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If res = Windows.Forms.DialogResult.Yes Then
            SetValue("H002", 2)
        ElseIf res = Windows.Forms.DialogResult.No Then
            SetValue("H002", 0)
        Else
            Return False
        End If

        bOk = UpdateParam()
        If bOk Then
            bOk = WriteOnline("H002", EnumValueKind.UserValue, Nothing)
        End If
        Return bOk
    End Function

    Public Function BackPage() As Boolean Implements IAutoTuningControl.BackPage
        Return True
    End Function

    ''' <summary>
    ''' Going back and cancelling are always allowed from this page, but moving to a next page is
    ''' always refused.
    ''' </summary>
    Public Function NextPage() As Boolean Implements IAutoTuningControl.NextPage
        Return False
    End Function

    Public Function Cancel() As Boolean Implements IAutoTuningControl.Cancel
        Return True
    End Function

#End Region

End Class
End Namespace
