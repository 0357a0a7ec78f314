' Provides the base wizard form that shows one BaseEditControl page at a time in Panel2 of
' spcWizard and owns a DataAccess built from the interface it is given. Swapping pages through
' CurrentControl moves event subscriptions from the old page to the new one, so page ValidChanged
' and ButtonChanging events reach the overridable OnControlValidChanged and OnButtonChanging
' hooks. Transaction, parameter and online read/write helpers all delegate to that DataAccess, and
' button clicks land in overridable handlers that are empty here. Closing is refused while the
' Cancel button is disabled.
Namespace Wizard.Forms
    '***********************************************************************
    ' BaseWizard(ウィザード用ベースフォーム)
    '***********************************************************************
    <System.Runtime.InteropServices.ComVisible(False)> _
    Partial Public Class BaseWizard

        ''' <summary>
        ''' Created by the interface constructor and left Nothing by the designer one; protected so
        ''' derived wizards can hand this same instance to page constructors.
        ''' </summary>
        Protected moDataAccess As DataAccess

#Region " コンストラクタ "
        ''' <summary>
        ''' Designer-only path; any helper below would throw NullReferenceException on a form built
        ''' this way, since moDataAccess stays Nothing.
        ''' </summary>
        Protected Sub New()
            MyBase.New()
            'この呼び出しは、Windows フォーム デザイナーで必要です。
            InitializeComponent()

        End Sub
        Protected Sub New(ByVal oInterface As FdtInterfaceImpl)
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナーで必要です。
            InitializeComponent()

            ' Built after InitializeComponent, giving each wizard instance its own DataAccess over
            ' oInterface.
            moDataAccess = New DataAccess(oInterface)

        End Sub
#End Region

#Region "ページング処理"
        ''' <summary>
        ''' Backing field for CurrentControl; its event handlers are attached with AddHandler in the
        ''' setter, not through Handles clauses.
        ''' </summary>
        Protected WithEvents moCurrentControl As BaseEditControl
        Protected Property CurrentControl() As BaseEditControl
            Get
                Return moCurrentControl
            End Get
            Set(ByVal Value As BaseEditControl)
                ' Clear only detaches the old page from the panel and does not dispose it, which
                ' is why Dispose is called explicitly below.
                spcWizard.Panel2.Controls.Clear()
                If Not IsNothing(moCurrentControl) Then
                    ' Handlers are removed before Dispose so the discarded page can no longer call
                    ' into this form.
                    RemoveHandler moCurrentControl.ValidChanged, AddressOf OnControlValidChanged
                    RemoveHandler moCurrentControl.ButtonChanging, AddressOf OnButtonChanging
                    moCurrentControl.Dispose()
                End If
                ' Assigning Nothing leaves the panel empty with no page subscribed.
                moCurrentControl = Value
                If Not IsNothing(moCurrentControl) Then
                    AddHandler moCurrentControl.ValidChanged, AddressOf OnControlValidChanged
                    AddHandler moCurrentControl.ButtonChanging, AddressOf OnButtonChanging
                    spcWizard.Panel2.Controls.Add(Value)
                    ' With Dock set to Fill, the page takes the whole of Panel2 and resizes with
                    ' it.
                    Value.Dock = DockStyle.Fill
                End If
            End Set
        End Property
#End Region

#Region " データベース処理 "

        ''' <summary>
        ''' Transaction helpers go straight to DataAccess; the bBeginTrans flag on Commit and
        ''' Rollback is forwarded unchanged.
        ''' </summary>
        Protected Sub BeginTrans()
            moDataAccess.BeginTrans()
        End Sub
        Protected Sub Commit(ByVal bBeginTrans As Boolean)
            moDataAccess.Commit(bBeginTrans)
        End Sub
        Protected Sub Rollback(ByVal bBeginTrans As Boolean)
            moDataAccess.Rollback(bBeginTrans)
        End Sub
#End Region

#Region "パラメータの取得"
        ''' <summary>
        ''' パラメータ情報の取得
        ''' </summary>
        ''' <param name="sId">パラメータ略称</param>
        ''' <returns>パラメータ情報</returns>
        ''' -----------------------------------------------------------------------------
        Protected Function GetParam(ByVal sId As String) As INVInfoClass.ParamInfoTbl
            Return moDataAccess.GetParam(sId)
        End Function
