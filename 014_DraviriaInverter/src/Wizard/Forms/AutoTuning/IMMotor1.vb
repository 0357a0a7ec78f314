Option Strict On
Option Explicit On

Imports Draviria.Inverter.Descriptor.V1021
Imports System.ComponentModel

Namespace Wizard.Forms.AutoTuning
''' <summary>IM Motor Parameter Setting 1(A051=0)</summary>
<System.Runtime.InteropServices.ComVisible(False)>
Public Class IMMotor1
    Implements IAutoTuningControl

#Region "Member quantity"
    ''' <summary>The parameters used this control</summary>
    Public Shared USING_PARAMS As String() = {"A051", "P012", "H003", "H004", "A003", "A004", "A082", "A045", "b134"}
    ''' <summary>The parameters programmed this control</summary>
    Public Shared WRITE_PARAMS As String() = {"H003", "H004", "A003", "A004", "A082", "A045", "b134"}
    ''' <summary>save parameters this control</summary>
    Public Shared BACK_PARAMS As String() = {"A051", "P012"}
    ''' <summary>The interface of whether this control was initialized</summary>
    Private mbInitialized As Boolean = False
#End Region

#Region "Initialization"
    ''' <summary>Constructor</summary>
    ''' <param name="oDataAccess">Interface to access the data</param>
    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
#End Region

#Region "Implementation for BaseEditControl"
    ''' <summary>Whether all of the parameter of this control is within the permission range and true can be acquired.</summary>
    Public Overrides Property IsValidated() As Boolean
        Get
            ' Validity is recomputed from the controls on every read. A value stored through the
            ' setter is kept by the base class but never returned from here.
            Return Me.CheckParam(False)
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property

    ''' <summary>Programs the parameter of this control. You don't have to call directly, it called automatically when next page the wizard.</summary>
    ''' <returns>Will be True if the programming is successful,False if not.</returns>
    ''' <remarks>When programming impossibility, the prescribed error message is displayed.</remarks>
    Public Overrides Function UpdateParam() As Boolean
        ' Passing True moves focus to the first invalid control. When validation fails, nothing is
        ' written to the editing data or to the drive.
        If Me.CheckParam(True) = False Then
            Return False
        End If

        ' SensorlessVectorFlg (fixed value)
        SetValue("A051", 0.0)
        ' SensorVectorFlg (fixed value)
        SetValue("P012", 0.0)

        ' AutoTuning - MotorConstantsSetting
        SetValue("H003", Me.cmbH003.SelectedValue)
        SetValue("H004", Me.cmbH004.SelectedValue)
        SetValue("A003", System.Convert.ToDouble(Me.nudA003.Value))
        SetValue("A004", System.Convert.ToDouble(Me.nudA004.Value))
        SetValue("A082", Me.cmbA082.SelectedValue)
        SetValue("A045", System.Convert.ToDouble(Me.nudA045.Value))
        SetValue("b134", System.Convert.ToDouble(Me.nudb134.Value))

        ' Program and back up parameters
        Dim sWParam As New List(Of String)(WRITE_PARAMS)
        ' A051 and P012 are set to fixed values above, so they must be programmed together with
        ' this page's own parameters.
        sWParam.AddRange(BACK_PARAMS)
        ' The write order comes from the priority in the editing info, not from the list order.
        ' The list holds nine identifiers: the seven shown on this page plus A051 and P012.
        Dim oWTbl As INVInfoClass.ParamInfoTbl() = Me.moDataAccess.moEditingInfo.SortOrderByPriority(sWParam)
        Dim errors As New Dictionary(Of String, String)
        For i As Integer = 0 To oWTbl.Length - 1
            Dim msg As String = ""
            Dim oTbl As INVInfoClass.ParamInfoTbl = oWTbl(i)
            ' On failure, WriteOnline fills msg with the text that is later shown to the user.
            If Me.WriteOnline(oTbl.Identifier, EnumValueKind.UserValue, msg) = False Then
                If errors.ContainsKey(oTbl.Identifier) = False Then
                    errors.Add(oTbl.Identifier, msg)
                End If
            Else
                ' In the first pass, this removal only matters when the priority list holds an
                ' identifier more than once.
                If errors.ContainsKey(oTbl.Identifier) Then errors.Remove(oTbl.Identifier)
            End If
        Next

        ' Program the parameters once more
        For i As Integer = 0 To oWTbl.Length - 1
            Dim msg As String = ""
            Dim oTbl As INVInfoClass.ParamInfoTbl = oWTbl(i)
            If Me.WriteOnline(oTbl.Identifier, EnumValueKind.UserValue, msg) = False Then
                ' When a parameter fails in both passes, the message from its first failure is the
                ' one kept.
                If errors.ContainsKey(oTbl.Identifier) = False Then
                    errors.Add(oTbl.Identifier, msg)
                End If
            Else
                If errors.ContainsKey(oTbl.Identifier) Then errors.Remove(oTbl.Identifier)
            End If
        Next

        ' The loop returns on its first item. At most one warning is shown even when several
        ' parameters failed, and the page then reports failure.
        For Each msg As String In errors.Values
            ' The caption comes from ParentForm, so this page must be hosted on a form when
            ' programming runs.
            MessageBox.Show(msg, Me.ParentForm.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return False
        Next

        Return True
    End Function

    ''' <summary>The assignment from editing data to the screen is performed. It called when restoring from the state keeping.</summary>
    ''' <param name="e">The change parameter interface</param>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        ' Notifications that arrive before Load has bound the controls are dropped. Load fills the
        ' controls from the editing data instead.
        If Me.mbInitialized = False Then
            Return
        End If

        If e.Contains("H003") Then
            ' False refreshes the shown value only, and the name and unit labels keep what Load
            ' set. For the combo boxes this passes EnumValueKind.None instead of UserValue.
            Me.ShowH003(False)
        End If
        If e.Contains("H004") Then
            Me.ShowH004(False)
        End If
        If e.Contains("A003") Then
            Me.ShowA003(False)
        End If
        If e.Contains("A004") Then
            Me.ShowA004(False)
        End If
        If e.Contains("A082") Then
            Me.ShowA082(False)
        End If
        If e.Contains("A045") Then
            Me.ShowA045(False)
        End If
        If e.Contains("b134") Then
            Me.Showb134(False)
        End If

        Me.UpdateValidity()
    End Sub
#End Region

#Region "Screen display"
    ''' <summary>Transfer the parameters in the screen</summary>
    ''' <param name="bInitialize">Whether a control is initialized</param>
    ''' <remarks>Include the initialization of a control about false</remarks>
    Private Sub ShowH003(Optional ByVal bInitialize As Boolean = True)
        ' With bInitialize True, the labels are filled and the combo box is loaded with the user
        ' value. With False, only the combo box is reloaded, using EnumValueKind.None.
        Dim oTbl As INVInfoClass.ParamInfoTbl = Me.GetParam("H003")
        Dim lst As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            Me.lblH003Name.Text = oTbl.GetNameLabel
            Me.lblH003Unit.Text = oTbl.Unit
            lst = EnumValueKind.UserValue
        End If

        Me.cmbH003.SetParam(oTbl, lst, Nothing)
    End Sub

    ''' <summary>Transfer the parameters in the screen</summary>
    ''' <param name="bInitialize">Whether a control is initialized</param>
    ''' <remarks>Include the initialization of a control about false</remarks>
    Private Sub ShowH004(Optional ByVal bInitialize As Boolean = True)
        Dim oTbl As INVInfoClass.ParamInfoTbl = Me.GetParam("H004")
        Dim lst As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            Me.lblH004Name.Text = oTbl.GetNameLabel
            lst = EnumValueKind.UserValue
        End If

        Me.cmbH004.SetParam(oTbl, lst, Nothing)
    End Sub

    ''' <summary>Transfer the parameters in the screen</summary>
    ''' <param name="bInitialize">Whether a control is initialized</param>
    ''' <remarks>Include the initialization of a control about false</remarks>
    Private Sub ShowA003(Optional ByVal bInitialize As Boolean = True)
        Dim oTbl As INVInfoClass.ParamInfoTbl = Me.GetParam("A003")
        Dim lst As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            Me.lblA003Name.Text = oTbl.GetNameLabel
            lst = EnumValueKind.UserValue
        End If

        ' The up-down control and its range label are reloaded from the user value on every call,
        ' whether or not bInitialize is set.
        Manager.SetUpDownControl(Me.nudA003, oTbl, EnumValueKind.UserValue, True)
        Me.lblA003Unit.Text = oTbl.GetUnitRangeString(1, Nothing, True)
    End Sub

    ''' <summary>Transfer the parameters in the screen</summary>
    ''' <param name="bInitialize">Whether a control is initialized</param>
    ''' <remarks>Include the initialization of a control about false</remarks>
    Private Sub ShowA004(Optional ByVal bInitialize As Boolean = True)
        Dim oTbl As INVInfoClass.ParamInfoTbl = Me.GetParam("A004")
        Dim lst As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            Me.lblA004Name.Text = oTbl.GetNameLabel
            lst = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudA004, oTbl, EnumValueKind.UserValue, True)
        Me.lblA004Unit.Text = oTbl.GetUnitRangeString(1, Nothing, True)
    End Sub

    ''' <summary>Transfer the parameters in the screen</summary>
    ''' <param name="bInitialize">Whether a control is initialized</param>
    ''' <remarks>Include the initialization of a control about false</remarks>
    Private Sub ShowA082(Optional ByVal bInitialize As Boolean = True)
        Dim oTbl As INVInfoClass.ParamInfoTbl = Me.GetParam("A082")
        Dim lst As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            Me.lblA082Name.Text = oTbl.GetNameLabel
            Me.lblA082Unit.Text = oTbl.Unit
            lst = EnumValueKind.UserValue
        End If

        Me.cmbA082.SetParam(oTbl, lst, Nothing)
    End Sub

    ''' <summary>Transfer the parameters in the screen</summary>
    ''' <param name="bInitialize">Whether a control is initialized</param>
    ''' <remarks>Include the initialization of a control about false</remarks>
    Private Sub ShowA045(Optional ByVal bInitialize As Boolean = True)
        Dim oTbl As INVInfoClass.ParamInfoTbl = Me.GetParam("A045")
        Dim lst As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            Me.lblA045Name.Text = oTbl.GetNameLabel
            lst = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudA045, oTbl, EnumValueKind.UserValue, True)
        Me.lblA045Unit.Text = oTbl.GetUnitRangeString(1, Nothing, True)
    End Sub

    ''' <summary>Transfer the parameters in the screen</summary>
    ''' <param name="bInitialize">Whether a control is initialized</param>
    ''' <remarks>Include the initialization of a control about false</remarks>
    Private Sub Showb134(Optional ByVal bInitialize As Boolean = True)
        Dim oTbl As INVInfoClass.ParamInfoTbl = Me.GetParam("b134")
        Dim lst As EnumValueKind = EnumValueKind.None
        If bInitialize = True Then
            Me.lblb134Name.Text = oTbl.GetNameLabel
            lst = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(Me.nudb134, oTbl, EnumValueKind.UserValue, True)
        Me.lblb134Unit.Text = oTbl.GetUnitRangeString(1, Nothing, True)
    End Sub
