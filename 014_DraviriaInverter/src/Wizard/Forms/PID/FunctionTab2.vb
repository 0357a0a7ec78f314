' Edits three inverter parameters, A156, A157 and b091, on a tab built on BaseEditControl, using
' two up-down controls and one combo box. ShowParam loads each control from GetParam and then sets
' mbInitialized, which lets the change handlers start writing user edits back through SetValue.
' ParamChanged refreshes only the controls whose parameter names appear in the event, and only
' once ShowParam has run. CheckParam recomputes validity after every load, refresh and edit.
' UpdateParam runs the same check and also moves focus to the first invalid control.
Imports Draviria.Inverter.Wizard.Controls
'****************************************************************************************************
'* FunctionTab2.vb
'****************************************************************************************************
'*
'* <機能>
'*     PID機能編集コントロールクラス。  
'*
'****************************************************************************************************
Namespace Wizard.Forms.PID
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class FunctionTab2
    Inherits BaseEditControl

#Region "変数"

    ''' <summary>初期化済フラグ</summary>
    Private mbInitialized As Boolean = False

#End Region

#Region "コンストラクタ"

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Public Sub New(ByVal oDataAccess As DataAccess)
        MyBase.New(oDataAccess)

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

#End Region

#Region "プロパティ"

    ''' <summary>
    ''' 入力の正当性を取得します。
    ''' </summary>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Public Overrides Property IsValidated() As Boolean
        Get
            ' The getter never reads the stored base value but reruns CheckParam on each call, so
            ' it reflects the current control states; the setter only forwards to the base.
            Return CheckParam()
        End Get
        Set(ByVal value As Boolean)
            MyBase.IsValidated = value
        End Set
    End Property

#End Region

#Region "パラメータ更新処理"

    ''' <summary>
    ''' パラメータの表示処理を行います。
    ''' </summary>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Public Overrides Sub ShowParam()
        ShowA156()
        ShowA157()
        Showb091()
        ' Set only after all three controls are filled, so change events raised while loading are
        ' ignored; UpdateValidity then publishes the initial validity.
        mbInitialized = True
        UpdateValidity()
    End Sub

    ''' <summary>
    ''' パラメータの更新処理を行います。
    ''' </summary>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Public Overrides Function UpdateParam() As Boolean
        ' Passing True moves focus to the first invalid control, so a False result leaves the user
        ' on the field that needs correcting.
        Return CheckParam(True)
    End Function

    ''' <summary>
    ''' 編集対象パラメータ変更処理を行います。
    ''' </summary>
    ''' <param name="e">パラメータ変更イベント情報</param>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Public Overrides Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        ' Change notifications that arrive before the first ShowParam are dropped, because the
        ' controls have not been populated yet.
        If Not mbInitialized Then
            Exit Sub
        End If
        If e.Contains("A156") Then
            ' Passing False leaves the name label as already set and hands EnumValueKind.None
            ' rather than UserValue to SetUpDownControl.
            ShowA156(False)
        End If
        If e.Contains("A157") Then
            ShowA157(False)
        End If
        If e.Contains("b091") Then
            Showb091(False)
        End If
        UpdateValidity()

    End Sub

    ''' <summary>
    ''' A156パラメータ(PIDスケール変換値)の表示処理を行います。
    ''' </summary>
    ''' <param name="bInitialize">初期設定フラグ</param>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Private Sub ShowA156(Optional ByVal bInitialize As Boolean = True)
        Dim oInfo As INVInfoClass.ParamInfoTbl
        Dim eValueKind As EnumValueKind

        oInfo = GetParam("A156")

        eValueKind = EnumValueKind.None

        ' On the first display the name label is written and the control is loaded with the user
        ' value; on refreshes eValueKind stays None.
        If bInitialize = True Then
            lblA156Name.Text = oInfo.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudA156, oInfo, eValueKind, True)
        lblA156Unit.Text = oInfo.GetUnitRangeString(1, Nothing, True)
    End Sub

    ''' <summary>
    ''' A157パラメータ(PIDスケール表示桁数)の表示処理を行います。
    ''' </summary>
    ''' <param name="bInitialize">初期設定フラグ</param>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Private Sub ShowA157(Optional ByVal bInitialize As Boolean = True)
        Dim oInfo As INVInfoClass.ParamInfoTbl
        Dim eValueKind As EnumValueKind

        oInfo = GetParam("A157")

        eValueKind = EnumValueKind.None

        If bInitialize = True Then
            lblA157Name.Text = oInfo.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        Manager.SetUpDownControl(nudA157, oInfo, eValueKind, True)
        lblA157Unit.Text = oInfo.GetUnitRangeString(1, Nothing, True)
    End Sub
    ''' <summary>
    ''' b091パラメータ(PID動作選択)の表示処理を行います。
    ''' </summary>
    ''' <param name="bInitialize">初期設定フラグ</param>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Private Sub Showb091(Optional ByVal bInitialize As Boolean = True)
        Dim oInfo As INVInfoClass.ParamInfoTbl
        Dim eValueKind As EnumValueKind

        oInfo = GetParam("b091")
        eValueKind = EnumValueKind.None

        If bInitialize = True Then
            lblb091Name.Text = oInfo.GetNameLabel()
            eValueKind = EnumValueKind.UserValue
        End If

        ' Unlike the up-down controls, which are set through Manager, the combo box takes the
        ' parameter info directly through its own SetParam.
        cmbb091.SetParam(oInfo, eValueKind, Nothing)

    End Sub

