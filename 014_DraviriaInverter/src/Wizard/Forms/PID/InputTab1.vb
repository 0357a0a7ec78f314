' A wizard page that edits four parameters: A001, A076 and A079 through combo boxes and A077
' through a check box. On Load, ShowParam fills every control from GetParam, sets mbInitialized
' and draws the read-only summary labels with ShowView. From then on, each user change is written
' back with SetValue, the summary is redrawn and validity is recomputed. ParamChanged refreshes
' only the controls named in the event. CheckParam decides validity, and ShowView highlights the
' same forbidden A001/A076 pairs that CheckParam rejects.
Namespace Wizard.Forms.PID
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class InputTab1
    Inherits BaseEditControl
    ''' <summary>
    ''' Stays False until ShowParam has filled every control. ParamChanged and all four change
    ''' handlers return early until then, so events raised during the first fill never reach
    ''' SetValue.
    ''' </summary>
    Private mbInitialized As Boolean = False

    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The getter ignores the stored base value and recomputes CheckParam without moving focus. The
    ''' setter only stores into the base; UpdateValidity uses both halves.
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
    ''' ShowView reads all four controls, so it must run after they are filled. mbInitialized is set
    ''' before ShowView so that later events are handled.
    ''' </summary>
    Public Overrides Sub ShowParam()
        Me.Visible = False

        ShowA001()
        ShowA076()
        ShowA079()
        ShowA077()
        UpdateValidity()

        mbInitialized = True

        ShowView()

        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Passing True makes CheckParam focus the first control that fails, so the user lands on the
    ''' problem.
    ''' </summary>
    Public Overrides Function UpdateParam() As Boolean
        Return CheckParam(True)
    End Function

    ''' <summary>
    ''' Refreshes with bInitialize False, so name labels are kept and EnumValueKind.None is passed
    ''' instead of UserValue.
    ''' </summary>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        If mbInitialized = False Then
            Return
        End If

        If e.Contains("A001") Then
            ShowA001(False)
        End If
        If e.Contains("A076") Then
            ShowA076(False)
        End If
        If e.Contains("A079") Then
            ShowA079(False)
        End If
        If e.Contains("A077") Then
            ShowA077(False)
        End If

        UpdateValidity()
    End Sub


    ''' <summary>
    ''' On the first fill, sets the name label and passes EnumValueKind.UserValue to SetParam. On a
    ''' refresh, it passes None. ShowA076 and ShowA079 follow the same pattern.
    ''' </summary>
    Private Sub ShowA001(Optional ByVal bInitialize As Boolean = True)
        Dim oPrm As INVInfoClass.ParamInfoTbl = GetParam("A001")
        Dim eValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblA001Name.Text = oPrm.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        cmbA001.SetParam(oPrm, eValueKind, Nothing)
    End Sub

    Private Sub ShowA076(Optional ByVal bInitialize As Boolean = True)
        Dim oPrm As INVInfoClass.ParamInfoTbl = GetParam("A076")
        Dim eValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblA076Name.Text = oPrm.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        cmbA076.SetParam(oPrm, eValueKind, Nothing)
    End Sub

    Private Sub ShowA079(Optional ByVal bInitialize As Boolean = True)
        Dim oPrm As INVInfoClass.ParamInfoTbl = GetParam("A079")
        Dim eValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            lblA079Name.Text = oPrm.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        cmbA079.SetParam(oPrm, eValueKind, Nothing)
    End Sub

    Private Sub ShowA077(Optional ByVal bInitialize As Boolean = True)
        Dim oPrm As INVInfoClass.ParamInfoTbl = GetParam("A077")
        Dim eValueKind As EnumValueKind = EnumValueKind.None

        If bInitialize Then
            chkA077.Text = oPrm.GetNameLabel()
            ' Any nonzero UserValue checks the box. For example, 1 gives checked and 0 gives
            ' unchecked. The change handler writes back exactly 1.0 or 0.0.
            chkA077.Checked = CBool(oPrm.UserValue <> 0)
        End If

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: A001, A076, the A001/A076 pairing, then A079. The first failure
    ''' returns False. A077 is never checked.
    ''' </summary>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        If cmbA001.IsValidated = False Then
            If bFocus Then
                cmbA001.Focus()
            End If
            Return False
        End If

        If cmbA076.IsValidated = False Then
            If bFocus Then
                cmbA076.Focus()
            End If
            Return False
        End If

        ' Check A076 items.
        Dim bChecked As Boolean = False
        ' Forbidden pairs are A001=3 with A076=2, A001=6 with A076=3, and A001=10 with A076=10.
        ' For example, A001=6 with A076=3 fails, and focus goes to cmbA001 rather than cmbA076.
        ' Any other A001 value passes this step.
        Select Case cmbA001.SelectedValue
            Case 3
                bChecked = (cmbA076.SelectedValue = 2)
            Case 6
                bChecked = (cmbA076.SelectedValue = 3)
            Case 10
                bChecked = (cmbA076.SelectedValue = 10)
        End Select

        If bChecked = True Then
            If bFocus Then
                cmbA001.Focus()
            End If
            Return False
        End If
        If cmbA079.IsValidated = False Then
            If bFocus Then
                cmbA079.Focus()
            End If
            Return False
        End If

        Return True
    End Function

    Private Sub UpdateValidity()
        IsValidated = Me.CheckParam()
    End Sub

    Private Sub ShowView()
        Dim lbl As String = cmbA001.SelectedString
        ' Only when A001 is 1 does a second line from A076's Strings get added, with the indexes
        ' crossed. A076=0 shows Strings(1), A076=1 shows Strings(0), and other values add nothing.
        If cmbA001.SelectedValue = 1 Then
            Dim prm As INVInfoClass.ParamInfoTbl = Me.GetParam("A076")
            Select Case cmbA076.SelectedValue
                Case 0
                    lbl &= System.Environment.NewLine & prm.Strings(1)
                Case 1
                    lbl &= System.Environment.NewLine & prm.Strings(0)
            End Select
        End If
        lblViewA001.Text = lbl
        lblViewA076.Text = cmbA076.SelectedString
        lblViewA079.Text = cmbA079.SelectedString

        Dim bChecked As Boolean = False
        ' This must stay identical to the pairing in CheckParam. A pair rejected there paints both
        ' summary labels in Manager.ErrorColor; otherwise they return to Lavender.
        Select Case cmbA001.SelectedValue
            Case 3
                bChecked = (cmbA076.SelectedValue = 2)
            Case 6
                bChecked = (cmbA076.SelectedValue = 3)
            Case 10
                bChecked = (cmbA076.SelectedValue = 10)
        End Select

        If bChecked = True Then
            lblViewA001.BackColor = Manager.ErrorColor
            lblViewA076.BackColor = Manager.ErrorColor
        Else
            lblViewA001.BackColor = Color.Lavender
            lblViewA076.BackColor = Color.Lavender
        End If

        ' Unchecked shows "+" then "-"; checked reverses the two signs.
        If chkA077.Checked = False Then
            lblViewSign1.Text = "+"
            lblViewSign2.Text = "-"
        Else
            lblViewSign1.Text = "-"
            lblViewSign2.Text = "+"
        End If
    End Sub

#Region " Control Event Handlers "
    ''' <summary>
    ''' Load is the entry point that performs the first fill.
    ''' </summary>
    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ShowParam()
    End Sub

    Private Sub cmbA001_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbA001.SelectedIndexChanged
        ' A Static local keeps its value between calls. It blocks re-entry if SetValue, ShowView
        ' or UpdateValidity cause this same event to fire again, and Finally clears it even when
        ' one of them throws.
        Static bInEvent As Boolean = False

        If bInEvent = True Then
            Return
        End If

        If mbInitialized = False Then
            Return
        End If

        Try
            bInEvent = True

            ' The value is stored before ShowView so the summary matches it, and validity is
            ' recomputed last.
            SetValue("A001", cmbA001.SelectedValue)
            ShowView()

            UpdateValidity()
        Finally
            bInEvent = False
        End Try
    End Sub

    Private Sub cmbA076_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbA076.SelectedIndexChanged
        Static bInEvent As Boolean = False

        If bInEvent = True Then
            Return
        End If

        If mbInitialized = False Then
            Return
        End If

        Try
            bInEvent = True

            ' Same sequence as the A001 handler. A change here can create or clear a forbidden
            ' A001/A076 pair, which ShowView and UpdateValidity both reflect.
            SetValue("A076", cmbA076.SelectedValue)
            ShowView()

            UpdateValidity()
        Finally
            bInEvent = False
        End Try
    End Sub

    Private Sub cmbA079_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbA079.SelectedIndexChanged
        Static bInEvent As Boolean = False

        If bInEvent = True Then
            Return
        End If

        If mbInitialized = False Then
            Return
        End If

        Try
            bInEvent = True

            SetValue("A079", cmbA079.SelectedValue)
            ShowView()

            UpdateValidity()
        Finally
            bInEvent = False
        End Try
    End Sub

    Private Sub chkA077_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkA077.CheckedChanged
        Static bInEvent As Boolean = False

        If bInEvent = True Then
            Return
        End If

        If mbInitialized = False Then
            Return
        End If

        Try
            bInEvent = True

            ' A077 is stored as a number, 1.0 for checked and 0.0 for unchecked, matching the
            ' nonzero test used when the box is filled.
            If chkA077.Checked = True Then
                SetValue("A077", 1.0)
            Else
                SetValue("A077", 0.0)
            End If

            ShowView()

            UpdateValidity()
        Finally
            bInEvent = False
        End Try
    End Sub

#End Region


End Class
End Namespace
