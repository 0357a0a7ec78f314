' Provides a base settings dialog with update, cancel and reset-to-default buttons. Each button
' asks for OK/Cancel confirmation in a message box, and closing the form is held back while edits
' are pending. Derived forms override the overridable Setting* functions, ImplOnLoad and
' ImplOnClosing, and the private Load, FormClosing and button Click handlers route into those
' overrides. Two pieces of state are shared. mFdtInterfaceImpl must be assigned before Load for
' the device name to appear. mEditedFlag's setter re-evaluates button enablement, so update and
' cancel can be clicked only while edits exist.
Option Explicit On
Option Strict On

Imports System.Windows.Forms

Namespace ControlSetting.Forms
''' <summary>
''' 制御設定ユーザコントロール基本フォームクラス
''' </summary>
''' <remarks></remarks>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CtrlSettingBaseForm
    Inherits System.Windows.Forms.Form

    '''-----------------------------------------------------------------------
    '''<summary>蓄積情報/FDT通信クラス用ブリッジクラス</summary>
    '''-----------------------------------------------------------------------
    Friend mFdtInterfaceImpl As FdtInterfaceImpl = Nothing

    '''-----------------------------------------------------------------------
    '''<summary>蓄積情報/FDT通信クラス用ブリッジクラス設定プロパティ</summary>
    '''-----------------------------------------------------------------------
    Friend WriteOnly Property FdtInterface() As FdtInterfaceImpl
        Set(ByVal value As FdtInterfaceImpl)
            ' This is the only access path in the property, since it has no getter; derived
            ' classes read the Friend field mFdtInterfaceImpl directly.
            mFdtInterfaceImpl = value
        End Set
    End Property

    '''-----------------------------------------------------------------------
    '''<summary>編集中フラグ</summary>
    '''-----------------------------------------------------------------------
    Private mEditedFlag As Boolean = False

    '''-----------------------------------------------------------------------
    '''<summary>コンストラクタ</summary>
    '''-----------------------------------------------------------------------
    Public Sub New()
        InitializeComponent()
    End Sub

    '''-----------------------------------------------------------------------
    '''<summary>編集中フラグ操作プロパティ</summary>
    '''-----------------------------------------------------------------------
    Protected Property EditedFlag() As Boolean
        Get
            Return mEditedFlag
        End Get
        Set(ByVal value As Boolean)
            mEditedFlag = value
            ' Every assignment re-runs the enablement logic, even when the value does not change,
            ' so the buttons always match the flag after any set.
            Call UpdateButtonState()
        End Set
    End Property

    '''-----------------------------------------------------------------------
    '''<summary>
    '''設定更新ボタン押下時アクション(デフォルト実装)
    '''</summary>
    '''<remarks>
    '''フォーム派生先クラス側で本メソッドをoverride実装し、更新アクション記述を行う。
    '''処理成功時:True 処理失敗時:False　を返すこと
    '''</remarks>
    '''-----------------------------------------------------------------------
    Protected Overridable Function SettingEditUpdate() As Boolean
        ' With the default True, a form that does not override this treats OK as success; derived
        ' overrides call this first and do their real work only when it returns True.
        Dim ret As Boolean = True

        ' The resource text stores line breaks as the two characters backslash and n, and Replace
        ' turns them into real line breaks before the dialog is shown.
        Dim msg As String = My.Resources.Strings.CtrlSettingConfirmUpdateMessage.Replace("\n", Environment.NewLine)
        If MessageBox.Show(msg, Me.Text, MessageBoxButtons.OKCancel, _
                                MessageBoxIcon.Question) = DialogResult.Cancel Then
            ' Returning False on Cancel tells an override to skip saving.
            ret = False
        End If
        Return ret
    End Function

    '''-----------------------------------------------------------------------
    '''<summary>
    '''設定取消ボタン押下時アクション(デフォルト実装)
    '''</summary>
    '''<remarks>
    '''フォーム派生先クラス側で本メソッドをoverride実装し、取消アクション記述を行う。
    '''処理成功時:True 処理失敗時:False　を返すこと
    '''</remarks>
    '''-----------------------------------------------------------------------
    Protected Overridable Function SettingEditCancel() As Boolean
        Dim ret As Boolean = True

        ' This uses the same edit-discard confirmation text as ImplOnClosing.
        Dim msg As String = My.Resources.Strings.CtrlSettingConfirmEditEraseMessage.Replace("\n", Environment.NewLine)
        If MessageBox.Show(msg, Me.Text, MessageBoxButtons.OKCancel, _
                                MessageBoxIcon.Question) = DialogResult.Cancel Then
            ' Returning False on Cancel lets an override keep the edited values on screen instead
            ' of reverting them.
            ret = False
        End If
        Return ret
    End Function

    '''-----------------------------------------------------------------------
    '''<summary>
    '''設定初期化ボタン押下時アクション(デフォルト実装)
    '''</summary>
    '''<remarks>
    '''フォーム派生先クラス側で本メソッドをoverride実装し、初期化アクション記述を行う。
    '''処理成功時:True 処理失敗時:False　を返すこと
    '''</remarks>
    '''-----------------------------------------------------------------------
    Protected Overridable Function SettingSetDefault() As Boolean
        Dim ret As Boolean = True

        ' The default-value confirmation message goes through the same newline conversion as the
        ' other dialogs.
        Dim msg As String = My.Resources.Strings.CtrlSettingConfirmSetDefaultValueMessage.Replace("\n", Environment.NewLine)
        If MessageBox.Show(msg, Me.Text, MessageBoxButtons.OKCancel, _
                                MessageBoxIcon.Question) = DialogResult.Cancel Then
            ' Returning False on Cancel tells an override not to apply default values.
            ret = False
        End If
        Return ret
    End Function

    '''-----------------------------------------------------------------------
    '''<summary>
    '''フォームのOnload処理(デフォルト実装)
    '''</summary>
    '''<remarks>
    '''フォーム派生先クラス側で本メソッドをoverride実装し、フォームのOnloadの振る舞いを
    '''定義する。
    '''</remarks>
    '''-----------------------------------------------------------------------
    Protected Overridable Sub ImplOnLoad(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Without an interface object, the label keeps whatever text the designer gave it.
        If mFdtInterfaceImpl IsNot Nothing Then
            LabelModelName.Text = mFdtInterfaceImpl.DeviceName
        End If
        ' This sets the initial button state from mEditedFlag, which is False unless a derived
        ' class changed it, so update and cancel start disabled.
        Call UpdateButtonState()
    End Sub

    '''-----------------------------------------------------------------------
    '''<summary>
    '''フォームのFormClosing処理(デフォルト実装)
    '''</summary>
    '''<remarks>
    '''フォーム派生先クラス側で本メソッドをoverride実装し、フォームのFormClosingイベント
    '''処理を定義する。
    ''' 例：フォームクロージング抑制の場合、Trueをセットして本関数から戻る
    '''</remarks>
    '''-----------------------------------------------------------------------
    Protected Overridable Function ImplOnClosing() As Boolean
        ' False lets the form close; the FormClosing handler assigns this value directly to
        ' e.Cancel.
        Dim ret As Boolean = False

        ' With no pending edits, no dialog appears and the close goes ahead.
        If mEditedFlag Then
            'フォームクロージング保留メッセージを出力し、クロージングをキャンセルする
            Dim msg As String = My.Resources.Strings.CtrlSettingConfirmEditEraseMessage.Replace("\n", Environment.NewLine)
            If MessageBox.Show(msg, Me.Text, MessageBoxButtons.OKCancel, _
                                    MessageBoxIcon.Question) = DialogResult.Cancel Then
                ' True cancels the close so the unsaved edits stay on screen.
                ret = True
            End If
        End If
        Return ret
    End Function

#Region "ダイアログ表示中のメニュー抑制制御(動的)"
    '''-----------------------------------------------------------------------
    '''<summary>
    '''更新・キャンセルボタン押下状態の更新
    '''</summary>
    '''-----------------------------------------------------------------------
    Private Sub UpdateButtonState()
        If mEditedFlag Then
            'ボタンを使用可能状態にする
            Me.ButtonEditUpdate.Enabled = True
            Me.ButtonEditCancel.Enabled = True
            Me.ButtonSetDefault.Enabled = True
        Else
            'ボタンを使用不能状態にする
            Me.ButtonEditUpdate.Enabled = False
            Me.ButtonEditCancel.Enabled = False
            ' Reset-to-default is enabled in both branches, so defaults can be applied even when
            ' nothing has been edited.
            Me.ButtonSetDefault.Enabled = True
        End If
    End Sub
