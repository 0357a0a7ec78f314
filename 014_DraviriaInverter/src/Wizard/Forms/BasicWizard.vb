Namespace Wizard.Forms
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class BasicWizard
    Inherits Draviria.Inverter.Wizard.Forms.BaseWizard


    Public Sub New(ByVal oInterface As FdtInterfaceImpl)
        MyBase.New(oInterface)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

    Private meCurrentPage As EnumCurrentPage

    ''' <summary>
    ''' True by default, so any close other than a finished Complete asks for confirmation.
    ''' </summary>
    Private mbConfirmFormClosing As Boolean = True

    ''' <summary>
    ''' The order matches stepItem1 to stepItem5, and each page is one step of the wizard.
    ''' </summary>
    Private Enum EnumCurrentPage
        DriveInstruct
        InputSignal
        LimitFrequency
        AccelDecelTime
        OutputSignal
    End Enum

    ''' <summary>
    ''' フォームロード
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BasicWizard_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'トランザクション (更新)をスタートさせる
        BeginTrans()
        'インスタンスをインスタンス化する
        CurrentControl = New DriveInstruct(moDataAccess)
        'ヘッダー部に表示するStep Numberを「1.運転指示」 とする
        meCurrentPage = EnumCurrentPage.DriveInstruct
        '戻るボタンを無効に設定する
        btnBack.Enabled = False
        'ステップ項目にてStep Number 1を Active にする
        stepItem1.IsActive = True

    End Sub

    ''' <summary>
    ''' ユーザーコントロールにパラメータを反映する
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Overrides Sub OnControlValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs)

        ' Complete follows validity on every page. Next never turns on from here on the last page,
        ' because there is no later step.
        Me.btnComplete.Enabled = e.Valid
        If meCurrentPage <> EnumCurrentPage.OutputSignal Then
            Me.btnNext.Enabled = e.Valid
        End If

    End Sub

    ''' <summary>
    ''' 戻るボタンのクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'トランザクション (更新)をロールバックする
        Rollback(True)
        'カーソルをWaitカーソルに変更する
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        '前のWizardのページに戻る
        ShowBackPage()
        'カーソルを既定のカーソルに変更する
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' 次へボタンのクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' If the page rejects its values, nothing is committed and the page does not change.
        If Not CurrentControl.UpdateParam() Then
            Exit Sub
        End If
        'トランザクション(更新)コミットする
        Commit(True)
        'カーソルをWaitカーソルに変更する
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        '次のWizardのページに進む
        ShowNextWizardStep()
        'カーソルを既定のカーソルに変更する
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' 完了ボタンのクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub btnComplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' If the page rejects its values, nothing is committed and the user stays on the page.
        If Not CurrentControl.UpdateParam() Then
            Exit Sub
        End If
        'トランザクション(更新)コミットする
        Commit(True)

        ' These parameter codes are passed to ShowResult for the confirmation list. A code missing
        ' here is not listed there.
        Dim lstChangedParam As New List(Of String)
        lstChangedParam.AddRange(New String() {"A001", "A002", _
                                               "C001", "C002", "C003", "C004", "C005", "C006", "C007", _
                                               "A141", "A142", "A143", "C011", "C012", "C013", "C014", "C015", "C016", "C017", _
                                               "A003", "A004", "A020", "A061", "A062", "F002", "F003", _
                                               "A092", "A093", "A094", "A095", "A096", _
                                               "C021", "C022", "C026", "C031", "C032", "C036", "C028", _
                                               "C106", "C109", _
                                               "C027", "C105", "C030"})

        ' C047 is listed only when that parameter is visible.
        If GetParam("C047").Visible Then
            lstChangedParam.Add("C047")
        End If

        ' If the user declines the result list, the wizard stays open. The steps already committed
        ' stay committed.
        If Not Manager.ShowResult(moDataAccess.moEditingInfo, lstChangedParam.ToArray) Then
            Exit Sub
        End If

        'カーソルをWaitカーソルに変更する
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' This is the form's own UpdateParam, not the page's. It runs only after the user accepts
        ' the changed list.
        UpdateParam()
        'カーソルを既定のカーソルに変更する
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ' Cleared before Close so OnFormClosing skips the cancel question.
        mbConfirmFormClosing = False
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    ''' <summary>
    ''' キャンセルボタンのクリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The confirmation for leaving is asked in OnFormClosing, so the close box and this button
        ' behave the same.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Back Pageへ行く
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowBackPage()
        ' DBNull.Value is not a BaseEditControl, so the cast below works only from a page that has
        ' a case here. The Back button is disabled on the first page.
        Dim oControl As Object = System.DBNull.Value

        ' Each case builds the previous page's control, moves meCurrentPage back one, and moves
        ' the active step item with it.
        Select Case meCurrentPage
            Case EnumCurrentPage.InputSignal
                '↑ CurrentPage
                oControl = New Draviria.Inverter.Wizard.Forms.DriveInstruct(moDataAccess)
                meCurrentPage = EnumCurrentPage.DriveInstruct
                '↓ CurrentPage
                'ステップ項目にて Step Number 1 を Active にする
                stepItem1.IsActive = True
                'ステップ項目にて Step Number 2 を Active 解除にする
                stepItem2.IsActive = False
            Case EnumCurrentPage.LimitFrequency
                '↑ CurrentPage
                oControl = New Draviria.Inverter.Wizard.Forms.InputSignal(moDataAccess)
                meCurrentPage = EnumCurrentPage.InputSignal
                '↓ CurrentPage
                'ステップ項目にて Step Number 2 を Active にする
                stepItem2.IsActive = True
                'ステップ項目にて Step Number 3 を Active 解除にする
                stepItem3.IsActive = False
            Case EnumCurrentPage.AccelDecelTime
                '↑ CurrentPage
                oControl = New Draviria.Inverter.Wizard.Forms.LimitFrequency(moDataAccess)
                meCurrentPage = EnumCurrentPage.LimitFrequency
                '↓ CurrentPage
                'ステップ項目にて Step Number 3 を Active にする
                stepItem3.IsActive = True
                'ステップ項目にて Step Number 4 を Active 解除にする
                stepItem4.IsActive = False
            Case EnumCurrentPage.OutputSignal
                '↑ CurrentPage
                oControl = New Draviria.Inverter.Wizard.Forms.AccelDecelTime(moDataAccess)
                meCurrentPage = EnumCurrentPage.AccelDecelTime
                '↓ CurrentPage
                'ステップ項目にて Step Number 4 を Active にする
                stepItem4.IsActive = True
                'ステップ項目にて Step Number 5 を Active 解除にする
                stepItem5.IsActive = False
        End Select
        'ユーザーコントロール上にインスタンスをインスタンス化する
        CurrentControl = CType(oControl, BaseEditControl)
        '次へボタンの有効・無効を設定する
        SetButtonEnabled()

    End Sub

    ''' <summary>
    ''' Next Pageへ行く
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowNextWizardStep()
        ' There is no case for OutputSignal, so this must not run from the last page.
        ' SetButtonEnabled disables Next there.
        Dim oControl As Object = System.DBNull.Value
        Select Case meCurrentPage
            Case EnumCurrentPage.DriveInstruct
                '↑ CurrentPage
                oControl = New Draviria.Inverter.Wizard.Forms.InputSignal(moDataAccess)
                meCurrentPage = EnumCurrentPage.InputSignal
                '↓ CurrentPage
                'ステップ項目にて Step Number 1を Active 解除にする
                stepItem1.IsActive = False
                'ステップ項目にて Step Number 2を Active にする
                stepItem2.IsActive = True
            Case EnumCurrentPage.InputSignal
                '↑ CurrentPage
                oControl = New Draviria.Inverter.Wizard.Forms.LimitFrequency(moDataAccess)
                meCurrentPage = EnumCurrentPage.LimitFrequency
                '↓ CurrentPage
                'ステップ項目にて Step Number 2を Active 解除にする
                stepItem2.IsActive = False
                'ステップ項目にて Step Number 3を Active にする
                stepItem3.IsActive = True
            Case EnumCurrentPage.LimitFrequency
                '↑ CurrentPage
                oControl = New Draviria.Inverter.Wizard.Forms.AccelDecelTime(moDataAccess)
                meCurrentPage = EnumCurrentPage.AccelDecelTime
                '↓ CurrentPage
                'ステップ項目にて Step Number 3を Active 解除にする
                stepItem3.IsActive = False
                'ステップ項目にて Step Number 4を Active にする
                stepItem4.IsActive = True
            Case EnumCurrentPage.AccelDecelTime
                '↑ CurrentPage
                oControl = New Draviria.Inverter.Wizard.Forms.OutputSignal(moDataAccess)
                meCurrentPage = EnumCurrentPage.OutputSignal
                '↓ CurrentPage
                'ステップ項目にて Step Number 4を Active 解除にする
                stepItem4.IsActive = False
                'ステップ項目にて Step Number 5を Active にする
                stepItem5.IsActive = True
        End Select
        'ユーザーコントロール上にインスタンスをインスタンス化する
        CurrentControl = CType(oControl, BaseEditControl)

        '次へボタンの有効・無効を設定する
        SetButtonEnabled()

    End Sub

    ''' <summary>
    ''' ボタン有効・無効処理
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetButtonEnabled()
        ' On pages other than OutputSignal, Next keeps whatever state it had. Only
        ' OnControlValidChanged turns it on.
        Me.btnComplete.Enabled = CurrentControl.IsValidated
        If meCurrentPage = EnumCurrentPage.OutputSignal Then
            Me.btnNext.Enabled = False
        End If
        If meCurrentPage = EnumCurrentPage.DriveInstruct Then
            btnBack.Enabled = False
        Else
            btnBack.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' フォーム終了時に呼ばれる
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)

        ' After Complete has saved and written the changes, the flag is False, so the form closes
        ' without asking again.
        If Not Me.mbConfirmFormClosing Then
            Exit Sub
        End If

        ' The resource text holds literal backslash-n pairs, which are turned into real line
        ' breaks here.
        Dim csMessage As String = My.Resources.Strings.WizardCancelMessage.Replace("\n", Environment.NewLine)

        ' Choosing Cancel in the box keeps the wizard open. Choosing OK lets the close go ahead
        ' and reports Cancel to the caller.
        If MessageBox.Show(csMessage, Me.Text, MessageBoxButtons.OKCancel, MessageBoxIcon.Question) = DialogResult.Cancel Then
            e.Cancel = True
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If

    End Sub

End Class
End Namespace