#End Region

#Region "パラメータの更新"
        ''' <summary>
        ''' パラメータの更新
        ''' </summary>
        ''' -----------------------------------------------------------------------------
        Protected Sub UpdateParam()
            ' Takes no id and returns nothing, unlike the page's Boolean UpdateParam hook; the
            ' whole update request goes to DataAccess.
            moDataAccess.UpdateParam()
        End Sub
#End Region

#Region "オンライン読込み"
        ''' <summary>
        ''' 読込み処理
        ''' </summary>
        ''' <param name="sId">パラメータ略称</param>
        ''' <param name="nReadValue">読込み値</param>
        ''' <param name="eUpdateParam">パラメータ保存フラグ</param>
        ''' <returns>読込み結果</returns>
        ''' -----------------------------------------------------------------------------
        Protected Function ReadOnline(ByVal sId As String, _
                                        ByRef nReadValue As Double, _
                               Optional ByVal eUpdateParam As EnumValueKind = EnumValueKind.UserRead, _
                               Optional ByRef sError As String = Nothing) As Boolean
            ' Same behaviour as the page helper: UserRead by default, with sError returned by
            ' reference.
            Return moDataAccess.ReadOnline(sId, nReadValue, eUpdateParam, sError)
        End Function
#End Region

#Region "オンライン書込み"
        ''' <summary>
        ''' 書込み処理
        ''' </summary>
        ''' <param name="sId">パラメータ略称</param>
        ''' <param name="nWriteValue">書込み値</param>
        ''' <param name="bUpdateParam">パラメータ保存有無</param>
        ''' <param name="sError">エラーメッセージ</param>
        ''' <returns>書込み結果</returns>
        ''' -----------------------------------------------------------------------------
        Protected Function WriteOnline(ByVal sId As String, _
                                       ByVal nWriteValue As Double, _
                              Optional ByVal bUpdateParam As Boolean = True, _
                              Optional ByRef sError As String = Nothing) As Boolean
            ' bUpdateParam defaults to True here as on the page, so the save flag is set unless
            ' the caller passes False.
            Return moDataAccess.WriteOnline(sId, nWriteValue, bUpdateParam, sError)
        End Function

        ''' <summary>
        ''' 書込み処理
        ''' </summary>
        ''' <param name="sId">パラメータ略称</param>
        ''' <param name="eValueKind">書込み値</param>
        ''' <param name="sError">エラーメッセージ</param>
        ''' <returns>書込み結果</returns>
        ''' -----------------------------------------------------------------------------
        Protected Function WriteOnline(ByVal sId As String, _
                                       ByVal eValueKind As EnumValueKind, _
                              Optional ByRef sError As String = Nothing) As Boolean
            Return moDataAccess.WriteOnline(sId, eValueKind, sError)
        End Function
#End Region

#Region "有効フラグの変更"
        ''' <summary>
        ''' Wired to the current page's ValidChanged by the CurrentControl setter; override it to
        ''' react to the page's validity.
        ''' </summary>
        Public Overridable Sub OnControlValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs)
        End Sub
#End Region  'OnControlValidChanged

#Region "ボタンの変更要求"
        ''' <summary>
        ''' Receives the page's button request; sender is the page's Parent, which is Panel2 of
        ''' spcWizard once the setter has added the page.
        ''' </summary>
        Public Overridable Sub OnButtonChanging(ByVal sender As Object, ByVal e As BaseEditControl.ButtonChangingEventargs)
        End Sub

#End Region  'OnButtonChanging

#Region "実行時イベント処理"
        Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
            'キャンセルボタンが無効な場合、閉じることができない
            If Not btnCancel.Enabled Then
                ' Disabling Cancel also blocks the title-bar close button and any Close call,
                ' since both arrive here.
                e.Cancel = True
            End If
            ' The base call still raises FormClosing, so subscribers see e.Cancel already set and
            ' can change it.
            MyBase.OnFormClosing(e)
        End Sub
#End Region

#Region "ボタン押下処理"
        '完了ボタン
        Protected Overridable Sub btnComplete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnComplete.Click
        End Sub

        '戻るボタン
        Protected Overridable Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        End Sub

        '次へボタン
        Protected Overridable Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        End Sub

        'キャンセルボタン
        Protected Overridable Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        End Sub
#End Region

    End Class
End Namespace
