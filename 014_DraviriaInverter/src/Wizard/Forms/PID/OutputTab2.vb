' Edits a single inverter parameter, A075, through the nudA075 up-down control on a tab derived
' from BaseEditControl. ShowParam fills the label, control and unit text, then marks the tab
' initialized. After that, user edits are written back through SetValue. External changes to A075
' arrive via ParamChanged and refresh the control. Validity always comes from nudA075's own
' IsValidated state.
Imports Draviria.Inverter.Wizard

Namespace Wizard.Forms.PID
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class OutputTab2
    Inherits BaseEditControl

    Private mbInitialized As Boolean = False

    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
    End Sub

    Public Overrides Property IsValidated() As Boolean
        Get
            ' The getter ignores the stored flag and re-checks nudA075 on every read, while the
            ' setter only stores the value in the base class.
            Return CheckParam()
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property

    ' パラメータの値から画面表示を行う
    Public Overrides Sub ShowParam()
        ShowA075()

        ' Set after the first display so that ValueChanged events raised while the control is
        ' being filled are not written back as edits.
        mbInitialized = True
        UpdateValidity()
    End Sub

    ' 画面表示の値をパラメータに反映する
    Public Overrides Function UpdateParam() As Boolean
        ' No value is copied here, because edits were already pushed by the change handler, so
        ' this only validates and moves focus to an invalid control.
        Return CheckParam(True)
    End Function

    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        ' 初期化完了前は処理をしない
        If mbInitialized = False Then Exit Sub

        If e.Contains("A075") = True Then
            ' Passing False keeps the name label and uses EnumValueKind.None, refreshing only the
            ' value and the unit text.
            ShowA075(False)
        End If

        UpdateValidity()
    End Sub

#Region "A075(PID アナログ出力最大値)"
    Private Sub ShowA075(Optional ByVal bInitialize As Boolean = True)
        Dim t As INVInfoClass.ParamInfoTbl
        t = GetParam("A075")
        Dim eKind As EnumValueKind = EnumValueKind.None

        ' Initialize
        If bInitialize = True Then
            lblA075Name.Text = t.GetNameLabel()
            eKind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudA075, t, eKind, True)
        lblA075Unit.Text = t.GetUnitRangeString(1, Nothing, True)
    End Sub

    ' Checkbox and Editbox and ComboBox -------------------------
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        If nudA075.IsValidated = False Then
            If bFocus = True Then
                nudA075.Focus()
            End If
            Return False
        End If

        Return True
    End Function

    Private Sub UpdateValidity()
        IsValidated = CheckParam()
    End Sub
#End Region

#Region "A075(アナログ出力最大値%) Change Event"
    Private Sub nudA075_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles nudA075.ValueChanged
        ' This static flag ignores a nested ValueChanged raised while SetValue runs. Finally
        ' clears it even if SetValue throws.
        Static mbSetValue As Boolean = False
        If mbSetValue = True Then Exit Sub
        If mbInitialized = False Then Exit Sub

        Try
            mbSetValue = True
            SetValue("A075", Convert.ToDouble(nudA075.Value))
            UpdateValidity()
        Finally
            mbSetValue = False
        End Try
    End Sub
#End Region

End Class
End Namespace
