' Defines the base page control for a parameter-editing wizard, where derived pages override
' ShowParam, UpdateParam and ParamChanged and report back to the hosting form through two events.
' ValidChanged fires whenever IsValidated is assigned. ButtonChanging, raised through
' ChangeButton, asks the host to enable or disable its Complete, Back, Next and Cancel buttons.
' Parameter lookup, value setting and online read/write calls are thin pass-throughs to the
' DataAccess object given to the constructor, so that object is the state a page shares with
' whoever created it.
Imports Draviria.Inverter.Wizard

Namespace Wizard.Forms
    ' Control for Parameter Editing

    <System.Runtime.InteropServices.ComVisible(False)> _
    Partial Public Class BaseEditControl

#Region "イベント引数クラス"
        ''' <summary>
        ''' Carries the requested enabled state of the four wizard buttons; values are fixed at
        ''' construction and only readable afterwards.
        ''' </summary>
        <System.Runtime.InteropServices.ComVisible(False)> _
        Public Class ButtonChangingEventargs
            Inherits EventArgs
            ' 完了ボタン
            Private mbComplete As Boolean
            Public ReadOnly Property CompleteButton() As Boolean
                Get
                    Return mbComplete
                End Get
            End Property
            ' 戻るボタン
            Private mbBack As Boolean
            Public ReadOnly Property BackButton() As Boolean
                Get
                    Return mbBack
                End Get
            End Property
            ' 次へボタン
            Private mbNext As Boolean
            Public ReadOnly Property NextButton() As Boolean
                Get
                    Return mbNext
                End Get
            End Property
            ' キャンセルボタン
            Private mbCancel As Boolean
            Public ReadOnly Property CancelButton() As Boolean
                Get
                    Return mbCancel
                End Get
            End Property

            ' コンストラクタ
            Public Sub New(ByVal bComplete As Boolean, ByVal bBack As Boolean, ByVal bNext As Boolean, ByVal bCancel As Boolean)
                Me.mbComplete = bComplete
                Me.mbBack = bBack
                Me.mbNext = bNext
                Me.mbCancel = bCancel
            End Sub
            ' コンストラクタ(OK時)
            Public Sub New(ByVal bOK As Boolean)
                ' Shortcut for the common case: Back and Cancel are always enabled, while Complete
                ' and Next follow bOK, so New(False) yields Complete=False, Back=True, Next=False,
                ' Cancel=True.
                Me.mbComplete = bOK
                Me.mbBack = True
                Me.mbNext = bOK
                Me.mbCancel = True
            End Sub
        End Class
#End Region

#Region "メンバー変数"
        ''' <summary>
        ''' Stays Nothing when the parameterless constructor is used; every data helper below
        ''' dereferences it, so such a page throws NullReferenceException if it calls GetParam,
        ''' SetValue, ReadOnline or WriteOnline.
        ''' </summary>
        Protected moDataAccess As DataAccess = Nothing
#End Region

#Region " コンストラクタ "
        ''' <summary>
        ''' Parameterless form used by the Windows Forms designer; it leaves moDataAccess unset.
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナーで必要です。
            InitializeComponent()

        End Sub
        Public Sub New(ByVal oDataAccess As DataAccess)
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナーで必要です。
            InitializeComponent()

            ' Assigned after InitializeComponent; pages built with this constructor route all
            ' their data helpers through this object.
            moDataAccess = oDataAccess
        End Sub
#End Region

#Region "パラメータの有効フラグ"
        ''' <summary>
        ''' Starts True, so a page counts as valid until a derived class sets IsValidated to False.
        ''' </summary>
        Protected mbValidated As Boolean = True
        ''' <summary>
        ''' A derived page that overrides this property must call the base setter, or ValidChanged
        ''' is no longer raised.
        ''' </summary>
        Public Overridable Property IsValidated() As Boolean
            Get
                Return mbValidated
            End Get
            Set(ByVal Value As Boolean)
                mbValidated = Value
                ' Raised on every assignment, even when the value does not change, so handlers
                ' must tolerate repeated notifications with the same flag.
                RaiseEvent ValidChanged(Me, New ValidChangedEventArgs(mbValidated))
            End Set
        End Property
#End Region

#Region "パラメータの表示"
        ''' <summary>
        ''' Hook for a derived page to load parameter values into its controls; the base does
        ''' nothing.
        ''' </summary>
        Public Overridable Sub ShowParam()
        End Sub
#End Region

#Region "パラメータの更新"
        ''' <summary>
        ''' Hook for a derived page to write its edited values back; the base body has no Return, so
        ''' it yields False, the Boolean default.
        ''' </summary>
        Public Overridable Function UpdateParam() As Boolean
        End Function
#End Region

#Region "パラメータの変更処理"
        ''' <summary>
        ''' Hook for a derived page to react to the change described by e; empty in the base.
        ''' </summary>
        Public Overridable Sub ParamChanged(ByVal e As ParamChangedEventArgs)
        End Sub
#End Region

#Region "ボタンの変更要求"
        Public Event ButtonChanging(ByVal sender As Object, ByVal e As ButtonChangingEventargs)
        Protected Sub ChangeButton(ByVal bComplete As Boolean, ByVal bBack As Boolean, ByVal bNext As Boolean, ByVal bCancel As Boolean)
            ' Sender is Me.Parent, not this control, so a handler sees the container holding the
            ' page (Panel2 of spcWizard when hosted by BaseWizard), or Nothing if the page has not
            ' been added anywhere.
            RaiseEvent ButtonChanging(Me.Parent, New ButtonChangingEventargs(bComplete, bBack, bNext, bCancel))
        End Sub
#End Region

#Region "有効フラグの変更"
        ''' <summary>
        ''' Raised only from the IsValidated setter in this class, carrying the new flag.
        ''' </summary>
        Public Event ValidChanged(ByVal sender As Object, ByVal e As ValidChangedEventArgs)
#End Region

#Region "パラメータの取得"
        ''' <summary>
        ''' パラメータ情報の取得
        ''' </summary>
        ''' <param name="sId">パラメータ略称</param>
        ''' <returns>パラメータ情報</returns>
        ''' -----------------------------------------------------------------------------
        Protected Function GetParam(ByVal sId As String) As INVInfoClass.ParamInfoTbl
            ' Looks up by short parameter name through the stored DataAccess; requires the
            ' data-access constructor.
            Return moDataAccess.GetParam(sId)
        End Function
#End Region

#Region "パラメータの設定"
        ''' <summary>
        ''' パラメータの設定
        ''' </summary>
        ''' <param name="sId">パラメータ略称</param>
        ''' <param name="nValue">設定値</param>
        ''' -----------------------------------------------------------------------------
        Protected Sub SetValue(ByVal sId As String, ByVal nValue As Double)
            ' Passes the value straight through; no range or validity check happens here.
            moDataAccess.SetValue(sId, nValue)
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
            ' sError is ByRef and forwarded, so a message set by DataAccess reaches the caller;
            ' eUpdateParam is UserRead when omitted.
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
            ' bUpdateParam defaults to True, so unless the caller passes False the save flag
            ' reaches DataAccess set.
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
            ' Overload that passes a value kind instead of a number; no value is supplied here,
            ' only sId and the kind.
            Return moDataAccess.WriteOnline(sId, eValueKind, sError)
        End Function
#End Region
    End Class
End Namespace