#End Region

#Region "Validation"
    ''' <summary>Whether the parameter in a control is within a permission range is checked.</summary>
    ''' <param name="bFocus">Whether the control which isn't within the permission range acquires a focus</param>
    ''' <returns>True if all parameters are within the permission range. False if any parameter is outside the permitting
    ''' range.</returns>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        ' The checks run in screen order and stop at the first failure. With bFocus True, the
        ' first invalid control gets focus and the later ones are not checked.
        If Me.cmbH003.IsValidated = False Then
            If bFocus = True Then
                Me.cmbH003.Focus()
            End If

            Return False
        End If
        If Me.cmbH004.IsValidated = False Then
            If bFocus = True Then
                Me.cmbH004.Focus()
            End If

            Return False
        End If
        If Me.nudA003.IsValidated = False Then
            If bFocus = True Then
                Me.nudA003.Focus()
            End If

            Return False
        End If
        If Me.nudA004.IsValidated = False Then
            If bFocus = True Then
                Me.nudA004.Focus()
            End If

            Return False
        End If
        If Me.cmbA082.IsValidated = False Then
            If bFocus = True Then
                Me.cmbA082.Focus()
            End If

            Return False
        End If
        If Me.nudA045.IsValidated = False Then
            If bFocus = True Then
                Me.nudA045.Focus()
            End If

            Return False
        End If
        If Me.nudb134.IsValidated = False Then
            If bFocus = True Then
                Me.nudb134.Focus()
            End If

            Return False
        End If

        Return True
    End Function

    ''' <summary>Call when the validation state in a parameter screen changed.</summary>
    Private Sub UpdateValidity()
        ' The result is stored so the base class sees the current state, even though the getter
        ' recomputes rather than reading it back.
        Me.IsValidated = Me.CheckParam(False)
    End Sub
#End Region

#Region "Events"
    ''' <summary>Handling of the Load event</summary>
    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' When starting the display of this control, The update of events is invalidated.
        Me.Visible = False

        ' mbInitialized is still False here. Change events raised while the controls are loaded
        ' therefore return without writing anything back into the editing data.
        Me.ShowH003(True)
        Me.ShowH004(True)
        Me.ShowA003(True)
        Me.ShowA004(True)
        Me.ShowA082(True)
        Me.ShowA045(True)
        Me.Showb134(True)

        ' Activate the event update.
        Me.Visible = True

        ' From now on, the update events are valid.
        Me.mbInitialized = True

        ' This page registers with the data access only after every control is loaded and change
        ' handling is enabled.
        Me.moDataAccess.EditControl = Me
        Me.UpdateValidity()
    End Sub

    ''' <summary>Handling of when data changed by SelectedIndexChanged event</summary>
    Private Sub cmbH003_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbH003.SelectedIndexChanged
        ' Static keeps the lock across calls on this instance. If SetValue or UpdateValidity
        ' raises this event again, the nested call returns without writing.
        Static bLock As Boolean = False
        If bLock = True Then
            Return
        End If
        ' In the case of the 1st change, please make an update event invalid.
        If Me.mbInitialized = False Then
            Return
        End If

        ' The Finally block releases the lock even when SetValue throws, so later changes are not
        ' ignored.
        Try
            ' Please make an update event invalid.
            bLock = True

            ' Transfer the parameters to the editing buffer.
            Me.SetValue("H003", Me.cmbH003.SelectedValue)

            Me.UpdateValidity()

        Finally
            ' Please make an update event valid
            bLock = False
        End Try
    End Sub

    ''' <summary>Handling of when data changed by SelectedIndexChanged event</summary>
    Private Sub cmbH004_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbH004.SelectedIndexChanged
        ' The same lock and initialization rule applies as for H003.
        Static bLock As Boolean = False
        If bLock = True Then
            Return
        End If
        ' In the case of the 1st change, please make an update event invalid.
        If Me.mbInitialized = False Then
            Return
        End If

        Try
            ' Please make an update event invalid.
            bLock = True

            ' Transfer the parameters to the editing buffer.
            Me.SetValue("H004", Me.cmbH004.SelectedValue)

            Me.UpdateValidity()

        Finally
            ' Please make an update event valid
            bLock = False
        End Try
    End Sub

    ''' <summary>Handling of when data changed by ValueChanged event</summary>
    Private Sub nudA003_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudA003.ValueChanged
        ' The same lock and initialization rule applies as for H003. The Decimal value is
        ' converted to Double before it is stored.
        Static bLock As Boolean = False
        If bLock = True Then
            Return
        End If
        ' In the case of the 1st change, please make an update event invalid.
        If Me.mbInitialized = False Then
            Return
        End If

        Try
            ' Please make an update event invalid.
            bLock = True

            ' Transfer the parameters to the editing buffer.
            Me.SetValue("A003", System.Convert.ToDouble(Me.nudA003.Value))

            Me.UpdateValidity()

        Finally
            ' Please make an update event valid
            bLock = False
        End Try
    End Sub

    ''' <summary>Handling of when data changed by ValueChanged event</summary>
    Private Sub nudA004_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudA004.ValueChanged
        Static bLock As Boolean = False
        If bLock = True Then
            Return
        End If
        ' In the case of the 1st change, please make an update event invalid.
        If Me.mbInitialized = False Then
            Return
        End If

        Try
            ' Please make an update event invalid.
            bLock = True

            ' Transfer the parameters to the editing buffer.
            Me.SetValue("A004", System.Convert.ToDouble(Me.nudA004.Value))

            Me.UpdateValidity()

        Finally
            ' Please make an update event valid
            bLock = False
        End Try
    End Sub

    ''' <summary>Handling of when data changed by SelectedIndexChanged event</summary>
    Private Sub cmbA082_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbA082.SelectedIndexChanged
        Static bLock As Boolean = False
        If bLock = True Then
            Return
        End If
        ' In the case of the 1st change, please make an update event invalid.
        If Me.mbInitialized = False Then
            Return
        End If

        Try
            ' Please make an update event invalid.
            bLock = True

            ' Transfer the parameters to the editing buffer.
            Me.SetValue("A082", Me.cmbA082.SelectedValue)

            Me.UpdateValidity()

        Finally
            ' Please make an update event valid
            bLock = False
        End Try
    End Sub

    ''' <summary>Handling of when data changed by ValueChanged event</summary>
    Private Sub nudA045_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudA045.ValueChanged
        Static bLock As Boolean = False
        If bLock = True Then
            Return
        End If
        ' In the case of the 1st change, please make an update event invalid.
        If Me.mbInitialized = False Then
            Return
        End If

        Try
            ' Please make an update event invalid.
            bLock = True

            ' Transfer the parameters to the editing buffer.
            Me.SetValue("A045", System.Convert.ToDouble(Me.nudA045.Value))

            Me.UpdateValidity()

        Finally
            ' Please make an update event valid
            bLock = False
        End Try
    End Sub

    ''' <summary>Handling of when data changed by ValueChanged event</summary>
    Private Sub nudb134_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudb134.ValueChanged
        Static bLock As Boolean = False
        If bLock = True Then
            Return
        End If
        ' In the case of the 1st change, please make an update event invalid.
        If Me.mbInitialized = False Then
            Return
        End If

        Try
            ' Please make an update event invalid.
            bLock = True

            ' Transfer the parameters to the editing buffer.
            Me.SetValue("b134", System.Convert.ToDouble(Me.nudb134.Value))

            Me.UpdateValidity()

        Finally
            ' Please make an update event valid
            bLock = False
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' TITLE
    ''' </summary>
    Public ReadOnly Property Title As String Implements IAutoTuningControl.Title
        Get
            Return "IM"
        End Get
    End Property

    ''' <summary>
    ''' APPLY
    ''' </summary>
    Public Function Apply() As Boolean Implements IAutoTuningControl.Apply
        Return False
    End Function

    ''' <summary>
    ''' BACK
    ''' </summary>
    Public Function BackPage() As Boolean Implements IAutoTuningControl.BackPage
        Return False
    End Function

    ''' <summary>
    ''' NEXT
    ''' </summary>
    Public Function NextPage() As Boolean Implements IAutoTuningControl.NextPage
        ' The wizard moves to the next page only when validation and both programming passes
        ' succeed.
        Return UpdateParam()
    End Function

    ''' <summary>
    ''' Cancel
    ''' </summary>
    Public Function Cancel() As Boolean Implements IAutoTuningControl.Cancel
        ' Cancel is always allowed from this page.
        Return True
    End Function
End Class
End Namespace
