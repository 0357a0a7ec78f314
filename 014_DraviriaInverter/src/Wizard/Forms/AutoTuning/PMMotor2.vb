' Runs a motor auto-tuning sequence from a wizard page and lets the user adjust two of the tuned
' values before writing them to the device. Control_Load builds a three-row comparison grid and
' starts in NotStarted. The start button checks C198, switches to Executing and launches
' bgwTuning. The worker issues run commands and polls until tuning ends, and its completion
' handler moves the page to Result or back to NotStarted. meTuningState gates validation, and only
' the Result state lets IsValidated, UpdateParam and Apply succeed.
Imports Draviria.Inverter.INVInfoClass

Namespace Wizard.Forms.AutoTuning
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class PMMotor2
    Inherits BaseEditControl
    Implements IAutoTuningControl

    ''' <summary>
    ''' The values are used directly as column indexes into dgvData, so their order must match the
    ''' grid's column order; Rows.Add in Control_Load fills DataId and DataName positionally.
    ''' </summary>
    Private Enum EnumGridColumn
        DataId
        DataName
        StandardValue
        MeasuredValue
    End Enum

    ''' <summary>
    ''' Start moves NotStarted to Executing; worker completion moves Executing to Result on success
    ''' or back to NotStarted otherwise.
    ''' </summary>
    Private Enum EnumTuningState
        NotStarted
        Executing
        Result
    End Enum

    ''' <summary>
    ''' H106–H108 fill the grid's standard column and H111–H113 its measured column; H109 and H110
    ''' are edited through nudH109 and nudH110.
    ''' </summary>
    Public Shared USING_PARAMS As String() = New String() {"H106", "H107", "H108", "H109", "H110", "H111", "H112", "H113"}
    Public Shared WRITE_PARAMS As String() = New String() {"H109", "H110", "H111", "H112", "H113"}
    Public Shared BACK_PARAMS As String() = New String() {}

    Private mbInitialized As Boolean = False
    Private meTuningState As EnumTuningState = EnumTuningState.NotStarted
    ''' <summary>
    ''' Receives error text from ReadOnline/WriteOnline in the start check and in the worker; DoWork
    ''' clears it at the start of each run.
    ''' </summary>
    Private msTuningError As String = String.Empty


    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        '此為設計工具所需的呼叫。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Recomputed through CheckParam on every read, so it stays False until tuning reaches Result;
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
    ''' Writes H109 then H110 and stops at the first failed write, so H110 is not written when H109
    ''' fails; a failed check warns and focuses the first invalid up-down.
    ''' </summary>
    Public Overrides Function UpdateParam() As Boolean
        If Not CheckParam(True) Then
            Dim sMsg As String = String.Format(My.Resources.Strings.WizardWriteOnlineError, "")
            MessageBox.Show(sMsg, Me.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        End If

        If Not WriteOnline("H109", Convert.ToDouble(Me.nudH109.Value), True, Nothing) Then Return False
        If Not WriteOnline("H110", Convert.ToDouble(Me.nudH110.Value), True, Nothing) Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Refreshes only the changed up-downs with the UserValue kind, leaving the name labels as set
    ''' at load, then recomputes validity.
    ''' </summary>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)

        If Not Me.mbInitialized Then Return

        If e.Contains("H109") Then Call ShowH109(False)
        If e.Contains("H110") Then Call ShowH110(False)

        Call UpdateValidity()
    End Sub

    ''' <summary>
    ''' The field is assigned before the Select because the Result branch calls IsValidated, and
    ''' CheckParam reads meTuningState; Executing disables every wizard button while the worker
    ''' runs.
    ''' </summary>
    Private Sub ChangeTuningState(ByVal eState As EnumTuningState)
        meTuningState = eState

        Select Case meTuningState
            Case EnumTuningState.NotStarted
                Me.grpMotor.Enabled = True
                Me.btnStart.Enabled = True
                Me.pgbTuning.Visible = False
                Me.pnlTuningResult.Visible = False
                Me.ChangeButton(False, True, False, True)
            Case EnumTuningState.Executing
                Me.grpMotor.Enabled = False
                Me.btnStart.Enabled = False
                Me.pgbTuning.Visible = True
                Me.pnlTuningResult.Visible = False
                Me.ChangeButton(False, False, False, False)
            Case EnumTuningState.Result
                Me.grpMotor.Enabled = True
                Me.btnStart.Enabled = True
                Me.pgbTuning.Visible = False
                ' The grid is filled before ChangeButton reads IsValidated, so the up-down values
                ' it checks are already current.
                Call Me.ShowTuningResult()
                Me.ChangeButton(Me.IsValidated, True, False, True)
        End Select

    End Sub

    ''' <summary>
    ''' With bInitialize True the name label is set and EnumValueKind.None is passed; otherwise
    ''' UserValue is passed. The unit/range label is refreshed in both cases.
    ''' </summary>
    Private Sub ShowH109(Optional ByVal bInitialize As Boolean = True)

        Dim oParam As INVInfoClass.ParamInfoTbl = Me.GetParam("H109")
        Dim eKind As EnumValueKind = EnumValueKind.UserValue
        If bInitialize Then
            Me.lblH109Name.Text = oParam.GetNameLabel()
            eKind = EnumValueKind.None
        End If
        Manager.SetUpDownControl(Me.nudH109, oParam, eKind, True)
        Me.lblH109Unit.Text = oParam.GetUnitRangeString(1, Nothing, True)
    End Sub

    ''' <summary>
    ''' Same flow as ShowH109, applied to H110 and its own label and up-down.
    ''' </summary>
    Private Sub ShowH110(Optional ByVal bInitialize As Boolean = True)

        Dim oParam As INVInfoClass.ParamInfoTbl = Me.GetParam("H110")
        Dim eKind As EnumValueKind = EnumValueKind.UserValue
        If bInitialize Then
            Me.lblH110Name.Text = oParam.GetNameLabel()
            eKind = EnumValueKind.None
        End If
        Manager.SetUpDownControl(Me.nudH110, oParam, eKind, True)
        Me.lblH110Unit.Text = oParam.GetUnitRangeString(1, Nothing, True)
    End Sub

    ''' <summary>
    ''' Returns True only when the state is Result and both up-downs are valid; outside Result,
    ''' focus moves to btnStart regardless of bFocus, while bFocus controls focus on an invalid
    ''' up-down.
    ''' </summary>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        If meTuningState <> EnumTuningState.Result Then
            Call Me.btnStart.Focus()
            Return False
        End If
        If Not Me.nudH109.IsValidated Then
            If bFocus Then Call Me.nudH109.Focus()

            Return False
        End If
        If Not Me.nudH110.IsValidated Then
            If bFocus Then Call Me.nudH110.Focus()

            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Pushes the recomputed result into the base class through the IsValidated setter.
    ''' </summary>
    Private Sub UpdateValidity()
        Me.IsValidated = Me.CheckParam()
    End Sub

    ''' <summary>
    ''' Row 0 pairs H106 with H111, row 1 H107 with H112, and row 2 H108 with H113, matching the row
    ''' order added in Control_Load.
    ''' </summary>
    Private Sub ShowTuningResult()
        Dim oParam As ParamInfoTbl

        oParam = Me.GetParam("H106")
        Me.dgvData.Item(EnumGridColumn.StandardValue, 0).Value = oParam.UserValue
        oParam = Me.GetParam("H111")
        Me.dgvData.Item(EnumGridColumn.MeasuredValue, 0).Value = oParam.UserValue
        oParam = Me.GetParam("H107")
        Me.dgvData.Item(EnumGridColumn.StandardValue, 1).Value = oParam.UserValue
        oParam = Me.GetParam("H112")
        Me.dgvData.Item(EnumGridColumn.MeasuredValue, 1).Value = oParam.UserValue
        oParam = Me.GetParam("H108")
        Me.dgvData.Item(EnumGridColumn.StandardValue, 2).Value = oParam.UserValue
        oParam = Me.GetParam("H113")
        Me.dgvData.Item(EnumGridColumn.MeasuredValue, 2).Value = oParam.UserValue

        Call Me.ShowH109(False)
        Call Me.ShowH110(False)

        Me.pnlTuningResult.Visible = True
    End Sub


#Region "コントロールイベント"
    ''' <summary>
    ''' Adds three rows in a fixed order, formatting the standard column by H106–H108 and the
    ''' measured column by H111–H113; ValueType Double lets those numeric formats apply.
    ''' </summary>
    Private Sub Control_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.ChangeTuningState(EnumTuningState.NotStarted)
        Me.dgvData.Rows.Clear()
        Dim oParam As INVInfoClass.ParamInfoTbl

        oParam = Me.GetParam("H111")
        Dim iNdx As Integer = Me.dgvData.Rows.Add(New Object() {oParam.Identifier, oParam.Name})
        Dim oParamH106 As INVInfoClass.ParamInfoTbl = Me.GetParam("H106")
        Me.dgvData.Item(EnumGridColumn.StandardValue, iNdx).Style.Format = oParamH106.GetStringFormat(True)
        Me.dgvData.Item(EnumGridColumn.StandardValue, iNdx).ValueType = GetType(System.Double)
        Me.dgvData.Item(EnumGridColumn.MeasuredValue, iNdx).Style.Format = oParam.GetStringFormat(True)
        Me.dgvData.Item(EnumGridColumn.MeasuredValue, iNdx).ValueType = GetType(System.Double)


        oParam = Me.GetParam("H112")
        iNdx = Me.dgvData.Rows.Add(New Object() {oParam.Identifier, oParam.Name})
        Dim oParamH107 As INVInfoClass.ParamInfoTbl = Me.GetParam("H107")
        Me.dgvData.Item(EnumGridColumn.StandardValue, iNdx).Style.Format = oParamH107.GetStringFormat(True)
        Me.dgvData.Item(EnumGridColumn.StandardValue, iNdx).ValueType = GetType(System.Double)
        Me.dgvData.Item(EnumGridColumn.MeasuredValue, iNdx).Style.Format = oParam.GetStringFormat(True)
        Me.dgvData.Item(EnumGridColumn.MeasuredValue, iNdx).ValueType = GetType(System.Double)


        oParam = Me.GetParam("H113")
        iNdx = Me.dgvData.Rows.Add(New Object() {oParam.Identifier, oParam.Name})
        Dim oParamH108 As INVInfoClass.ParamInfoTbl = Me.GetParam("H108")
        Me.dgvData.Item(EnumGridColumn.StandardValue, iNdx).Style.Format = oParamH108.GetStringFormat(True)
        Me.dgvData.Item(EnumGridColumn.StandardValue, iNdx).ValueType = GetType(System.Double)
        Me.dgvData.Item(EnumGridColumn.MeasuredValue, iNdx).Style.Format = oParam.GetStringFormat(True)
        Me.dgvData.Item(EnumGridColumn.MeasuredValue, iNdx).ValueType = GetType(System.Double)

        Call Me.ShowH109(True)
        Call Me.ShowH110(True)

        Me.moDataAccess.EditControl = Me
    End Sub

    ''' <summary>
    ''' A failed C198 read shows msTuningError, and a value of 1 or 2 shows the second ';'-separated
    ''' segment of the resource; the first segment is the caption. Executing is set before
    ''' RunWorkerAsync so the start button is disabled while the worker is busy.
    ''' </summary>
    Private Sub btnStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStart.Click

        Dim dVal As Double = 0
        If Not Me.ReadOnline("C198", dVal, EnumValueKind.ReadValue, msTuningError) Then
            Dim msgs As String() = My.Resources.Strings.WizardNotRunAutoTuning.Split(CChar(";"))
            System.Windows.Forms.MessageBox.Show(msTuningError, msgs(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        If dVal = 1 Or dVal = 2 Then
            Dim msgs As String() = My.Resources.Strings.WizardNotRunAutoTuning.Split(CChar(";"))
            System.Windows.Forms.MessageBox.Show(msgs(1), msgs(0), MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Me.ChangeTuningState(EnumTuningState.Executing)
        Me.bgwTuning.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread; e.Result starts False, so every early Exit Sub is reported as a
    ''' failure to the completion handler.
    ''' </summary>
    Private Sub bgwTuning_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bgwTuning.DoWork

        e.Result = False
        Me.msTuningError = String.Empty

        Dim oDtmCom As DtmCommunication = Nothing
        ' Uses the online DtmCommunication tagged "Main"; if several match, the last one
        ' enumerated is used.
        For Each oDtm As DtmCommunication In Me.moDataAccess.moInterface.OnlineList.Values
            If oDtm.Tag = "Main" Then
                oDtmCom = oDtm
            End If
        Next
        If oDtmCom Is Nothing Then Exit Sub

        Dim dVal As Double

        ' Saves A002's read value, then writes 3 to A002 and 1 to H001 before the run commands;
        ' A002 is restored from dBaseFreq after polling.
        If Not Me.ReadOnline("A002", dVal, EnumValueKind.ReadValue, Me.msTuningError) Then Exit Sub
        Dim dBaseFreq As Double = Me.GetParam("A002").ReadValue
        Me.SetValue("A002", 3)
        If Not Me.WriteOnline("A002", EnumValueKind.UserValue, Me.msTuningError) Then Exit Sub
        If Not Me.WriteOnline("H001", 1, False, Me.msTuningError) Then Exit Sub

        Dim bRet As Boolean = False
        ' A stop command is sent before the forward run, and each must return True to continue.
        bRet = oDtmCom.CommandRun(BasicCommunication.Commands.DrivingRun, BasicCommunication.RunTypes.RunStop)

        If Not bRet Then Exit Sub

        bRet = oDtmCom.CommandRun(BasicCommunication.Commands.DrivingRun, BasicCommunication.RunTypes.RunFW)

        If Not bRet Then Exit Sub

        Dim bComp As Boolean = False
        ' Waits one second, then reads J002; only a value of 1 marks tuning as in progress.
        System.Threading.Thread.Sleep(1000)
        If Me.ReadOnline("J002", dVal, EnumValueKind.None, Me.msTuningError) Then
            If dVal = 1 Then bComp = True
        End If

        Dim iCount As Integer = 0
        ' Polls H001 once a second until it reads 0; dVal is 1 on entry from J002. Read failures
        ' accumulate without reset, so the fourth failure (iCount 4 > 3) clears bComp and ends the
        ' loop. Example: H001 reads 1, 1, 0 ends the loop after three reads with bComp still True.
        Do While bComp And dVal <> 0
            If Not Me.ReadOnline("H001", dVal, EnumValueKind.None, Me.msTuningError) Then
                iCount += 1
                If iCount > 3 Then
                    bComp = False
                End If
            End If
            System.Threading.Thread.Sleep(1000)
        Loop
        ' Runs on both outcomes; the local A002 value changes only if the write succeeds.
        If Me.WriteOnline("A002", dBaseFreq, False, Me.msTuningError) Then Me.SetValue("A002", dBaseFreq)

        ' On success, H106–H113 are re-read into UserValue for ShowTuningResult, and any read
        ' failure leaves e.Result False; otherwise H001 is written back to 0.
        If bComp Then
            For i As Integer = 106 To 108
                Dim sName As String = "H" & i.ToString()
                If Not Me.ReadOnline(sName, dVal, EnumValueKind.UserValue, Me.msTuningError) Then Exit Sub
            Next
            For i As Integer = 109 To 113
                Dim sName As String = "H" & i.ToString()
                If Not Me.ReadOnline(sName, dVal, EnumValueKind.UserValue, Me.msTuningError) Then Exit Sub
            Next
            e.Result = True
        Else
            If Not Me.WriteOnline("H001", 0, False, Me.msTuningError) Then Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Either an exception or a False result returns the page to NotStarted without a message; only
    ''' a True result shows the tuning results.
    ''' </summary>
    Private Sub bgwTuning_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgwTuning.RunWorkerCompleted
        If e.Error IsNot Nothing OrElse e.Result = False Then
            Me.ChangeTuningState(EnumTuningState.NotStarted)
        Else
            Me.ChangeTuningState(EnumTuningState.Result)
        End If
    End Sub

    ''' <summary>
    ''' The static flag blocks re-entry while SetValue runs, and Finally clears it even if SetValue
    ''' throws.
    ''' </summary>
    Private Sub nudH109_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudH109.ValueChanged
        Static bChanging As Boolean = False
        If bChanging Then Exit Sub
        If Not mbInitialized Then Exit Sub

        Try
            bChanging = True

            Me.SetValue("H109", Convert.ToDouble(Me.nudH109.Value))

            Call UpdateValidity()
        Finally
            bChanging = False
        End Try
    End Sub

    ''' <summary>
    ''' Same guard and update as the H109 handler, applied to H110.
    ''' </summary>
    Private Sub nudH110_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudH110.ValueChanged
        Static bChanging As Boolean = False
        If bChanging Then Exit Sub
        If Not mbInitialized Then Exit Sub

        Try
            bChanging = True

            Me.SetValue("H110", Convert.ToDouble(Me.nudH110.Value))

            Call UpdateValidity()
        Finally
            bChanging = False
        End Try
    End Sub

#End Region

#Region "IAutoTuningControl メンバー"

    Public ReadOnly Property Title() As String Implements IAutoTuningControl.Title
        Get
            Return "PM"
        End Get
    End Property

    ''' <summary>
    ''' Yes stores 1 in H102 and No stores 0; any other dialog result returns False. H102 is written
    ''' only after UpdateParam succeeds, although its local value is already set.
    ''' </summary>
    Public Function Apply() As Boolean Implements IAutoTuningControl.Apply
        Dim bRet As Boolean = False

        Dim msgs As String() = My.Resources.Strings.WizardUseAutoTuningMessage.Split(CChar(";"))
        Dim sMsg As String = System.String.Format(msgs(1), "H102", "1")
        Dim dr As System.Windows.Forms.DialogResult = System.Windows.Forms.MessageBox.Show(sMsg, msgs(0), System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question)
        If dr = System.Windows.Forms.DialogResult.Yes Then
            Me.SetValue("H102", 1)
        ElseIf dr = System.Windows.Forms.DialogResult.No Then
            Me.SetValue("H102", 0)
        Else
            Return False
        End If

        bRet = Me.UpdateParam()
        If bRet Then bRet = Me.WriteOnline("H102", EnumValueKind.UserValue, Nothing)

        Return bRet
    End Function

    ''' <summary>
    ''' BackPage and Cancel return True and NextPage returns False, none depending on the tuning
    ''' state.
    ''' </summary>
    Public Function BackPage() As Boolean Implements IAutoTuningControl.BackPage
        Return True
    End Function

    Public Function NextPage() As Boolean Implements IAutoTuningControl.NextPage
        Return False
    End Function

    Public Function Cancel() As Boolean Implements IAutoTuningControl.Cancel
        Return True
    End Function

#End Region

End Class
End Namespace