#End Region

#Region "パラメータ検証処理"

    ''' <summary>
    ''' パラメータの検証処理を行います。
    ''' </summary>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Private Function CheckParam(Optional ByVal bFocus As Boolean = False) As Boolean
        ' Controls are checked in the order A156, A157, b091, and the first invalid one ends the
        ' check. For example, if nudA156 is valid and nudA157 is invalid, the result is False,
        ' focus goes to nudA157 when requested, and cmbb091 is never examined.
        If Not nudA156.IsValidated Then
            If bFocus Then
                nudA156.Focus()
            End If
            Return False
        End If

        If Not nudA157.IsValidated Then
            If bFocus Then
                nudA157.Focus()
            End If
            Return False
        End If

        If Not cmbb091.IsValidated Then
            If bFocus Then
                cmbb091.Focus()
            End If
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' 入力条件を更新します。
    ''' </summary>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Private Sub UpdateValidity()
        ' Assigning through the overridden property passes the freshly computed result to the base
        ' IsValidated setter.
        IsValidated = CheckParam()
    End Sub

#End Region

#Region "イベント処理"

    ''' <summary>
    ''' nudA156ValueChangedイベント
    ''' </summary>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Private Sub nudA156_ValueChanged( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles nudA156.ValueChanged

        ' A Static local keeps its value between calls for this instance, so if ValueChanged fires
        ' again while SetValue or UpdateValidity is still running, the handler returns at once
        ' instead of writing A156 a second time.
        Static bChanging As Boolean = False
        If bChanging Then
            Exit Sub
        End If
        If Not mbInitialized Then
            Exit Sub
        End If
        Try
            bChanging = True
            ' The up-down control's Decimal value is converted to Double before it is stored under
            ' A156.
            SetValue("A156", CDbl(nudA156.Value))

            UpdateValidity()

        Finally
            ' Reset in Finally so that an exception from SetValue does not leave this handler
            ' blocked for good.
            bChanging = False
        End Try

    End Sub

    ''' <summary>
    ''' nudA157ValueChangedイベント
    ''' </summary>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Private Sub nudA157_ValueChanged( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles nudA157.ValueChanged

        ' Same reentry guard as the A156 handler, kept separately for A157.
        Static bChanging As Boolean = False
        If bChanging Then
            Exit Sub
        End If
        If Not mbInitialized Then
            Exit Sub
        End If
        Try
            bChanging = True
            SetValue("A157", CDbl(nudA157.Value))

            UpdateValidity()

        Finally
            bChanging = False
        End Try

    End Sub
	
    ''' <summary>
    ''' cmbb091_SelectedIndexChangedイベント
    ''' </summary>
    ''' <remarks>
    ''' <para>作成情報：2008.01.01</para>
    ''' </remarks>
    Private Sub cmbb091_SelectedIndexChanged( _
            ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles cmbb091.SelectedIndexChanged

        ' Same reentry and initialization guards as the up-down handlers, applied to the combo box
        ' selection.
        Static bChanging As Boolean = False
        If bChanging Then
            Exit Sub
        End If
        If Not mbInitialized Then
            Exit Sub
        End If
        Try
            bChanging = True
            ' The selected value is passed as it stands, with no numeric conversion, unlike the
            ' two up-down handlers.
            SetValue("b091", cmbb091.SelectedValue)

            UpdateValidity()

        Finally
            bChanging = False
        End Try

    End Sub

#End Region

End Class
End Namespace
