' Edits one Boolean setting, fast access enable, through a check box, keeping the last stored
' value in mSettingInfo as the baseline. On load, the value is read from the base form's interface
' object and shown on screen. Each check box change compares the screen with the baseline and sets
' EditedFlag, which drives the base form's buttons. Update copies the screen into the baseline and
' writes it out, cancel restores the screen from the baseline, and default clears the check box.
Option Explicit On
Option Strict On

Namespace ControlSetting.Forms.CtrlSettingOpe
''' <summary>
''' 制御設定 操作部フォームコントロール
''' </summary>
''' <remarks></remarks>
''' 
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CtrlSettingOpeForm
    Inherits CtrlSettingBaseForm

#Region "内部変数"
    ''' <summary>
    ''' 操作部 制御設定情報
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Public Structure SettingOpeTbl
        Dim mFastAccess As Boolean ' Fast access enable
    End Structure
    ''' <summary>
    ''' This is the baseline every comparison uses; it stays at the structure default False if no
    ''' interface object was assigned before Load.
    ''' </summary>
    Protected mSettingInfo As SettingOpeTbl
#End Region

#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
#End Region

#Region "オーバーライド用メソッド"
    ''' <summary>
    ''' 設定更新処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' 
    Protected Overrides Function SettingEditUpdate() As Boolean
        Dim ret As Object = False

        ' The base method shows the confirmation dialog, and only OK lets the save continue.
        ret = MyBase.SettingEditUpdate
        If CType(ret, Boolean) = True Then
            ' The copy must come before the write so the write sends the on-screen value; after
            ' the copy, the comparison yields False and the edited flag clears.
            Call GetViewCurrentSetting()
            Call WriteCurrentSetting()
        End If
        Return CType(ret, Boolean)
    End Function

    ''' <summary>
    ''' 取消処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' 
    Protected Overrides Function SettingEditCancel() As Boolean
        Dim ret As Object = False

        ret = MyBase.SettingEditCancel
        If CType(ret, Boolean) = True Then
            ' The screen reverts to the baseline, and SetViewCurrentSetting then clears the edited
            ' flag.
            Call SetViewCurrentSetting()
        End If
        Return CType(ret, Boolean)
    End Function

    ''' <summary>
    ''' 初期設定更新処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' 
    Protected Overrides Function SettingSetDefault() As Boolean
        Dim ret As Object = False

        ret = MyBase.SettingSetDefault
        If CType(ret, Boolean) = True Then
            Call SetViewDefaultSetting()
            ' Example: if the stored value is True, the default clears the box, the values now
            ' differ, and EditedFlag becomes True, so update and cancel stay enabled until the
            ' user saves or cancels.
            Me.EditedFlag = CompareCurrentSettingToEdit()
        End If
        Return CType(ret, Boolean)
    End Function
#End Region

#Region "内部処理用メソッド"
    ''' <summary>
    ''' 操作部対象の制御設定情報を取得する｡
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Protected Overridable Sub ReadCurrentSetting()
        If (Me.mFdtInterfaceImpl IsNot Nothing) Then
            ' CBool converts the interface value to Boolean before it is stored in the baseline.
            Me.mSettingInfo.mFastAccess = CBool(Me.mFdtInterfaceImpl.ParamFastAccessEnable)
        End If
    End Sub

    ''' <summary>
    ''' 操作部対象の制御設定情報を書き込む｡
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Protected Overridable Sub WriteCurrentSetting()
        If (Me.mFdtInterfaceImpl IsNot Nothing) Then
            ' When no interface object exists, nothing is written, but the caller has already
            ' updated the baseline.
            Me.mFdtInterfaceImpl.ParamFastAccessEnable = Me.mSettingInfo.mFastAccess
        End If
    End Sub

    ''' <summary>
    ''' 操作部対象の制御設定を画面に反映する｡
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Protected Overridable Sub SetViewCurrentSetting()
        ' Changing Checked raises CheckedChanged, which recomputes EditedFlag; the explicit
        ' recompute below still runs when the value was already equal and no event fires.
        Me.CheckBoxFastAccess.Checked = Me.mSettingInfo.mFastAccess
        ' Update forces the check box to repaint immediately.
        Me.CheckBoxFastAccess.Update()
        Me.EditedFlag = Me.CompareCurrentSettingToEdit()
    End Sub

    ''' <summary>
    ''' 画面の制御設定を取得する｡
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Protected Overridable Sub GetViewCurrentSetting()
        Me.mSettingInfo.mFastAccess = Me.CheckBoxFastAccess.Checked
        Me.EditedFlag = Me.CompareCurrentSettingToEdit()
    End Sub

    ''' <summary>
    ''' 操作部制御設定の初期値を画面に反映する｡
    ''' </summary>
    ''' <remarks></remarks>
    ''' 
    Protected Overridable Sub SetViewDefaultSetting()
        'インバータの初期値を設定
        Me.CheckBoxFastAccess.Checked = False

        ' Repainting and then recomputing makes the result reflect the new default against the
        ' unchanged baseline.
        Me.CheckBoxFastAccess.Update()
        Me.EditedFlag = Me.CompareCurrentSettingToEdit()
    End Sub

    ''' <summary>
    ''' 操作部対象の制御設定現在値と画面の制御設定を比較する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' 
    Protected Overridable Function CompareCurrentSettingToEdit() As Boolean
        ' The result is True only when the screen differs from the baseline; for example, a stored
        ' False with the box checked gives True.
        Dim ret As Boolean = False

        'FastAccessの比較
        If (Me.mSettingInfo.mFastAccess = CheckBoxFastAccess.Checked) Then
        Else
            ret = True
        End If

        Return ret
    End Function
#End Region

#Region "イベントハンドラ"
    ''' <summary>
    ''' フォームロード時に制御設定の読み込みと画面設定反映を実施する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' 
    Private Sub CtrlSettingOpeForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The read must come first so the check box shows the stored value rather than the
        ' structure default.
        Call Me.ReadCurrentSetting()
        Call Me.SetViewCurrentSetting()
    End Sub

    ''' <summary>
    ''' チェックボックスに値が反映されたときの処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    ''' 
    Private Sub CheckBoxFastAccess_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxFastAccess.CheckedChanged
        ' Toggling back to the original value makes the comparison False again, so checking and
        ' then unchecking the box disables update and cancel.
        Me.EditedFlag = Me.CompareCurrentSettingToEdit
    End Sub
#End Region

End Class

End Namespace
