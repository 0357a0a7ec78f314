' Keeps a working copy of the inverter parameter data for the wizard, lets edits be grouped in a
' transaction, and reads or writes single parameters over the online link. The constructor copies
' the system data into moEditingInfo, and BeginTrans copies that again into moTransactionInfo.
' While mbTransaction is set, GetParam, SetValue, ReadOnline and the value-taking WriteOnline work
' on that copy. Commit copies it back into the editing data and Rollback drops it. UpdateParam
' pushes only the editing data into the system parameters, so changes made inside a transaction
' are sent only after Commit.
Imports System.Windows.Forms
Imports Draviria.Inverter.Wizard.Forms

Namespace Wizard
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class DataAccess

    '<summary>
    '設定中のデータを格納します。
    '</summary>
    Public moEditingInfo As INVInfoClass

    '<summary>
    'オンラインアクセスを操作するためのクラス
    '</summary>
    Private moDtmCommunication As DtmCommunication = Nothing

    '<summary>
    '通信エラー発生時のウィンドウのタイトル
    '</summary>
    Private msWindowTitle As String = String.Empty

    '<summary>
    '設定中のデータをトランザクション中か判定します。
    '</summary>
    Private mbTransaction As Boolean = False

    '<summary>
    'トランザクション中に使用する、設定中のデータを一時的に格納します。
    '</summary>
    Private moTransactionInfo As INVInfoClass

    '<summary>
    '参照する編集コントロール
    '</summary>
    Private moEditControl As BaseEditControl

    '<summary>
    '新規オブジェクトの初期化
    '</summary>
    '<param name="oInterface">コンストラクタサンプル互換用。</param>
    Public Sub New(ByVal oInterface As FdtInterfaceImpl)
        MyBase.New()
        Me.moInterface = oInterface
        ' The interface is stored first because the new data object is built from it. DataCopy
        ' then fills the editing data from the system's current values.
        Me.moEditingInfo = New INVInfoClass(Me.moInterface)

        '現在のドメインコレクションの値を設定中データのドメインコレクションに設定します。
        Me.moEditingInfo.DataCopy(Me.moInterface.InvInfoCls)

        'オンラインメイン設定
        For Each oDtmCommunication As DtmCommunication In moInterface.OnlineList.Values
            ' Only the first online entry tagged Main is used. If none exists, the field stays
            ' Nothing and every online read or write fails with an error message.
            If oDtmCommunication.Tag = "Main" Then
                moDtmCommunication = oDtmCommunication
                Exit For
            End If
        Next
    End Sub

    '<summary>
    '通信エラー発生時のウィンドウのタイトルを取得または設定します。
    '</summary>
    Public Property WindowTitle() As String
        Get
            Return msWindowTitle
        End Get
        Set(ByVal value As String)
            msWindowTitle = value
        End Set
    End Property

    '<summary>
    '編集コントロール
    '</summary>
    Public Property EditControl() As BaseEditControl
        Get
            Return moEditControl
        End Get
        Set(ByVal value As BaseEditControl)
            moEditControl = value
        End Set
    End Property

    '<summary>
    'メモリーマップの読み込みを開始します。
    '</summary>
    Public Sub BeginTrans()
        ' A fresh object is created each time, so calling BeginTrans while a transaction is open
        ' discards the earlier copy's uncommitted changes and restarts from the editing data.
        Me.moTransactionInfo = New INVInfoClass(Me.moInterface)
        Me.moTransactionInfo.DataCopy(Me.moEditingInfo)
        Me.mbTransaction = True
    End Sub

    '<summary>
    'これまでの変更をシステムに送って、読み込みを終了します。
    '</summary>
    '<param name="bBeginTrans">初期状態に戻すかどうか</param>
    Public Sub Commit(ByVal bBeginTrans As Boolean)
        ' Inside a transaction, the copy is written back to the editing data. With bBeginTrans
        ' True the copy stays open, and since it now equals the editing data, this acts like
        ' starting a new transaction.
        If Me.mbTransaction Then
            Me.moEditingInfo.DataCopy(Me.moTransactionInfo)
            If Not bBeginTrans Then
                Me.mbTransaction = False
                Me.moTransactionInfo = Nothing
            End If
        Else
            ' Outside a transaction there is nothing to write back, and bBeginTrans only opens a
            ' new one.
            If bBeginTrans Then
                Me.BeginTrans()
            End If
        End If
    End Sub

    '<summary>
    'これまでの変更をキャンセルして、読み込みを終了します
    '</summary>
    '<param name="bBeginTrans">初期状態に戻すかどうか</param>
    Public Sub Rollback(ByVal bBeginTrans As Boolean)
        ' The copy is discarded without touching the editing data. With bBeginTrans True, a new
        ' copy of the unchanged editing data is started.
        Me.mbTransaction = False
        Me.moTransactionInfo = Nothing
        If bBeginTrans Then
            Me.BeginTrans()
        End If
    End Sub

    '<summary>
    'トランザクション中の場合、一時データから、トランザクション中でない場合、設定中のデータからパラメータを取得します。
    '</summary>
    '<param name="sId">パラメータのid</param>
    '<returns>存在する場合、対象のパラメータ情報が返されます。存在しない場合、既定値が返されます。</returns>
    Public Function GetParam(ByVal sId As String) As INVInfoClass.ParamInfoTbl
        If Me.mbTransaction Then
            ' The private overload returns Object and gives Nothing for an unknown id; that
            ' Nothing is passed on instead of being cast.
            Dim oParam As Object = Me.GetParam(sId, Me.moTransactionInfo)
            If oParam Is Nothing Then Return Nothing
            Return DirectCast(oParam, INVInfoClass.ParamInfoTbl)
        Else
            Dim oParam As Object = Me.GetParam(sId, Me.moEditingInfo)
            If oParam Is Nothing Then Return Nothing
            Return DirectCast(oParam, INVInfoClass.ParamInfoTbl)
        End If
    End Function

    '<summary>
    'トランザクション中の場合、一時データへ、トランザクション中でない場合、設定中のパラメータへ設定値を設定します。
    '</summary>
    '<param name="sId">パラメータのid</param>
    '<param name="nValue">設定する値</param>
    '<returns>成功したかどうか</returns>
    Public Function SetValue(ByVal sId As String, ByVal nValue As Double) As Boolean
        If Me.mbTransaction Then
            ' Returns False for an unknown id, as the private overload does.
            Return Me.SetValue(sId, nValue, Me.moTransactionInfo)
        Else
            Return Me.SetValue(sId, nValue, Me.moEditingInfo)
        End If
    End Function

    '<summary>
    'システムに設定値を伝えます。
    '</summary>
    Public Sub UpdateParam()
        'システムのパラメータの値を新しいものにする
        Me.moInterface.InvInfoCls.DataClear()
        ' The system data is cleared before the copy. Only moEditingInfo is copied, so an open
        ' transaction's values are left out until Commit.
        Me.moInterface.InvInfoCls.DataCopy(Me.moEditingInfo)

        Try
            ' A MissingMethodException shows a notice and is rethrown, so SetParameter and
            ' NotifyChanged below are not reached in that case.
            Me.moInterface.Parameter.VariableReNew()
        Catch ex As MissingMethodException
            '対応するVariableReNew()の古いローダーがまだ存在するAura4以前のローダーの場合
            MessageBox.Show(My.Resources.Strings.ProDriveNextVerMismatch, My.Resources.Strings.WindowTitleNotification, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Throw
        End Try

        'キャッシュをクリアして変更を通知する
        Me.moInterface.Parameter.SetParameter("FDT", Me.moInterface.Parameter.GetXmlDocument())
        Me.moInterface.Parameter.NotifyChanged()
    End Sub

    '<summary>
    'オンラインからパラメータの値を読み込みます。
    '</summary>
    '<param name="sId">読み込みたいパラメータのid</param>
    '<param name="nReadValue">読み込んだ値</param>
    '<param name="eUpdateParam">パラメータ情報を更新する場合、対象となるフィールドを指定します。</param>
    '<param name="sError">エラーメッセージ</param>
    '<returns>成功したかどうか</returns>
    Public Function ReadOnline( _
            ByVal sId As String, _
            ByRef nReadValue As Double, _
            Optional ByVal eUpdateParam As EnumValueKind = EnumValueKind.UserRead, _
            Optional ByRef sError As String = Nothing) As Boolean
        ' Each failure is reported in one of two ways. If the caller omits sError or passes
        ' Nothing, a message box is shown; if it passes any other string, the message is returned
        ' in sError instead and no box appears. False is returned either way.
        If IsNothing(Me.moDtmCommunication) Then
            Dim sErrorMessage As String = Nothing
            sErrorMessage = String.Format(My.Resources.Strings.WizardReadOnlineError, sId)
            If IsNothing(sError) Then
                MessageBox.Show(sErrorMessage, Me.msWindowTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                sError = sErrorMessage
            End If
            Return False
        End If

        ' CommandRun fills nReadValue by reference on success. A False result is reported the same
        ' way as a missing link.
        If Not Me.moDtmCommunication.CommandRun(Jigfdt.fdt100.enumCommandType.ImmRead, sId, nReadValue) Then
            Dim sErrorMessage As String = Nothing
            sErrorMessage = String.Format(My.Resources.Strings.WizardReadOnlineError, sId)
            If IsNothing(sError) Then
                MessageBox.Show(sErrorMessage, Me.msWindowTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                sError = sErrorMessage
            End If
            Return False
        Else
            ' Online results go to the editing data, or to the transaction copy while a
            ' transaction is open.
            Dim oInfo As INVInfoClass = Me.moEditingInfo
            If Me.mbTransaction Then oInfo = Me.moTransactionInfo
            ' The index is looked up in the system data but used on the editing or transaction
            ' copy, which relies on both holding their parameters at the same positions.
            Dim nIndex As Integer = Me.moInterface.InvInfoCls.GetParamInfoIndex(sId)
            ' eUpdateParam is a set of flags tested separately. The UserValue bit updates the user
            ' value, passes related ids to ChangeValueRelationID and raises ParamChanged; the
            ' ReadValue bit stores the value in ReadValue.
            If (eUpdateParam And EnumValueKind.UserValue) = EnumValueKind.UserValue Then
                oInfo.INVInfo.ParamInfo(nIndex).UserValue = nReadValue

                Dim sRelationIDs() As String = oInfo.INVInfo.ParamInfo(nIndex).RelationID
                If Not IsNothing(sRelationIDs) Then
                    oInfo.ChangeValueRelationID(sRelationIDs)
                    ' Unlike the SetValue path, online results notify listeners through the
                    ' ParamChanged event rather than by calling EditControl directly.
                    RaiseEvent ParamChanged(Me, New ParamChangedEventArgs(sId, sRelationIDs))
                End If
            End If
            If (eUpdateParam And EnumValueKind.ReadValue) = EnumValueKind.ReadValue Then
                oInfo.INVInfo.ParamInfo(nIndex).ReadValue = nReadValue
            End If
            Return True
        End If
    End Function

    '<summary>
    'オンラインにパラメータの値を書き込みます。
    '</summary>
    '<param name="sId">書き込みたいパラメータのid</param>
    '<param name="nWriteValue">書き込む値</param>
    '<param name="bUpdateParam">パラメータ情報の現在値フィールドを更新するかどうか</param>
    '<param name="sError">エラーメッセージ</param>
    '<returns>成功したかどうか</returns>
    Public Function WriteOnline( _
            ByVal sId As String, _
            ByVal nWriteValue As Double, _
            Optional ByVal bUpdateParam As Boolean = True, _
            Optional ByRef sError As String = Nothing) As Boolean
        If IsNothing(Me.moDtmCommunication) Then
            Dim sErrorMessage As String = Nothing
            sErrorMessage = String.Format(My.Resources.Strings.WizardWriteOnlineError, sId)
            If IsNothing(sError) Then
                MessageBox.Show(sErrorMessage, Me.msWindowTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                sError = sErrorMessage
            End If
            Return False
        End If

        If Not Me.moDtmCommunication.CommandRun(Jigfdt.fdt100.enumCommandType.ImmWrite, sId, nWriteValue) Then
            Dim sErrorMessage As String = Nothing
            sErrorMessage = String.Format(My.Resources.Strings.WizardWriteOnlineError, sId)
            If IsNothing(sError) Then
                MessageBox.Show(sErrorMessage, Me.msWindowTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Else
                sError = sErrorMessage
            End If
            Return False
        Else
            ' With bUpdateParam False, the device is written but neither local copy changes and no
            ' event is raised.
            If bUpdateParam Then
                Dim oInfo As INVInfoClass = Me.moEditingInfo
                If Me.mbTransaction Then oInfo = Me.moTransactionInfo
                Dim nIndex As Integer = Me.moInterface.InvInfoCls.GetParamInfoIndex(sId)
                oInfo.INVInfo.ParamInfo(nIndex).UserValue = nWriteValue

                Dim sRelationIDs() As String = oInfo.INVInfo.ParamInfo(nIndex).RelationID
                If Not IsNothing(sRelationIDs) Then
                    oInfo.ChangeValueRelationID(sRelationIDs)
                    RaiseEvent ParamChanged(Me, New ParamChangedEventArgs(sId, sRelationIDs))
                End If
            End If
            Return True
        End If
    End Function

    '<summary>
    'オンラインにパラメータの値を書き込みます。
    '</summary>
    '<param name="sId">書き込みたいパラメータのid</param>
    '<param name="eValueKind">書き込む値</param>
    '<param name="sError">エラーメッセージ</param>
    '<returns>成功したかどうか</returns>
    Public Function WriteOnline( _
            ByVal sId As String, _
            ByVal eValueKind As EnumValueKind, _
            Optional ByRef sError As String = Nothing) As Boolean
        Dim nIndex As Integer = Me.moInterface.InvInfoCls.GetParamInfoIndex(sId)

        Dim nWriteValue As Double
        ' The kind must be exactly UserValue or ReadValue. Any other value, including a
        ' combination of flags, returns False without communicating.
        Select Case eValueKind
            Case EnumValueKind.UserValue
                ' The value comes from the editing data even while a transaction is open.
                nWriteValue = Me.moEditingInfo.INVInfo.ParamInfo(nIndex).UserValue
            Case EnumValueKind.ReadValue
                nWriteValue = Me.moEditingInfo.INVInfo.ParamInfo(nIndex).ReadValue
            Case Else
                Return False
        End Select

        ' bUpdateParam is False because the value already came from the local data, so there is
        ' nothing to update or propagate.
        Return Me.WriteOnline(sId, nWriteValue, False, sError)
    End Function

    '<summary>
    '設定中のパラメータを取得します。
    '</summary>
    '<param name="sId">パラメータのid</param>
    '<param name="oInfo">実際に値を持つデータオブジェクト</param>
    '<returns>存在する場合、対象のパラメータ情報が返されます。存在しない場合、既定値が返されます。</returns>
    '<remarks>この関数の戻り値をパラメータ情報として扱うためにはUBound(ParamInfo(nIndex).ParamList) = 0であることを証明する必要があります。</remarks>
    Private Function GetParam( _
            ByVal sId As String, _
            ByVal oInfo As INVInfoClass) As Object
        Dim nIndex As Integer = oInfo.GetParamInfoIndex(sId)
        ' An unknown id gives -1 from GetParamInfoIndex, which is returned here as Nothing.
        If nIndex = -1 Then Return Nothing
        Return oInfo.INVInfo.ParamInfo(nIndex)
    End Function

    '<summary>
    '設定中のパラメータへ設定値を設定します。
    '</summary>
    '<param name="sId">パラメータのid</param>
    '<param name="nValue">設定する値</param>
    '<param name="oInfo">実際に値を持つデータオブジェクト</param>
    '<returns>成功したかどうか</returns>
    Private Function SetValue( _
            ByVal sId As String, _
            ByVal nValue As Double, _
            ByVal oInfo As INVInfoClass) As Boolean
        Dim nIndex As Integer = oInfo.GetParamInfoIndex(sId)
        If nIndex = -1 Then Return False
        oInfo.INVInfo.ParamInfo(nIndex).UserValue = nValue

        Dim sRelationIDs() As String = oInfo.INVInfo.ParamInfo(nIndex).RelationID
        If Not IsNothing(sRelationIDs) Then
            ' ChangeValueRelationID is called only when the entry lists related ids. An attached
            ' edit control is then told directly, not through the ParamChanged event.
            oInfo.ChangeValueRelationID(sRelationIDs)
            If Not Me.EditControl Is Nothing Then
                Me.EditControl.ParamChanged(New ParamChangedEventArgs(sId, sRelationIDs))
            End If
        End If

        Return True
    End Function

    '<summary>
    '値が書き換えられた時に発生します。
    '</summary>
    Public Event ParamChanged(ByVal sender As Object, ByVal e As ParamChangedEventArgs)

End Class
End Namespace