#End Region

#Region "画面項目設定"
    '''-----------------------------------------------------------------------
    '''<summary>
    '''ユーザコントロール基本ロード時イベントハンドラ。派生クラスで適宜実装する.
    '''</summary>
    '''-----------------------------------------------------------------------
    Private Sub CtrlSettingBaseForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Because ImplOnLoad is overridable, a derived override decides the load behavior and can
        ' call MyBase to keep the label and button setup.
        Call ImplOnLoad(sender, e)  'コールバック関数を呼び出し
    End Sub

    '''-----------------------------------------------------------------------
    '''<summary>
    '''ユーザコントロール基本フォームクロージング時イベントハンドラ。派生クラスで適宜
    '''実装する.
    '''</summary>
    '''-----------------------------------------------------------------------
    Private Sub CtrlSettingBaseForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The override's result decides whether the close is cancelled; for example, a pending
        ' edit plus Cancel in the dialog gives True and the form stays open.
        e.Cancel = ImplOnClosing()
    End Sub

    '''-----------------------------------------------------------------------
    '''<summary>
    '''編集結果更新ボタン押下時イベントハンドラ
    '''</summary>
    '''-----------------------------------------------------------------------
    Private Sub ButtonEditUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEditUpdate.Click
        ' This dispatches to the derived override, which confirms and saves; the handler does not
        ' use the Boolean result.
        SettingEditUpdate()
    End Sub

    '''-----------------------------------------------------------------------
    '''<summary>
    '''編集内容破棄ボタン押下時イベントハンドラ
    '''</summary>
    '''-----------------------------------------------------------------------
    Private Sub ButtonEditCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonEditCancel.Click
        ' This dispatches to the derived override, which confirms and restores the stored values
        ' on screen.
        SettingEditCancel()
    End Sub

    '''-----------------------------------------------------------------------
    '''<summary>
    '''初期設定値反映ボタン押下時イベントハンドラ
    '''</summary>
    '''-----------------------------------------------------------------------
    Private Sub ButtonSetDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSetDefault.Click
        ' This dispatches to the derived override, which confirms and applies the default values
        ' to the screen.
        SettingSetDefault()
    End Sub
#End Region
End Class
End Namespace
