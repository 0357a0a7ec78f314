' Edits three parameters, A141 to A143, each through a combo box with a name label, and mirrors
' the selections in a small view of two labels and a circle showing an operator sign. ShowParam
' loads labels and initial values, then sets mbInitialized, which opens the gate for ParamChanged
' and the three selection handlers. User selections go out through SetValue, outside changes come
' in through ParamChanged, and both paths end in UpdateValidity, which stores CheckParam's result
' into IsValidated.
Imports Draviria.Inverter.Wizard.Controls

Namespace Wizard.Forms.PID
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class InputTab5
    Inherits BaseEditControl

#Region "Member Variable"
    ''' <summary>
    ''' Stays False until ShowParam has filled the combos, so selection events raised while they
    ''' load are dropped instead of being written back through SetValue.
    ''' </summary>
    Private mbInitialized As Boolean = False
#End Region

#Region "Constructor"
    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        ' 이 호출은 디자이너에 필요합니다.
        InitializeComponent()

    End Sub
#End Region

#Region "Event Handling"

    ''' <summary>
    ''' The getter ignores the stored base value and re-runs CheckParam on every read; only the
    ''' setter reaches the base.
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
    ''' The flag is set only after the three combos are filled, so their selection handlers exit
    ''' during loading.
    ''' </summary>
    Public Overrides Sub ShowParam()
        ShowA141(True)
        ShowA142(True)
        ShowA143(True)
        UpdateValidity()
        mbInitialized = True
        ShowView()
    End Sub

    ''' <summary>
    ''' Focuses the first invalid combo and reports the result; the values themselves were already
    ''' stored by the selection handlers.
    ''' </summary>
    Public Overrides Function UpdateParam() As Boolean
        Return CheckParam(True)
    End Function

    ''' <summary>
    ''' Reloads only the parameters named in e, with bInitialize False so the name labels are left
    ''' as they are.
    ''' </summary>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        If Not mbInitialized Then Exit Sub

        If e.Contains("A141") Then
            ShowA141(False)
        End If
        If e.Contains("A142") Then
            ShowA142(False)
        End If
        If e.Contains("A143") Then
            ShowA143(False)
        End If
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' With bInitialize True the name label is set and EnumValueKind.UserValue is passed as the
    ''' initial kind; with False, EnumValueKind.None is passed.
    ''' </summary>
    Private Sub ShowA141(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A141")
        Dim eIniKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblA141Name.Text = oParam.GetNameLabel()
            eIniKind = EnumValueKind.UserValue
        End If

        cmbA141.SetParam(oParam, eIniKind, Nothing)
    End Sub

    Private Sub ShowA142(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A142")
        Dim eIniKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblA142Name.Text = oParam.GetNameLabel()
            eIniKind = EnumValueKind.UserValue
        End If

        cmbA142.SetParam(oParam, eIniKind, Nothing)
    End Sub

    Private Sub ShowA143(Optional ByVal bInitialize As Boolean = True)
        Dim oParam As INVInfoClass.ParamInfoTbl = GetParam("A143")
        Dim eIniKind As EnumValueKind = EnumValueKind.None
        If bInitialize Then
            lblA143Name.Text = oParam.GetNameLabel()
            eIniKind = EnumValueKind.UserValue
        End If

        cmbA143.SetParam(oParam, eIniKind, Nothing)
    End Sub

    Private Sub ShowView()
        lblViewA141.Text = cmbA141.SelectedString
        lblViewA142.Text = cmbA142.SelectedString
        ShowViewA143()
    End Sub

    ''' <summary>
    ''' Maps A143's value 0, 1 or 2 to "+", "-" or "*"; for example a value of 1 shows "-", and any
    ''' other value blanks the circle.
    ''' </summary>
    Private Sub ShowViewA143()
        Select Case cmbA143.SelectedValue
            Case 0
                cirViewA143.LabelText = "+"
            Case 1
                cirViewA143.LabelText = "-"
            Case 2
                cirViewA143.LabelText = "*"
            Case Else
                cirViewA143.LabelText = ""
        End Select
    End Sub


    ''' <summary>
    ''' Checks in the fixed order A141, A142, A143 and stops at the first failure, so if A142 and
    ''' A143 are both invalid only A142 gets focus.
    ''' </summary>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        If Not cmbA141.IsValidated Then
            If bFocus Then
                cmbA141.Focus()
            End If
            Return False
        End If
        If Not cmbA142.IsValidated Then
            If bFocus Then
                cmbA142.Focus()
            End If
            Return False
        End If
        If Not cmbA143.IsValidated Then
            If bFocus Then
                cmbA143.Focus()
            End If
            Return False
        End If

        Return True
    End Function

    Private Sub UpdateValidity()
        IsValidated = CheckParam()
    End Sub
#End Region

    Private Sub cmbA141_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbA141.SelectedIndexChanged
        ' A Static local keeps its value between calls, so if SetValue leads back into this
        ' handler the nested call exits; Finally clears it even when SetValue throws.
        Static mbIgnoreA141 As Boolean = False
        If mbIgnoreA141 Then Exit Sub
        If Not mbInitialized Then Exit Sub

        Try
            mbIgnoreA141 = True

            SetValue("A141", cmbA141.SelectedValue)

            lblViewA141.Text = cmbA141.SelectedString

            UpdateValidity()
        Finally
            mbIgnoreA141 = False
        End Try
    End Sub

    Private Sub cmbA142_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbA142.SelectedIndexChanged
        Static mbIgnoreA142 As Boolean = False
        If mbIgnoreA142 Then Exit Sub
        If Not mbInitialized Then Exit Sub

        Try
            mbIgnoreA142 = True

            SetValue("A142", cmbA142.SelectedValue)

            lblViewA142.Text = cmbA142.SelectedString

            UpdateValidity()
        Finally
            mbIgnoreA142 = False
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as the other two handlers, but the view is refreshed through ShowViewA143 to
    ''' show the operator sign.
    ''' </summary>
    Private Sub cmbA143_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbA143.SelectedIndexChanged
        Static mbIgnoreA143 As Boolean = False
        If mbIgnoreA143 Then Exit Sub
        If Not mbInitialized Then Exit Sub

        Try
            mbIgnoreA143 = True

            SetValue("A143", cmbA143.SelectedValue)

            ShowViewA143()


            UpdateValidity()
        Finally
            mbIgnoreA143 = False
        End Try
    End Sub
End Class
End Namespace
