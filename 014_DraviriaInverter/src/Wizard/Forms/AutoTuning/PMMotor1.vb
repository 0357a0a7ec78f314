' A wizard page that edits seven inverter parameters through combo boxes and numeric up-downs. On
' load, each control is filled from its parameter definition. While the page is active, each user
' change is stored with SetValue and the page's validity is recomputed. ParamChanged refreshes a
' control when its parameter changes elsewhere. On NextPage, UpdateParam stores every control
' value, also forces A051 to zero, and writes all eight identifiers online in priority order.
Imports Draviria.Inverter.Wizard.Utils
Imports Draviria.Inverter.Wizard.Controls

Namespace Wizard.Forms.AutoTuning
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class PMMotor1
    Inherits BaseEditControl
    Implements IAutoTuningControl

    ''' <summary>
    ''' Every identifier this page touches; it equals WRITE_PARAMS plus BACK_PARAMS.
    ''' </summary>
    Public Shared USING_PARAMS As String() = {"A051", "H103", "H104", "H105", "A003", "A004", "A082", "b033"}

    ''' <summary>
    ''' The seven identifiers that have a control on this page and are written from control values.
    ''' </summary>
    Public Shared WRITE_PARAMS As String() = {"H103", "H104", "H105", "A003", "A004", "A082", "b033"}
    ''' <summary>
    ''' Written alongside WRITE_PARAMS, but its value is fixed to zero by UpdateParam instead of
    ''' coming from a control.
    ''' </summary>
    Public Shared BACK_PARAMS As String() = {"A051"}

    ''' <summary>
    ''' Stays False until Control_Load has filled every control, so change events raised during
    ''' filling do not call SetValue.
    ''' </summary>
    Private mbInitialized As Boolean = False

    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)
        InitializeComponent()
    End Sub

    Public Overrides Property IsValidated() As Boolean
        Get
            ' The getter ignores any stored base value and re-checks the controls on each read, so
            ' validity always reflects the current inputs.
            Return CheckParam()
        End Get
        Set(ByVal value As Boolean)
            ' UpdateValidity assigns through this setter, which is how the computed result reaches
            ' the base control.
            MyBase.IsValidated = value
        End Set
    End Property

    Public Overrides Function UpdateParam() As Boolean
        ' Passing True moves focus to the first invalid control, so a failed page tells the user
        ' where to look.
        If Not (CheckParam(True)) Then
            Return False
        End If
        With Me
            ' A051 has no control here and is always stored as zero before the write.
            SetValue("A051", 0.0)
            SetValue("H103", .cmbH103.SelectedValue)
            SetValue("H104", .cmbH104.SelectedValue)
            SetValue("H105", .nudH105.Value)
            SetValue("A003", .nudA003.Value)
            SetValue("A004", .nudA004.Value)
            SetValue("A082", .cmbA082.SelectedValue)
            SetValue("b033", .nudb033.Value)

        End With
        ' Builds a fresh list of eight identifiers so the shared arrays are not changed.
        Dim WriteParams As New List(Of String)(WRITE_PARAMS)
        WriteParams.AddRange(BACK_PARAMS)
        ' The write order comes from the editing info's priority order, not from the order of the
        ' arrays.
        Dim oParams As INVInfoClass.ParamInfoTbl() = moDataAccess.moEditingInfo.SortOrderByPriority(WriteParams)
        ' Keyed by identifier, so each parameter keeps at most one pending error message.
        Dim dicErrors As IDictionary(Of String, String) = New Dictionary(Of String, String)

        For iParam As Integer = 0 To oParams.Length - 1
            Dim sErrorMessage As String = ""

            ' パラメータ書込
            Dim oParam As INVInfoClass.ParamInfoTbl = oParams(iParam)
            Dim result As Boolean = WriteOnline(oParam.Identifier, EnumValueKind.UserValue, sErrorMessage)

            ' Show error
            If Not (result) Then
                ' The first failure message for an identifier is kept. A later failure does not
                ' replace it.
                If Not (dicErrors.ContainsKey(oParam.Identifier)) Then
                    dicErrors.Add(oParam.Identifier, sErrorMessage)
                End If
            ElseIf dicErrors.ContainsKey(oParam.Identifier) Then
                ' A later successful write clears an earlier failure for the same identifier.
                dicErrors.Remove(oParam.Identifier)
            End If
        Next

        ' A second pass over the same list. Example: if H104 fails in the first pass but succeeds
        ' here, its entry is removed and the method can still return True. Only identifiers that
        ' fail in the second pass leave errors behind.
        For iParam As Integer = 0 To oParams.Length - 1
            Dim sErrorMessage As String = ""

            ' パラメータ書込
            Dim oParam As INVInfoClass.ParamInfoTbl = oParams(iParam)
            Dim result As Boolean = WriteOnline(oParam.Identifier, EnumValueKind.UserValue, sErrorMessage)

            ' Show error
            If Not (result) Then
                If Not (dicErrors.ContainsKey(oParam.Identifier)) Then
                    dicErrors.Add(oParam.Identifier, sErrorMessage)
                End If
            ElseIf dicErrors.ContainsKey(oParam.Identifier) Then
                dicErrors.Remove(oParam.Identifier)
            End If
        Next

        ' Shows only the first remaining error, titled with the parent form's caption, then stops.
        For Each sError As String In dicErrors.Values
            MessageBox.Show(sError, Me.ParentForm.Text, MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation)
            ' Any remaining error makes the page report failure, so NextPage does not advance.
            Return False
        Next

        Return True
    End Function

    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        ' Ignores notifications that arrive before Control_Load has finished.
        If Not mbInitialized Then Return

        ' Each affected control is refreshed with bInitialize False, so its name and unit labels
        ' are kept and only its value is reloaded.
        If (e.Contains("H103")) Then ShowH103(False)
        If (e.Contains("H104")) Then ShowH104(False)
        If (e.Contains("H105")) Then ShowH105(False)
        If (e.Contains("A003")) Then ShowA003(False)
        If (e.Contains("A004")) Then ShowA004(False)
        If (e.Contains("A082")) Then ShowA082(False)
        If (e.Contains("b033")) Then Showb033(False)

        ' Validity is recomputed once after all refreshes.
        UpdateValidity()
    End Sub
    ' ------------------------------------------------------------------------------
    Private Sub ShowH103(Optional ByVal bInitialize As Boolean = True)
        ' With bInitialize True, the labels are set and the combo is loaded with UserValue. With
        ' False, it is loaded with EnumValueKind.None instead.
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("H103")
        Dim emValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblH103Name.Text = oParam.GetNameLabel
            lblH103Unit.Text = oParam.Unit
            emValueKind = EnumValueKind.UserValue
        End If
        cmbH103.SetParam(oParam, emValueKind)
    End Sub

    ' ------------------------------------------------------------------------------
    Private Sub ShowH104(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("H104")
        Dim emValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblH104Name.Text = oParam.GetNameLabel
            emValueKind = EnumValueKind.UserValue
        End If
        cmbH104.SetParam(oParam, emValueKind)
    End Sub


    ''' <summary>
    ''' Unlike the combo cases, the up-down is always configured with UserValue. The unit label is
    ''' rebuilt on every call from the unit and range text.
    ''' </summary>
    Private Sub ShowH105(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("H105")
        Dim emValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblH105Name.Text = oParam.GetNameLabel
            emValueKind = EnumValueKind.UserValue
        End If
        Manager.SetUpDownControl(nudH105, oParam, EnumValueKind.UserValue)
        lblH105Unit.Text = oParam.GetUnitRangeString

    End Sub

    Private Sub ShowA003(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A003")
        Dim emValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblA003Name.Text = oParam.GetNameLabel
            emValueKind = EnumValueKind.UserValue
        End If
        Manager.SetUpDownControl(nudA003, oParam, EnumValueKind.UserValue)
        lblA003Unit.Text = oParam.GetUnitRangeString

    End Sub
    ''' <summary>
    ''' Same pattern as ShowH105: the name label is set only on initialization, and the up-down and
    ''' unit-range label are refreshed each time.
    ''' </summary>
    Private Sub ShowA004(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A004")
        Dim emValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblA004Name.Text = oParam.GetNameLabel
            emValueKind = EnumValueKind.UserValue
        End If
        Manager.SetUpDownControl(nudA004, oParam, EnumValueKind.UserValue)
        lblA004Unit.Text = oParam.GetUnitRangeString

    End Sub
    ''' <summary>
    ''' Same pattern as ShowH103: the name and unit labels are set only on initialization, and the
    ''' combo's value kind switches between UserValue and None.
    ''' </summary>
    Private Sub ShowA082(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A082")
        Dim emValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblA082Name.Text = oParam.GetNameLabel
            lblA082Unit.Text = oParam.Unit
            emValueKind = EnumValueKind.UserValue
        End If
        cmbA082.SetParam(oParam, emValueKind)
    End Sub

    ''' <summary>
    ''' Same pattern as ShowH105, applied to b033.
    ''' </summary>
    Private Sub Showb033(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("b033")
        Dim emValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblb033Name.Text = oParam.GetNameLabel
            emValueKind = EnumValueKind.UserValue
        End If
        Manager.SetUpDownControl(nudb033, oParam, EnumValueKind.UserValue)
        lblb033Unit.Text = oParam.GetUnitRangeString

    End Sub
    ' ------------------------------------------------------------------------------
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        ' Checks the controls in a fixed order and stops at the first invalid one, so with bFocus
        ' True only that control receives focus.
        With Me
            If Not (.cmbH103.IsValidated) Then
                If bFocus Then .cmbH103.Focus()
                Return False
            End If

            If Not (.cmbH104.IsValidated) Then
                If bFocus Then .cmbH104.Focus()
                Return False
            End If

            If Not (.nudH105.IsValidated) Then
                If bFocus Then .nudH105.Focus()
                Return False
            End If

            If Not (.nudA003.IsValidated) Then
                If bFocus Then .nudA003.Focus()
                Return False
            End If

            If Not (.nudA004.IsValidated) Then
                If bFocus Then .nudA004.Focus()
                Return False
            End If

            If Not (.cmbA082.IsValidated) Then
                If bFocus Then .cmbA082.Focus()
                Return False
            End If
            If Not (.nudb033.IsValidated) Then
                If bFocus Then .nudb033.Focus()
                Return False
            End If

        End With
        Return True
    End Function

    ' ------------------------------------------------------------------------------
    Private Sub UpdateValidity()
        ' Goes through the IsValidated setter, which stores the result in the base class.
        Me.IsValidated = CheckParam()
    End Sub

    ' ------------------------------------------------------------------------------
    Private Sub Control_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The page stays hidden while all seven controls are filled, then is shown again.
        Me.Visible = False
        ShowH103()
        ShowH104()
        ShowH105()
        ShowA003()
        ShowA004()
        ShowA082()
        Showb033()
        Me.Visible = True

        ' Set only after filling, so the change handlers skipped every event raised by the Show
        ' calls above.
        mbInitialized = True

        ' The page registers itself as the edit control only after initialization, then publishes
        ' its first validity result.
        moDataAccess.EditControl = Me
        UpdateValidity()

    End Sub

    Private Sub cmbH103_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbH103.SelectedIndexChanged
        ' Static, so it persists across calls. It stops this handler from running again while its
        ' own SetValue and UpdateValidity are still in progress.
        Static lockThis As Boolean = False
        If lockThis Then Return
        If Not mbInitialized Then Return

        Try
            lockThis = True
            SetValue("H103", cmbH103.SelectedValue)
            UpdateValidity()
        Finally
            ' Cleared in Finally so that an exception from SetValue cannot leave the handler
            ' blocked for good.
            lockThis = False
        End Try
    End Sub
    Private Sub cmbH104_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbH104.SelectedIndexChanged
        Static lockThis As Boolean = False
        If lockThis Then Return
        If Not mbInitialized Then Return

        Try
            lockThis = True
            SetValue("H104", cmbH104.SelectedValue)
            UpdateValidity()
        Finally
            lockThis = False
        End Try
    End Sub

    ''' <summary>
    ''' Same guarded pattern as the combo handlers, storing the up-down's Value.
    ''' </summary>
    Private Sub nudH105_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudH105.ValueChanged
        Static lockThis As Boolean = False
        If lockThis Then Return
        If Not mbInitialized Then Return

        Try
            lockThis = True
            SetValue("H105", nudH105.Value)
            UpdateValidity()
        Finally
            lockThis = False
        End Try
    End Sub

    ''' <summary>
    ''' Same guarded pattern, applied to A003.
    ''' </summary>
    Private Sub nudA003_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudA003.ValueChanged
        Static lockThis As Boolean = False
        If lockThis Then Return
        If Not mbInitialized Then Return

        Try
            lockThis = True
            SetValue("A003", nudA003.Value)
            UpdateValidity()
        Finally
            lockThis = False
        End Try
    End Sub
    ''' <summary>
    ''' Same guarded pattern, applied to A004.
    ''' </summary>
    Private Sub nudA004_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudA004.ValueChanged
        Static lockThis As Boolean = False
        If lockThis Then Return
        If Not mbInitialized Then Return

        Try
            lockThis = True
            SetValue("A004", nudA004.Value)
            UpdateValidity()
        Finally
            lockThis = False
        End Try
    End Sub
    ''' <summary>
    ''' Same guarded pattern, applied to A082's selected value.
    ''' </summary>
    Private Sub cmbA082_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbA082.SelectedIndexChanged
        Static lockThis As Boolean = False
        If lockThis Then Return
        If Not mbInitialized Then Return

        Try
            lockThis = True
            SetValue("A082", cmbA082.SelectedValue)
            UpdateValidity()
        Finally
            lockThis = False
        End Try
    End Sub
    ''' <summary>
    ''' Same guarded pattern, applied to b033.
    ''' </summary>
    Private Sub nudb033_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudb033.ValueChanged
        Static lockThis As Boolean = False
        If lockThis Then Return
        If Not mbInitialized Then Return

        Try
            lockThis = True
            SetValue("b033", nudb033.Value)
            UpdateValidity()
        Finally
            lockThis = False
        End Try
    End Sub
#Region "IAutoTuning Members"
    Public ReadOnly Property Title() As String Implements IAutoTuningControl.Title
        Get
            ' Fixed page title returned to the wizard.
            Return "PM"
        End Get
    End Property


    Public Function Apply() As Boolean Implements IAutoTuningControl.Apply
        ' Always returns False.
        Return False
    End Function

    Public Function BackPage() As Boolean Implements IAutoTuningControl.BackPage
        ' Always returns False, without running validation or writing anything.
        Return False
    End Function

    Public Function NextPage() As Boolean Implements IAutoTuningControl.NextPage
        ' Moving forward requires every control to be valid and no write to be left failing after
        ' the second pass.
        Return UpdateParam()
    End Function

    Public Function Cancel() As Boolean Implements IAutoTuningControl.Cancel
        ' Always returns True. Nothing is undone here, even values already stored with SetValue.
        Return True
    End Function

#End Region
End Class
End Namespace
