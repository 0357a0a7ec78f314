' Shows, edits and exports the parameter translation between a device read from a user-chosen CSV
' file and the connected destination device, inside an FDT-hosted form. Init reads and prepares
' the CSV through AnotherDeviceCsv, takes its ParameterTranslatorCsv, fills the two device
' description boxes and sets mGridDataRenewing, so the next OnPaint rebuilds the grid through
' ShowParameterData; the first build also validates every row and shows a notice. Set value edits,
' typed or picked in ComboBox1, go through ChangeSettingValue, which writes the destination table
' and the undo and redo stacks, and then through ShowBackColor, which colours rows from the
' translator's Quality map. Rows sharing one destination ID form a group whose later rows are
' blanked, borderless and read-only, and selection snaps to whole groups. Apply copies the
' destination table into the live device and then calls PrepareToRelease, as do Cancel and every
' early exit from Init; Save writes the grid to a CSV file.
Imports System.IO

Imports Jigfdt.Fdt100

Namespace Trans
''' <summary>
''' 変換一覧フォーム
''' </summary>
''' <remarks></remarks>
<Microsoft.VisualBasic.ComClass(ParameterTranslatorCsvForm.ClassId, ParameterTranslatorCsvForm.InterfaceId, ParameterTranslatorCsvForm.EventsId)> _
Public Class ParameterTranslatorCsvForm
    Implements IDtmActiveXControl

    ''' <summary>
    ''' セル種別定義
    ''' </summary>
    ''' <remarks></remarks>
    Private Enum EnumColumn As Int16
        ''' <summary>
        ''' Column indexes of DataGridView1. Code elsewhere also uses the raw numbers 0, 3, 4, 6, 9
        ''' and 10 for these same columns, so renumbering here means changing those literals too.
        ''' </summary>
        SrcID = 0
        SrcName = 1
        ReadValue = 2
        DstID = 3        '2008/12/11 非表示にした
        SetValue = 4
        Unit = 5
        DefaultValue = 6
        Range = 7
        DstName = 8     '2008/12/11 非表示にした
        DefaultSortOrder = 9
        SortOrder = 10
        ''' <summary>
        ''' Max takes the value 11, one past SortOrder; ShowParameterData declares its row array as
        ''' param(11), which holds indexes 0 to 11.
        ''' </summary>
        Max
    End Enum

    ''' <summary>
    ''' 変更履歴格納クラス
    ''' </summary>
    ''' <remarks></remarks>
    Private Class ValueChangeLog

        ''' <summary>
        ''' パラメータID
        ''' </summary>
        ''' <remarks></remarks>
        Friend parameterId As String

        ''' <summary>
        ''' 現在の設定値
        ''' </summary>
        ''' <remarks></remarks>
        Friend currentValue As String

        ''' <summary>
        ''' 変更後の設定値
        ''' </summary>
        ''' <remarks></remarks>
        Friend nextValue As String

        ''' <summary>
        ''' コンストラクタ
        ''' </summary>
        ''' <param name="id">パラメータID</param>
        ''' <param name="cval">現在の設定値</param>
        ''' <param name="nval">変更後の設定値</param>
        ''' <remarks></remarks>
        Friend Sub New(ByVal id As String, ByVal cval As String, ByVal nval As String)
            ' One undo/redo record: Undo writes currentValue back and Redo writes nextValue, both
            ' for parameterId in the translator's destination table. The strings are passed
            ' unchanged to SetUserValueCulture.
            parameterId = id
            currentValue = cval
            nextValue = nval
        End Sub

    End Class

    ''' <summary>
    ''' DataGridView ファンクションボタンスクロール、列移動
    ''' </summary>
    Public Enum EnumOperation
        ''' <summary>
        ''' Scroll only moves the already filled ComboBox1 to follow its cell; Normal also refills
        ''' its items, size, text and Name in ShowMenuComboBox.
        ''' </summary>
        Normal
        Scroll
    End Enum

    ''' <summary>
    ''' 機種コード表示形式
    ''' </summary>
    ''' <remarks>=0:機種コード名:実機と同じ表示 =1:機種コード名:電圧先行で表示</remarks>
    Public Enum ModelCodeMode
        ''' <summary>
        ''' VoltFirst makes ConvertModelCode move the last character of the model code to the front;
        ''' Normal leaves the code unchanged.
        ''' </summary>
        Normal
        VoltFirst
    End Enum

    ''' <summary>
    ''' パラメータID比較クラス
    ''' </summary>
    Private Class ComparerDataID
        Implements IComparer

        ''' <summary>
        ''' Multiplier applied to every comparison result. Only Descending changes it, so
        ''' SortOrder.None sorts the same as Ascending.
        ''' </summary>
        Private sortOrderModifier As Int32 = 1

        Public Sub New(ByVal sortOrder As SortOrder)
            If sortOrder = System.Windows.Forms.SortOrder.Descending Then
                sortOrderModifier = -1
            ElseIf sortOrder = System.Windows.Forms.SortOrder.Ascending Then
                sortOrderModifier = 1
            End If
        End Sub

        ''' <summary>
        ''' Orders rows by the destination ID column (index 3), placing rows without an ID after all
        ''' others when ascending, and breaks ties with the default sort key column (index 9).
        ''' Example: IDs "b002" and "b001" give a positive result, so "b001" comes first when
        ''' ascending.
        ''' </summary>
        Public Function Compare(ByVal rowA As Object, ByVal rowB As Object) As Integer Implements System.Collections.IComparer.Compare

            Dim gridRowA As DataGridViewRow = CType(rowA, DataGridViewRow)
            Dim gridRowB As DataGridViewRow = CType(rowB, DataGridViewRow)
            Compare = 1
            Dim idA As String = CType(gridRowA.Cells(3).Value, String)
            Dim idB As String = CType(gridRowB.Cells(3).Value, String)
            ' Two missing IDs count as equal, whatever their default sort keys are.
            If (idA Is Nothing) And (idB Is Nothing) Then
                Compare = 0
            ElseIf idA Is Nothing Then
                Compare = 1
            ElseIf idB Is Nothing Then
                Compare = -1
            Else
                ' String.Compare with two arguments is culture-sensitive and case-sensitive, so
                ' the order follows the current culture's rules, not ordinal character codes.
                Compare = String.Compare(gridRowA.Cells(3).Value.ToString, gridRowB.Cells(3).Value.ToString)
                If Compare = 0 Then
                    ' Rows sharing a destination ID keep their default order. This requires column
                    ' 9 to be non-null, and ShowParameterData fills it for every row it adds.
                    Compare = String.Compare(gridRowA.Cells(9).Value.ToString, gridRowB.Cells(9).Value.ToString)
                End If
            End If
            ' Multiplying by -1 reverses every result, including where rows without an ID end up.
            Return Compare * sortOrderModifier
        End Function

    End Class

#Region " Inter FDT"

    ''' <summary>
    ''' Host DTM received in Init. PrepareToRelease sends it in the closing event arguments and then
    ''' clears it.
    ''' </summary>
    Private mIDtm As IDtm
    Private mInvokeId As String
    ''' <summary>
    ''' Event sink taken from the FDT container in Init; btnSave_Click reports save failures through
    ''' it.
    ''' </summary>
    Private mDtmEvents As IDtmEvents

    ' //////////////////////////////////////////////////////////////////////////
    ' CSV ファイル変換のためのパラメータ・トランスレータオブジェクト
    Private mParameterTranslator As ParameterTranslatorCsv
    ' //////////////////////////////////////////////////////////////////////////

    ''' <summary>
    ''' 機種コード表示形式
    ''' </summary>
    ''' <remarks>=0:機種コード名:実機と同じ表示 =1:機種コード名:電圧先行で表示</remarks>
    Private mSrcModelCodeMode As ModelCodeMode = ModelCodeMode.Normal
    ''' <summary>
    ''' Destination display mode that Init passes to ConvertModelCode when it builds the right-hand
    ''' model label.
    ''' </summary>
    Private mDstModelCodeMode As ModelCodeMode = ModelCodeMode.Normal

    ''' <summary>
    ''' Undo and redo history of destination value changes. ChangeSettingValue is the only code that
    ''' pushes or pops them, and each new change empties the redo stack.
    ''' </summary>
    Private mUndoStack As New Stack(Of ValueChangeLog)
    Private mRedoStack As New Stack(Of ValueChangeLog)

    ''' <summary>
    ''' Datagridview の表示形式
    ''' </summary>
    ''' <remarks></remarks>
    Private mGridDataRenewing As Boolean = False

    ''' <summary>
    ''' まだ、常に存在行が存在するのでコピーして使い廻す
    ''' </summary>
    ''' <remarks></remarks>
    Private mCopiedParameters As IDictionary(Of String, TransItem.QualityLevel)

    ''' <summary>
    ''' When True, Init blanks the source device name and model in the left description box. Init
    ''' sets it to False just before that check, so a value set earlier through SecretDevice does
    ''' not reach it.
    ''' </summary>
    Private mSecretDevice As Boolean = False

    ''' <summary>
    ''' 移行元とする型式へ設定するためのオリジナル情報格納変数
    ''' </summary>
    Private mAnotherDevice As AnotherDeviceCsv = Nothing

    ''' <summary>
    ''' 変換データがない場合の表示文字列
    ''' </summary>
    ''' <remarks></remarks>
    Private mExceptConvertList As New Text.StringBuilder

    ''' <summary>
    ''' 変換データがない場合のメッセージを保管しておくバッファ
    ''' </summary>
    ''' <remarks></remarks>
    Private mExceptConvertMessage As New Text.StringBuilder

    ''' <summary>
    ''' 変換先の形式パラメータID
    ''' </summary>
    ''' <remarks></remarks>
    Private mDestModeParamID As String = String.Empty

    ''' <summary>
    ''' Key code of the last KeyDown in the grid. SelectionChanged reads it to choose which way to
    ''' snap to a row group, then resets it to 0.
    ''' </summary>
    Private mKeyDown As Integer

    ''' <summary>
    ''' Stays 0 until the first grid build has run ParameterTranslatorCsvForm_Shown, then becomes -1
    ''' so later rebuilds skip that one-time pass.
    ''' </summary>
    Private mShownFlag As Integer = 0

    ''' <summary>
    ''' COM identifiers used by the ComClass attribute on this class. COM clients find the class,
    ''' its interface and its events through them, so they must not change.
    ''' </summary>
    Public Const ClassId As String = "AE9761B0-7848-48f5-9EDD-F8E1881052D0"
    Public Const InterfaceId As String = "9812F862-DDCE-408c-9AB7-9FE01F707838"
    Public Const EventsId As String = "A4723788-A26D-4e2d-A129-C46C6F75B414"

#Region "Com Event register"
    ''' <summary>
    ''' Signatures of the shared host notifications. PrepareToRelease raises
    ''' ApplicationClosedHandler asynchronously, one subscriber at a time.
    ''' </summary>
    Public Delegate Sub ApplicationClosedDelegate(ByVal args As ApplicationEventArgs)
    Public Delegate Sub ActiveXControlClosingDelegate(ByVal args As ApplicationEventArgs)


    ' //////////////////////////////////////////////////////////////////////////
    ' Description:
    '   シェルに制御されている ActiveX コントロールが閉じられようとしていることをシェルに通知するイベント
    '   ユーザーが (ファイル -> 終了 メニューまたはウィンドウの X ボックスから) アプリケーション を閉じようとしたときに発生します。
    '
    ' Parameters:
    '   args: ApplicationEventArgs 構造体の参照。InvokeID や IDtm などのデータが含まれています。
    Friend Shared ApplicationClosedHandler As ApplicationClosedDelegate

    ' //////////////////////////////////////////////////////////////////////////
    ' Description:
    '   シェルにコントロールが閉じられようとしていることを伝えます
    '   ユーザーが (ファイル -> 終了 メニューまたはウィンドウの X ボックスから) アプリケーションを閉じようとしたときに発生します。
    '
    ' Parameters:
    '   args: ApplicationEventArgs 構造体の参照。InvokeID や IDtm などのデータが含まれています。
    Friend Shared ActiveXControlClosingHandler As ActiveXControlClosingDelegate

#End Region

    ''' <summary>
    ''' モードラベルが問うか取得するプロパティ
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property SrcModelCodeMode() As ModelCodeMode
        Get
            Return mSrcModelCodeMode
        End Get
        Set(ByVal value As ModelCodeMode)
            mSrcModelCodeMode = value
        End Set
    End Property

    ''' <summary>
    ''' モードラベルが問うか取得するプロパティ
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property DstModelCodeMode() As ModelCodeMode
        Get
            Return mDstModelCodeMode
        End Get
        Set(ByVal value As ModelCodeMode)
            mDstModelCodeMode = value
        End Set
    End Property

    ''' <summary>
    ''' コメント欄に機種名を表示しないための変数：True=機種名非表示；False=機種名表示
    ''' </summary>
    ''' <remarks></remarks>
    Friend Property SecretDevice() As Boolean
        Get
            Return mSecretDevice
        End Get
        Set(ByVal value As Boolean)
            mSecretDevice = value
        End Set
    End Property

    ''' <summary>
    ''' 変換先データID列が昇順ソートされているか
    ''' </summary>
    Private ReadOnly Property IsSortHeadDstDataID() As Boolean
        Get
            ' The header sort glyph also records the user's chosen sort. ShowParameterData reads
            ' it before clearing the grid and restores the matching sort afterwards.
            If DataGridView1.Columns(EnumColumn.DstID).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Ascending Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' 設定値列が昇順ソートされているか
    ''' </summary>
    Private ReadOnly Property IsSortHeadSetValue() As Boolean
        Get
            ' Same check for the set value column. When it is set, ShowParameterData re-sorts by
            ' the SortOrder column (index 10), not by the displayed values.
            If DataGridView1.Columns(EnumColumn.SetValue).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Ascending Then
                Return True
            End If
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Builds only the designer controls; loading data, reading files and filling the grid all wait
    ''' for Init.
    ''' </summary>
    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Completes one asynchronous notification started in PrepareToRelease. The delegate travels in
    ''' AsyncState so EndInvoke is called on the same instance, which also rethrows any exception
    ''' the handler raised.
    ''' </summary>
    Private Shared Sub ApplicationClosedCallback(ByVal ar As IAsyncResult)
        Dim d As ApplicationClosedDelegate = DirectCast(ar.AsyncState, ApplicationClosedDelegate)
        d.EndInvoke(ar)
    End Sub

    ''' <summary>
    ''' Same completion pattern for the closing notification delegate.
    ''' </summary>
    Private Shared Sub ActiveXControlClosingCallback(ByVal ar As IAsyncResult)
        Dim d As ActiveXControlClosingDelegate = DirectCast(ar.AsyncState, ActiveXControlClosingDelegate)
        d.EndInvoke(ar)
    End Sub
    ''' <summary>
    ''' Runs the whole start-up sequence: checks the connected device, lets the user pick a CSV
    ''' file, loads and prepares it, resolves a mode mismatch, fills the description boxes and
    ''' schedules the first grid build. Every exit returns True, and each failure path calls
    ''' PrepareToRelease instead, so the host learns of a failed start only through the closed
    ''' event.
    ''' </summary>
    Public Function Init(ByVal invokeId As String, ByVal functionCall As String, ByVal dtm As IDtm) As Boolean Implements IDtmActiveXControl.Init
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXControl::Init")

        mIDtm = dtm
        ' DirectCast requires the host to pass an FdtInterfaceImpl; any other IDtm causes an
        ' InvalidCastException here.
        Me.mFdtInterfaceImpl = DirectCast(mIDtm, FdtInterfaceImpl)
        mInvokeId = invokeId
        mDtmEvents = CType(mFdtInterfaceImpl.FdtContainer, IDtmEvents)

        Dim prevDevice As DtmCommunication = Nothing
        ' If several online entries carry the tag "Main", the last one enumerated is used.
        For Each dtmCommCandidato As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
            If dtmCommCandidato.Tag = "Main" Then
                prevDevice = dtmCommCandidato
            End If
        Next
        If Not prevDevice Is Nothing Then
            If prevDevice.Online = True Then
                ' A "Main" device that is online with status 98 or 99 ends the session before any
                ' file is chosen.
                If prevDevice.StatusNumber = 99 Or prevDevice.StatusNumber = 98 Then
                    PrepareToRelease()
                    Return True
                End If
            End If
        End If

        ' A new AnotherDeviceCsv is created on every Init, so each session works on freshly read
        ' device information.
        mAnotherDevice = New AnotherDeviceCsv(mFdtInterfaceImpl)
        '   DataConverterBのダイアログボックスから操作
        Dim ofDialog As New OpenFileDialog
        ofDialog.Filter = "csv File(*.csv)|*.csv"
        ' Cancelling the file dialog releases the control at once.
        Dim drc As DialogResult = ofDialog.ShowDialog()
        If drc <> DialogResult.OK Then
            '2009/04/07 ParameterTranslatorCsvForm.Disposeのかわり
            PrepareToRelease()
            Return True
        End If

        Dim ret_init_src As Boolean = False
        '   毎回アナザーデバイス情報を取得してパラメータの編集するようにしたため、
        '   この時点でデバイス情報を整えるメソッドの呼び出し(2008/12/15) 
        Dim sourceDeviceInfo As String = String.Empty
        ' Reads the chosen CSV. sourceDeviceInfo is filled by reference with the device
        ' description that InitSourceDevice uses next.
        ret_init_src = mAnotherDevice.ReadAllParameterCsv(ofDialog.FileName, sourceDeviceInfo)
        If False = ret_init_src Then
            '2009/04/07 ParameterTranslatorCsvForm.Disposeのかわり
            PrepareToRelease()
            Return True
        End If
        '   CSVから読み込んだ機種情報ファイルをもとにデバイス情報が、
        '   普段使っている機種情報classと異なっている場合、ユーザーに編集を促す
        ret_init_src = mAnotherDevice.InitSourceDevice(sourceDeviceInfo)
        ' A False from InitSourceDevice ends the session the same way as a read failure.
        If False = ret_init_src Then
            PrepareToRelease()
            Return True
        End If

        '   第1モードパラメータより優先してロードタイプが設定されているか確認（オンライン時のみ）
        Dim modefirst As Boolean = True

        ' The first ModeSelect entry is the destination mode parameter. It is kept in
        ' mDestModeParamID so that ShowParameterData keeps its row even though it is read-only and
        ' ShowMenuComboBox locks its cell.
        Dim dstModeParamID As String = mFdtInterfaceImpl.InvInfoCls.INVInfo.ModeSelect(0)

        '   変更先の形式パラメータ（第一モードパラメータを優先してデータ変換する）
        mDestModeParamID = dstModeParamID
        Dim dstModeParamIndex As Integer = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(dstModeParamID)
        ' Mode currently set on the live destination device, as an integer menu index.
        Dim curDstModeParam As Integer = CInt(mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(dstModeParamIndex).UserValue)

        '   CSV展開情報のロードタイプをロード
        mAnotherDevice.ConvertLoadType(dstModeParamID)
        ' Mode that the CSV data maps to after ConvertLoadType, read at the same index in the
        ' translator's destination table. This relies on both tables listing parameters in the
        ' same order.
        Dim anotherDstModeParam As Integer = CInt(mAnotherDevice.GetParameterTranslator().DestinationParameter.INVInfo.ParamInfo(dstModeParamIndex).UserValue)
        ' Looks up the "Main" entry again, so the check below sees its current online state.
        For Each dtmCommCandidato As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
            If dtmCommCandidato.Tag = "Main" Then
                prevDevice = dtmCommCandidato
            End If
        Next
        If Not prevDevice Is Nothing Then
            ' Only an online device whose mode differs from the CSV's mode makes the user change
            ' mode. Offline sessions skip this and keep modefirst True.
            If prevDevice.Online = True And curDstModeParam <> anotherDstModeParam Then
                '   モードの異なるデバイスとの変換のためモード変更が必要なお知らせメッセージ
                Dim strMessage_Different_Mode As String = String.Format(mFdtInterfaceImpl.ModeDifferentMessage, mFdtInterfaceImpl.DeviceName)
                Dim strMessageMode As String = String.Format(mFdtInterfaceImpl.InvModeChangeMessage, mFdtInterfaceImpl.DeviceName)
                MessageBox.Show(String.Concat(strMessage_Different_Mode, vbCrLf, strMessageMode), My.Resources.Strings.FuncMenuDataConverter, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' The dialog receives the menu label of the CSV's mode, looked up by that index in
                ' the live device's strings.
                Dim invModeFrm As New InvModeChangeCheckDialog(mFdtInterfaceImpl, mFdtInterfaceImpl.DeviceName, mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(dstModeParamIndex).Strings(anotherDstModeParam))
                invModeFrm.ShowDialog()
                ' OK means the mode was changed, so modefirst becomes False and
                ' ParameterReadCsvCompleted is told not to give the first mode parameter priority.
                ' Any other result ends the session.
                If invModeFrm.DialogResult = System.Windows.Forms.DialogResult.OK Then
                    invModeFrm.Dispose()
                    modefirst = False
                Else
                    invModeFrm.Dispose()
                    '2009/04/07 ParameterTranslatorCsvForm.Disposeのかわり
                    PrepareToRelease()
                    Return True
                End If
            End If
        End If

        ' Finishes building the translation. modefirst tells it whether the first mode parameter
        ' still takes priority.
        ret_init_src = mAnotherDevice.ParameterReadCsvCompleted(modefirst)
        If False = ret_init_src Then
            '2009/04/07 ParameterTranslatorCsvForm.Disposeのかわり
            PrepareToRelease()
            Return True
        End If

        ' Forces VoltFirst for the source and turns SecretDevice off on every run, so the source
        ' device name and model are always shown.
        SrcModelCodeMode = ModelCodeMode.VoltFirst
        SecretDevice = False

        ' From here on the form edits only this translator's source and destination tables. The
        ' live device table is written again only in btnApply_Click.
        mParameterTranslator = mAnotherDevice.GetParameterTranslator
        Dim srcInv As INVInfoClass = mParameterTranslator.SourceParameter
        Dim destInv As INVInfoClass = mParameterTranslator.DestinationParameter

        '2009/02/25 機種情報表示が左：移行元；右：変換先とわかるように追記　ADD START
        Dim curCapacityIndex As Integer = srcInv.GetParamInfoIndex(mAnotherDevice.InvCapacityID)
        ' The source capacity and voltage menu indices select both the source type code and the
        ' help texts shown for them.
        Dim curCapacity As Integer = CInt(srcInv.INVInfo.ParamInfo(curCapacityIndex).UserValue)
        Dim curVoltageIndex As Integer = srcInv.GetParamInfoIndex(mAnotherDevice.InvVoltageID)
        Dim curVoltage As Integer = CInt(srcInv.INVInfo.ParamInfo(curVoltageIndex).UserValue)
        Dim curRegionIndex As Integer = srcInv.GetParamInfoIndex(mAnotherDevice.InvRegionID)
        ' The source region takes the destination's region value unless that exceeds the source's
        ' MaxValue, in which case it is set to 0. Example: destination region 3 with source
        ' MaxValue 2 gives 0. Because this writes into the source table, curRegion and the region
        ' help text reflect the adjusted value.
        Dim destRegionIndex As Integer = destInv.GetParamInfoIndex(mAnotherDevice.TranslatedInvRegionID)
        '   CSV のリージョンコードがトランスレータ規定よりデカい場合 0 自動設定
        If destInv.INVInfo.ParamInfo(destRegionIndex).UserValue > srcInv.INVInfo.ParamInfo(curRegionIndex).MaxValue Then
            srcInv.INVInfo.ParamInfo(curRegionIndex).UserValue = 0
        Else
            srcInv.INVInfo.ParamInfo(curRegionIndex).UserValue = destInv.INVInfo.ParamInfo(destRegionIndex).UserValue
        End If
        Dim curRegion As Integer = CInt(srcInv.INVInfo.ParamInfo(curRegionIndex).UserValue)
        '   移行元と移行先製品名を変更（ついでに型式表示もヘルプに）
        Dim srcDeviceLabel As String = srcInv.DeviceName
        Dim srcModel As String = srcInv.INVInfo.InvClass & "-" & srcInv.GetInvTypeConv(curCapacity, curVoltage)
        Dim srcCapacity As String = srcInv.INVInfo.ParamInfo(curCapacityIndex).GetValuesHelp(curCapacity)
        Dim srcVoltage As String = srcInv.INVInfo.ParamInfo(curVoltageIndex).GetValuesHelp(curVoltage)
        Dim srcRegion As String = srcInv.INVInfo.ParamInfo(curRegionIndex).GetValuesHelp(curRegion)
        ' With SecretDevice on, only the device label and model text are blanked; the voltage,
        ' capacity and region help texts stay visible.
        If mSecretDevice Then
            srcDeviceLabel = String.Empty
            srcModel = String.Empty
        End If

        '    コンバート先製品名の表示
        Dim curCapacityIndex_dst As Integer = destInv.GetParamInfoIndex(mAnotherDevice.TranslatedInvCapacityID)
        Dim curCapacity_dst As Integer = CInt(destInv.INVInfo.ParamInfo(curCapacityIndex_dst).UserValue)
        Dim curVoltageIndex_dst As Integer = destInv.GetParamInfoIndex(mAnotherDevice.TranslatedInvVoltageID)
        Dim curVoltage_dst As Integer = CInt(destInv.INVInfo.ParamInfo(curVoltageIndex_dst).UserValue)
        Dim curRegionIndex_dst As Integer = destInv.GetParamInfoIndex(mAnotherDevice.TranslatedInvRegionID)
        Dim curRegion_dst As Integer = CInt(destInv.INVInfo.ParamInfo(curRegionIndex_dst).UserValue)
        Dim DstDeviceLbl As String = destInv.DeviceName
        ' Destination model text is the class name, a hyphen, then the type code formatted by
        ' ConvertModelCode for mDstModelCodeMode.
        Dim DstModel As String = destInv.INVInfo.InvClass & "-" & ConvertModelCode(mDstModelCodeMode, destInv.GetInvType(curCapacity_dst, curVoltage_dst))
        Dim DstCapacity As String = destInv.INVInfo.ParamInfo(curCapacityIndex_dst).GetValuesHelp(curCapacity_dst)
        Dim DstVoltage As String = destInv.INVInfo.ParamInfo(curVoltageIndex_dst).GetValuesHelp(curVoltage_dst)
        Dim DstRegion As String = destInv.INVInfo.ParamInfo(curRegionIndex_dst).GetValuesHelp(curRegion_dst)

        '   機種情報を TextBox に設定 
        Dim fmt As String = My.Resources.Strings.DeviceTypeInformation
        ' In the resource format, each "=" becomes a tab and each ";" a carriage return, so every
        ' label and value pair lines up at the tab stop set below.
        fmt = fmt.Replace("=", vbTab)
        fmt = fmt.Replace(";", vbCr)
        RichTextBox1.Text = String.Empty
        ' Indent and tab stop are in pixels and apply to the text inserted through SelectedText.
        ' The left box uses a wider tab stop (160) than the right box (100).
        RichTextBox1.SelectionIndent = 5
        RichTextBox1.SelectionTabs = New Integer() {160}
        ' Format arguments are, in order, device label, model, voltage, capacity and region; the
        ' destination box below uses the same order.
        RichTextBox1.SelectedText = String.Format(fmt, srcDeviceLabel, srcModel, srcVoltage, srcCapacity, srcRegion)

        RichTextBox2.Text = String.Empty
        RichTextBox2.SelectionIndent = 5
        RichTextBox2.SelectionTabs = New Integer() {100}
        RichTextBox2.SelectedText = String.Format(fmt, DstDeviceLbl, DstModel, DstVoltage, DstCapacity, DstRegion)

        ' A separate copy of the Quality map taken at start-up. Later grading changes
        ' mParameterTranslator.Quality, not this copy.
        mCopiedParameters = New Dictionary(Of String, TransItem.QualityLevel)(mParameterTranslator.Quality)
        ' Marks the host as converting until PrepareToRelease clears the flag.
        mFdtInterfaceImpl.ParameterConvertFlag = True
        mFdtInterfaceImpl.FunctionInfo.NotifyChanged()

        ' The grid is not filled here. Setting this flag and invalidating makes OnPaint call
        ' ShowParameterData when the form next paints.
        mGridDataRenewing = True
        Me.Invalidate()

        Return True
    End Function

    ''' <summary>
    ''' Ends the session. It raises ApplicationClosed to each subscriber without waiting, drops the
    ''' DTM reference and invoke ID, and clears the host's conversion flag. It is called from every
    ''' early exit in Init, from Cancel and after a successful Apply, and always returns True.
    ''' </summary>
    Public Function PrepareToRelease() As Boolean Implements IDtmActiveXControl.PrepareToRelease
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXControl::PrepareToRelease")

        Dim args As ApplicationEventArgs = New ApplicationEventArgs
        args.InvokeId = mInvokeId
        args.IDtmPtr = mIDtm

        ' Each handler in the invocation list is started as its own asynchronous call, because
        ' BeginInvoke accepts only a delegate with a single target. Each call is finished in
        ' ApplicationClosedCallback.
        For Each d As ApplicationClosedDelegate In ApplicationClosedHandler.GetInvocationList()
            Dim ar As IAsyncResult = d.BeginInvoke(args, New AsyncCallback(AddressOf ApplicationClosedCallback), d)
        Next

        ' args already holds its own references, so clearing these fields does not affect the
        ' notifications still running.
        mIDtm = Nothing
        mInvokeId = Nothing

        ' 変換中解除
        mFdtInterfaceImpl.ParameterConvertFlag = False
        mFdtInterfaceImpl.FunctionInfo.NotifyChanged()

        Return True
    End Function
#End Region


#Region "内部関数"

    ''' <summary>
    ''' 行の設定値を検証するメソッド
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ValidateRowValue(ByVal pi As INVInfoClass.ParamInfoTbl, ByVal row As DataGridViewRow, ByVal sID As String, ByVal iIndex As Integer)

        ' Turns the text in a row's set value column back into a raw destination value, stores it
        ' through ChangeSettingValue (which also pushes an undo entry), rewrites the cell in
        ' display form and grades the row in the Quality map. If the reverse filter returns
        ' Nothing or a first element that does not parse as Double, nothing is written and the
        ' grade stays as it was.
        Dim tempValue As Double = 0
        Dim param As ParameterAttribute = mFdtInterfaceImpl.Parameter.GetParameterAttribute(pi.Identifier)
        param.Name = pi.Identifier
        param.Unit = CType(row.Cells(EnumColumn.Unit).Value, String)
        param.ByteLength = pi.Size

        '   データのフィルタを行いユーザー値をセット------------------------------------------------------------
        Dim result As Object() = mParameterTranslator.DestinationParameter.ReverseExchangingDataFilter(param, row.Cells(EnumColumn.SetValue).Value, pi.EditValueConvertion)
        ' result(0) carries the raw value as text, and only a value that parses as Double goes
        ' further.
        If Not result Is Nothing AndAlso Double.TryParse(CType(result(0), String), tempValue) Then
            ' pi.UserValue is the value before the change, so Undo restores it; tempValue is
            ' recorded as the new value.
            Dim ret_Chstr As Boolean = ChangeSettingValue("New", sID, pi.UserValue.ToString, tempValue.ToString)

            '2009/04/02 result0ResultよりparamInfo が変更されていないことへの対応。
            pi = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(iIndex)
            ' pi is re-read from the destination table just before this, so the forward filter and
            ' the checks below see the value just written. The round trip turns the cell text into
            ' the display form of the stored value.
            result = mParameterTranslator.DestinationParameter.ExchangingDataFilter(param, tempValue, pi.EditValueConvertion)
            ' The display text comes from the live device's InvInfoCls formatter, not from the
            ' destination table's.
            row.Cells(EnumColumn.SetValue).Value = mFdtInterfaceImpl.InvInfoCls.ValueToDisplayString(result(0), param)
            ' リターン情報にパラメータオブジェクトがある
            If Not result Is Nothing AndAlso result.Length > 2 AndAlso TypeOf result(1) Is INVInfoClass.ParamInfoTbl Then
                ' When the filter resolves to another parameter entry, that entry's limits are
                ' used for validation.
                pi = CType(result(1), INVInfoClass.ParamInfoTbl)
            End If
            '   値チェック
            If True = pi.ValidateValue(CDbl(result(0))) Then
                Dim iDstUserValue As Double
                ' Compares with the live device value at the same index iIndex, so the live and
                ' destination tables must list parameters in the same order. A valid value that
                ' differs from the device's becomes Confirmation, and one equal to it becomes
                ' Good.
                iDstUserValue = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(iIndex).UserValue
                If (iDstUserValue <> pi.UserValue) Then
                    'result0ResultよりParamInfo が変更されていないことへの対応。
                    mParameterTranslator.Quality.Item(sID) = TransItem.QualityLevel.Confirmation
                Else
                    mParameterTranslator.Quality.Item(sID) = TransItem.QualityLevel.Good
                End If

            Else
                ' A value outside its limits is still stored; it is only graded Warning, which
                ' ShowBackColor paints gold.
                mParameterTranslator.Quality.Item(sID) = TransItem.QualityLevel.Warning
            End If
        End If
        '---------------------------------------------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' 機種名を変更する文字列を返す
    ''' </summary>
    ''' <param name="mode">変更モード</param>
    ''' <param name="label">現在の設定値</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ConvertModelCode(ByVal mode As ModelCodeMode, ByVal label As String) As String
        ' Example: label "ABC4" in VoltFirst mode becomes "4ABC". Normal mode or an empty label
        ' returns the label unchanged. The label must not be Nothing, because its Length is read.
        Dim retLabel As String = label

        If label.Length > 0 Then
            Select Case mode
                Case ModelCodeMode.VoltFirst
                    retLabel = label.Substring(label.Length - 1) & label.Substring(0, label.Length - 1)
            End Select
        End If

        Return retLabel

    End Function

    ''' <summary>
    ''' パラメーター設定値を変更するメソッド
    ''' </summary>
    ''' <param name="mode">変更モード</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ChangeSettingValue(ByVal mode As String, ByVal id As String, ByVal cval As String, ByVal nval As String)
        ' The single place where destination values change and the undo and redo stacks move.
        ' "New" records (id, cval, nval), empties redo and writes nval. "Undo" pops the newest
        ' record, moves it to redo and writes its currentValue, and "Redo" does the reverse with
        ' nextValue. Undo and Redo ignore the other arguments and need a non-empty stack, which
        ' the menu handlers check. Returns the SetUserValueCulture result, or False for any other
        ' mode string.
        Dim prev_VU As Double
        Dim result As Boolean = False

        Select Case mode
            Case "New"
                Dim logop As New ValueChangeLog(id, cval, nval)
                mUndoStack.Push(logop)
                mRedoStack.Clear()
                ' The menu items follow the stacks: after a new change Undo is available and Redo
                ' is not.
                ToolStripMenuItemUndo.Enabled = True
                ToolStripMenuItemRedo.Enabled = False
                '   スタック変更
                Dim ix As Integer = mParameterTranslator.DestinationParameter.GetParamInfoIndex(id)
                ' prev_VU is passed by reference. Related parameters are recomputed only when
                ' SetUserValueCulture succeeds and the value it leaves in prev_VU passes
                ' ValidateValue.
                result = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix).SetUserValueCulture(nval, prev_VU)
                If True = result Then
                    If True = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix).ValidateValue(prev_VU) Then
                        mParameterTranslator.DestinationParameter.ChangeValueRelationID(mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix).RelationID)
                    End If
                End If

            Case "Undo"
                Dim logop As ValueChangeLog = mUndoStack.Pop
                mRedoStack.Push(logop)
                ToolStripMenuItemUndo.Enabled = mUndoStack.Count > 0
                ToolStripMenuItemRedo.Enabled = True
                '   スタック変更
                Dim ix As Integer = mParameterTranslator.DestinationParameter.GetParamInfoIndex(logop.parameterId)
                result = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix).SetUserValueCulture(logop.currentValue, prev_VU)
                ' Undo and Redo always recompute related parameters, whether or not the write
                ' succeeded.
                mParameterTranslator.DestinationParameter.ChangeValueRelationID(mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix).RelationID)

            Case "Redo"
                Dim logop As ValueChangeLog = mRedoStack.Pop
                mUndoStack.Push(logop)
                ToolStripMenuItemUndo.Enabled = True
                ToolStripMenuItemRedo.Enabled = mRedoStack.Count > 0
                '   スタック変更
                Dim ix As Integer = mParameterTranslator.DestinationParameter.GetParamInfoIndex(logop.parameterId)
                result = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix).SetUserValueCulture(logop.nextValue, prev_VU)
                mParameterTranslator.DestinationParameter.ChangeValueRelationID(mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix).RelationID)

        End Select

        Return result
    End Function

    ''' <summary>
    ''' ｿｰﾄするためのコードを生成して格納
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub MakeSortCode()
        '   すでに作成してあるならば生成は必要ない
        '   グリッドビュークリア後にクールはよばれないので、生成されているならば 
        '   グリッドビューは有効データであり、ソートコードも有効性をもっている
        If DataGridView1.Rows.Count > 0 AndAlso Not DataGridView1.Rows(0).Cells(EnumColumn.SortOrder).Value Is Nothing Then
            ' Codes are built once per grid contents. A filled SortOrder cell in row 0 is taken to
            ' mean every row already has its code; the RowCount = 0 in ShowParameterData removes
            ' those rows and their codes.
            Exit Sub
        End If
        '学習データの順番は GRID CELL(10)が保持する。使用毎にソートされる。
        For Each row As DataGridViewRow In DataGridView1.Rows
            ' Each code is a one-letter severity followed by the default sort key, so sorting
            ' column 10 ascending lists the worst rows first: a Bad, b Warning, c Confirmation, d
            ' set value differs from default, e form has no Name, f everything else. Later checks
            ' override earlier ones. Example: a Warning row with key "ZZZZZZb001:ZZZZZZA020" gets
            ' "bZZZZZZb001:ZZZZZZA020".
            Dim Lid As String = CType(row.Cells(0).Value, String)
            '   既存と違っている場合のローカルコード 追加 (bad)
            Dim Did As String = ""
            If Not row.Cells(3).Value Is Nothing Then
                Did = CType(row.Cells(3).Value, String)
            End If
            Dim Level As String = "f"
            If System.String.IsNullOrEmpty(Me.Name) Then
                Level = "e"
            End If
            '文字列はソートのみのため文字コンバートは行わないようにする。
            If row.Cells(4).Value <> row.Cells(6).Value Then
                row.Cells(6).Style.BackColor = Color.LightCyan
                Level = "d"
            End If
            ' Quality grades count only for rows with a non-empty set value, and they override the
            ' d, e or f choice.
            If Me.mParameterTranslator.Quality.ContainsKey(Did) AndAlso Not System.String.IsNullOrEmpty(CType(row.Cells(EnumColumn.SetValue).Value, String)) Then
                Select Case mParameterTranslator.Quality.Item(Did)
                    Case TransItem.QualityLevel.Good
                        '何もしない
                    Case TransItem.QualityLevel.Confirmation
                        Level = "c"
                    Case TransItem.QualityLevel.Warning
                        Level = "b"
                    Case TransItem.QualityLevel.Bad
                        Level = "a"
                End Select
            End If
            row.Cells(10).Value = Level + row.Cells(9).Value
        Next
    End Sub

    ''' <summary>
    ''' バックカラー表示メソッド
    ''' </summary>
    ''' <param name="row"></param>
    ''' <remarks></remarks>
    Private Sub ShowBackColor(ByVal row As DataGridViewRow)
        ' Colours one row from its values and the Quality map: the whole row light cyan when the
        ' set value differs from the default, the set value cell gold for Warning or red for Bad,
        ' and error text on the first cell when the row has no set value, no destination ID or no
        ' source ID. ExportTranslation reads these colours and error texts back to mark rows, so
        ' both must stay consistent.
        Dim col As Color = Color.Empty
        ' An empty set value clears that cell's colour and marks the row as excluded from
        ' conversion, without touching the row colour or the grade.
        If System.String.IsNullOrEmpty(CType(row.Cells(EnumColumn.SetValue).Value, String)) Then
            row.Cells(EnumColumn.SetValue).Style.BackColor = col
            row.Cells(0).ErrorText = My.Resources.Strings.TranslationExceptFromConvert
            Exit Sub
        End If
        '   色を染めなおす--------------------------------
        If row.Cells(EnumColumn.SetValue).Value <> row.Cells(EnumColumn.DefaultValue).Value Then
            row.DefaultCellStyle.BackColor = Color.LightCyan
        Else
            row.DefaultCellStyle.BackColor = Color.Empty
        End If

        Dim sID As String = CType(row.Cells(EnumColumn.DstID).Value, String)
        If System.String.IsNullOrEmpty(sID) Then
            row.Cells(0).ErrorText = My.Resources.Strings.TranslationExceptFromConvert
            Exit Sub
        End If
        ' A Good grade is rechecked against the live device: a translated value that differs from
        ' the device's current value becomes Confirmation, which leaves the cell uncoloured but
        ' sorts as "c" in MakeSortCode. Both indexes are looked up by ID, so this does not rely on
        ' the two tables sharing an order.
        If mParameterTranslator.Quality.ContainsKey(sID) AndAlso mParameterTranslator.Quality.Item(sID) = TransItem.QualityLevel.Good Then
            Dim iIndex As Integer = 0
            Dim iDstUserValue As Double
            Dim iSrcUserValue As Double
            iIndex = mParameterTranslator.DestinationParameter.GetParamInfoIndex(sID)
            iDstUserValue = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(iIndex).UserValue
            iIndex = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(sID)
            iSrcUserValue = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(iIndex).UserValue
            If (iSrcUserValue <> iDstUserValue) Then
                'result0ResultよりParamInfo が変更されていないことへの対応。
                mParameterTranslator.Quality.Item(sID) = TransItem.QualityLevel.Confirmation
            End If
        End If
        If mParameterTranslator.Quality.ContainsKey(sID) Then
            ' Good and Confirmation leave col as Color.Empty; only Warning and Bad colour the set
            ' value cell.
            Select Case mParameterTranslator.Quality.Item(sID)
                Case TransItem.QualityLevel.Good
                    '何もしない
                Case TransItem.QualityLevel.Confirmation
                    '何もしない
                Case TransItem.QualityLevel.Warning
                    col = Color.Gold
                Case TransItem.QualityLevel.Bad
                    col = Color.Red
            End Select
        End If   'ｾッティングした結果不具合があったら警告
        ' A row without a source ID is still coloured, but it also gets the exclusion error text.
        sID = CType(row.Cells(EnumColumn.SrcID).Value, String)    ' データIDのセットが先行
        If System.String.IsNullOrEmpty(sID) Then
            row.Cells(0).ErrorText = My.Resources.Strings.TranslationExceptFromConvert
        End If
        row.Cells(EnumColumn.SetValue).Style.BackColor = col
    End Sub

    ''' <summary>
    ''' 現在のセルに一致した変換形式をコンボボックスで表示するメソッド
    ''' </summary>
    ''' <param name="operation">通常表示またはスクロール時の位置合わせ</param>
    ''' <remarks>アサーションが困難なメソッド '2009.4.17add</remarks>
    Private Sub ShowMenuComboBox(ByVal operation As EnumOperation)

        ' Places ComboBox1 over the current set value cell when that cell belongs to a writable
        ' menu-type destination parameter and is fully visible; otherwise it hides the combo.
        ' While mGridDataRenewing is set the combo stays hidden, which is why OnPaint clears the
        ' flag before calling this.
        If mGridDataRenewing = True OrElse IsNothing(DataGridView1.CurrentCell) OrElse String.IsNullOrEmpty(CType(DataGridView1.CurrentCell.Value, String)) Then
            ComboBox1.Visible = False
            Exit Sub
        End If
        Dim ColumnIndex As Integer = DataGridView1.CurrentCell.ColumnIndex
        Dim RowIndex As Integer = DataGridView1.CurrentCell.RowIndex
        '   現在の列が 「セッティング値」列かをチェック-----------------------------------------
        If Not ColumnIndex = DataGridView1.Rows(RowIndex).Cells(EnumColumn.SetValue).ColumnIndex Then
            ComboBox1.Visible = False
            Exit Sub
        End If

        '   共通セルならば コンボ非表示
        If 4 = ColumnIndex AndAlso 0 < RowIndex AndAlso IsTheSameCellValue(RowIndex) Then
            ComboBox1.Visible = False
            Exit Sub
        End If
        '  2009/09/30 共通セルの設定値を強制
        Dim dstv As String = CType(DataGridView1.Rows(RowIndex).Cells(EnumColumn.DstID).Value, String)
        If dstv Is Nothing Then Exit Sub
        Dim pt As INVInfoClass.ParamInfoTbl = mParameterTranslator.DestinationParameterItem(dstv)

        ' Read-only parameters and plain values get no combo. The destination mode parameter's
        ' cell is also made read-only.
        If IsNothing(pt) OrElse pt.AccessType <> "ReadWrite" OrElse pt.DisplayKind = "SimpleValue" Then
            If pt.Identifier = Me.mDestModeParamID Then '(ADD 2009/10/20)
                DataGridView1.CurrentCell.ReadOnly = True
            End If
            ComboBox1.Visible = False
            Exit Sub
        End If
        '----------------------------------------------------------------------------------------

        '   使用するセルのロケーションを計算---------------------------------------------------
        Dim pos As New Point
        ' The position starts just inside the grid's top-left corner, below the header. It adds
        ' the heights of visible rows above the current one and the widths of visible columns to
        ' its left. Example: header 20, first visible row 5, current row 7, rows 22 high gives Y =
        ' 21 + 22 + 22 = 65.
        pos.X = 1
        pos.Y = DataGridView1.ColumnHeadersHeight + 1
        For j As Integer = DataGridView1.FirstDisplayedScrollingRowIndex To RowIndex - 1
            pos.Y += DataGridView1(ColumnIndex, j).Size.Height
        Next
        '１行も隠れた行が無い為、加算出来ない
        For j As Integer = RowIndex To DataGridView1.FirstDisplayedScrollingRowIndex - 1
            ' When the current row has scrolled above the first visible row, this loop subtracts
            ' instead, so Y falls above the header and the check below hides the combo.
            pos.Y -= DataGridView1(ColumnIndex, j).Size.Height
        Next
        For j As Integer = DataGridView1.FirstDisplayedScrollingColumnIndex To ColumnIndex - 1
            pos.X += DataGridView1(j, RowIndex).Size.Width
        Next
        For j As Integer = ColumnIndex To DataGridView1.FirstDisplayedScrollingColumnIndex - 1
            pos.X -= DataGridView1(j, RowIndex).Size.Width
        Next
        ' If any part of the cell lies outside the grid's visible area, the combo is hidden rather
        ' than drawn overhanging the grid.
        If pos.X < 1 Or pos.X + DataGridView1(ColumnIndex, RowIndex).Size.Width > DataGridView1.Width Or pos.Y < DataGridView1.ColumnHeadersHeight + 1 Or pos.Y + DataGridView1(ColumnIndex, RowIndex).Size.Height > DataGridView1.Height Then
            ComboBox1.Visible = False
            Exit Sub
        End If

        ' Converts from grid client coordinates to those of GroupBoxGraph, the coordinate space in
        ' which ComboBox1.Location is set.
        pos = DataGridView1.PointToScreen(pos)
        pos = GroupBoxGraph.PointToClient(pos)
        ' On scroll only the location changes; items, size and text from the last Normal call are
        ' kept.
        If operation = EnumOperation.Scroll Then
            ComboBox1.Location = pos
        Else
            ComboBox1.Items.Clear()
            ' The items are the destination parameter's selectable menu labels.
            ComboBox1.Items.AddRange(mParameterTranslator.DestinationParameter.GetSelectableMenuLabelList(dstv))
            ComboBox1.Location = pos
            ComboBox1.Size = DataGridView1(ColumnIndex, RowIndex).Size
            ComboBox1.Text = CType(DataGridView1(ColumnIndex, RowIndex).Value, String)
            ' The combo's Name carries the destination ID, which
            ' ComboBox1_SelectionChangeCommitted uses to find the parameter to change.
            ComboBox1.Name = CType(DataGridView1(EnumColumn.DstID, RowIndex).Value, String)

        End If
        ComboBox1.Visible = True
    End Sub     'UpdateView


    ''' <summary>
    ''' 単体セルを変更するメソッド
    ''' </summary>
    ''' <remarks>アサーションが困難なメソッド '2009.4.17add</remarks>
    Private Sub ChangeCurrentComboBoxText()

        ' 現在選択中のセルを取得する
        Dim ColumnIndex As Integer = DataGridView1.CurrentCell.ColumnIndex
        ' Copies the destination parameter's current value text into the current cell after a
        ' combo pick and recolours the row. It does nothing when the cell already shows that text,
        ' and it requires a current cell.
        Dim RowIndex As Integer = DataGridView1.CurrentCell.RowIndex

        ' 現在選択セルに登録されいるパラメータ のデータがコンボボックスで使われる列であるか？
        If ColumnIndex <> DataGridView1.Rows(RowIndex).Cells(EnumColumn.SetValue).ColumnIndex Then
            ComboBox1.Visible = False
            Exit Sub
        End If

        ' 現在選択中のセルに登録されいる データ ID を取得する
        Dim sID As String = CType(DataGridView1.Rows(RowIndex).Cells(EnumColumn.DstID).Value, String)
        If sID Is Nothing Then Exit Sub
        Dim param As INVInfoClass.ParamInfoTbl = mParameterTranslator.DestinationParameterItem(sID)
        If IsNothing(param) OrElse param.AccessType <> "ReadWrite" OrElse param.DisplayKind = "SimpleValue" Then
            ComboBox1.Visible = False
            Exit Sub
        End If

        ' 現在選択中のセルのコンボボックスの要素値と、選択中の セル の値を比較し等しいかを判断する
        Dim newValue As Object = param.GetUserValueStringCulture
        ' Equals compares the cell text with the Object returned by GetUserValueStringCulture; the
        ' cell is rewritten only when they differ.
        If DataGridView1.Rows(RowIndex).Cells(EnumColumn.SetValue).Value.ToString.Equals(newValue) Then
            Exit Sub
        End If


        ' 選択中の セル の値を、コンボボックスの 要素値に書き換える 
        DataGridView1.Rows(RowIndex).Cells(EnumColumn.SetValue).Value = param.GetUserValueStringCulture
        ShowBackColor(DataGridView1.Rows(RowIndex))


    End Sub

    ''' <summary>
    ''' 共通の行の設定値をパラメータの値に合わせるメソッド
    ''' </summary>
    ''' <param name="row">行</param>
    ''' <remarks>アサーションが困難なメソッド '2009.4.17add</remarks>
    Private Sub ChangeTargetComboBoxText(ByVal row As DataGridViewRow)

        ' 選択中のセルに登録されいる データ ID を取得する
        Dim sID As String = CType(row.Cells(EnumColumn.DstID).Value, String)
        ' Same synchronisation for a given row, used for the other rows that share the edited
        ' destination ID; this one does not check the column. A non-menu or read-only parameter
        ' also hides ComboBox1.
        If sID Is Nothing Then Exit Sub
        Dim param As INVInfoClass.ParamInfoTbl = mParameterTranslator.DestinationParameterItem(sID)
        If IsNothing(param) OrElse param.AccessType <> "ReadWrite" OrElse param.DisplayKind = "SimpleValue" Then
            ComboBox1.Visible = False
            Exit Sub
        End If
        ' 現在選択中のセルのコンボボックスの要素値と、選択中の セル の値を比較し等しいかを判断する
        Dim newValue As Object = param.GetUserValueStringCulture
        If row.Cells(EnumColumn.SetValue).Value.ToString.Equals(newValue) Then
            Exit Sub
        End If

        ' 選択中の セル の値を、コンボボックスの 要素値に書き換える 
        row.Cells(EnumColumn.SetValue).Value = param.GetUserValueStringCulture
        ShowBackColor(row)


    End Sub     'ChangeTargetComboBoxText

    ''' <summary>
    ''' 変換試行するメソッド
    ''' </summary>
    ''' <param name="srcInv">元形式クラス</param>
    ''' <param name="dstInv">先形式クラス</param>
    ''' <remarks></remarks>
    Private Sub ShowParameterData(ByVal srcInv As INVInfoClass, ByVal dstInv As INVInfoClass)
        ' Rebuilds the whole grid from the translator. It remembers the current cell, scroll
        ' position and sort, clears all rows, adds one row per source and destination pairing,
        ' then restores sort, selection and scroll. Rows follow MergedParameterList, and each
        ' key's destination IDs come from the translation table, so one source can give several
        ' rows and several sources can share one destination ID. Only OnPaint calls this, and only
        ' when mGridDataRenewing is set.
        Dim col As Integer = 0
        Dim row As Integer = 0
        If (Not IsNothing(DataGridView1.CurrentCell)) Then
            col = DataGridView1.CurrentCell.ColumnIndex
            row = DataGridView1.CurrentCell.RowIndex
        End If
        Dim displayrow As Integer = DataGridView1.FirstDisplayedScrollingRowIndex
        ' The sort state is read from the header glyphs before they are cleared below.
        Dim hd_dstdataid As Boolean = IsSortHeadDstDataID
        Dim hd_setvalue As Boolean = IsSortHeadSetValue
        Dim defsortcol As DataGridViewColumn = DataGridView1.Columns(EnumColumn.DefaultSortOrder)
        DataGridView1.Sort(defsortcol, System.ComponentModel.ListSortDirection.Descending)
        '   オレンジ三角はソートを外す(09/01/14) 
        If IsSortHeadDstDataID = True Then DataGridView1.Columns(EnumColumn.DstID).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.None
        If IsSortHeadSetValue = True Then DataGridView1.Columns(EnumColumn.SetValue).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.None
        ' Setting RowCount to 0 removes every row, including the severity codes that MakeSortCode
        ' stored in column 10.
        DataGridView1.RowCount = 0

        Dim lstDstParam As IList(Of String) = mParameterTranslator.MergedParameterList
        For i As Integer = 0 To lstDstParam.Count - 1

            Dim d_key As String = lstDstParam.Item(i)
            Dim ar_key As String = "dummy"
            d_key.Equals(ar_key)
            ' The translator's default indexer returns the source entry for the key. When its
            ' Identifier is Nothing, only the literal key "dummy" still gets destinations below;
            ' any other such key yields an empty list and no rows.
            Dim srcParamInfoTable As INVInfoClass.ParamInfoTbl = mParameterTranslator(d_key)
            '   変換テーブルを使い変換元のデータIDに対応する変換先のパラメータIDリストを取得------------------------
            Dim lstDstParamID_conv As New List(Of String)
            If Not IsNothing(srcParamInfoTable.Identifier) Then
                lstDstParamID_conv = mParameterTranslator.TrunsTable.GetDstParamIDList(srcParamInfoTable.Identifier)
            ElseIf d_key.Equals("dummy") Then
                '   変換元のデータIDがDummyだった場合--------------------------------
                lstDstParamID_conv = mParameterTranslator.TrunsTable.GetDstParamIDList(d_key)
            End If
            '-------------------------------------------------------------------------------------------------------
            Dim id As Integer = 0
            For Each dstParamID As String In lstDstParamID_conv
                Dim dstParamInfoTable As INVInfoClass.ParamInfoTbl = mParameterTranslator.DestinationParameterItem(dstParamID)

                Dim param(11) As String
                Dim SortCoreId As String = String.Empty
                ' Default sort key: the destination ID and source ID, each left-padded with Z to
                ' 10 characters and joined by a colon; a missing ID is written as ten Zs so such
                ' rows sort last. Example: destination "b001" from source "A020" gives
                ' "ZZZZZZb001:ZZZZZZA020".
                If dstParamInfoTable.Identifier Is Nothing Then '1
                    SortCoreId &= "ZZZZZZZZZZ"
                Else
                    SortCoreId &= dstParamInfoTable.Identifier.PadLeft(10, "Z"c)
                End If
                If srcParamInfoTable.Identifier Is Nothing Then '2
                    SortCoreId &= ":ZZZZZZZZZZ"
                Else
                    SortCoreId &= ":" & srcParamInfoTable.Identifier.PadLeft(10, "Z"c)
                End If
                ' Hyphens become "1" and "dummy" becomes "ZZZZZ", so a padded "ZZZZZdummy" turns
                ' into ten Zs and dummy entries sort with the missing ones. IDs longer than 10
                ' characters are not shortened, which makes the key longer.
                SortCoreId = SortCoreId.Replace("-", "1")
                SortCoreId = SortCoreId.Replace("dummy", "ZZZZZ")
                param(EnumColumn.DefaultSortOrder) = SortCoreId
                id = id + 1
                Dim ret1 As Boolean = False
                Dim ret2 As Boolean = False
                '-------------------------------------------------------------------------------------------------------
                '   変換元のデータが存在している場合データIDから実際の設定値を取得------------------------------------
                '   2008/12/11 機種依存文字対応
                If Not IsNothing(srcParamInfoTable.Identifier) Then
                    ' A source entry that is an inverter property, has no access type, or has an
                    ' ID starting with "X" gives no row for any of its destinations, because
                    ' Continue For moves to the next destination ID.
                    If srcParamInfoTable.InverterProperty = True Or IsNothing(srcParamInfoTable.AccessType) Then
                        'パラメーター履歴やデータ設定変更通知などの場合の対応(09/01/09)
                        Continue For
                    ElseIf srcParamInfoTable.Identifier.Substring(0, 1) = "X" Then
                        'アナザーデバイスにのみ必要な独自パラメータは順番に含まない(09/01/26)
                        Continue For
                    End If
                    Dim modelCodeId As String = "A020"
                    srcParamInfoTable.Identifier.Equals(modelCodeId)

                    Dim paramAttribute As ParameterAttribute = New ParameterAttribute
                    paramAttribute.Name = srcParamInfoTable.Identifier
                    paramAttribute.Unit = srcParamInfoTable.Unit
                    paramAttribute.ByteLength = srcParamInfoTable.Size

                    ' When the filter result has more than two elements and its second is a
                    ' ParamInfoTbl, that entry supplies the ID, name and read value instead of the
                    ' source entry.
                    Dim result As Object() = srcInv.ExchangingDataFilter(paramAttribute, srcParamInfoTable.UserValue, srcParamInfoTable.EditValueConvertion)
                    '   リターン情報にパラメータオブジェクトがある
                    If result.Length > 2 AndAlso TypeOf result(1) Is INVInfoClass.ParamInfoTbl Then
                        '  2008/12/11 機種依存文字対応
                        param(EnumColumn.SrcID) = result(1).Identifier
                        param(EnumColumn.SrcName) = result(1).Name
                        ' The read value column shows the culture-formatted value, a space and the
                        ' unit.
                        param(EnumColumn.ReadValue) = result(1).GetUserValueStringCulture() + " " + result(1).Unit
                    Else
                        param(EnumColumn.SrcID) = srcParamInfoTable.Identifier
                        param(EnumColumn.SrcName) = srcParamInfoTable.Name
                        param(EnumColumn.ReadValue) = srcParamInfoTable.GetUserValueStringCulture() + " " + srcParamInfoTable.Unit
                    End If

                    ret1 = True
                End If

                '   変換先のデータを設定------------------------------------
                If Not IsNothing(dstParamInfoTable.Identifier) Then

                    ' Destination entries are skipped by the same property, access and "X" rules,
                    ' and also when read-only, except the destination mode parameter, which stays
                    ' visible.
                    If dstParamInfoTable.InverterProperty = True Or IsNothing(dstParamInfoTable.AccessType) Then        '3
                        'パラメーター履歴やデータ設定変更通知などの場合の対応(09/01/09)
                        Continue For
                    ElseIf dstParamInfoTable.Identifier.Substring(0, 1) = "X" Then
                        'アナザーデバイスにのみ必要な独自パラメータは順番に含まない(09/01/26)
                        Continue For
                    ElseIf dstParamInfoTable.AccessType = "ReadOnly" And Not mDestModeParamID = dstParamInfoTable.Identifier Then
                        '（２）書込み対象パラメータかどうかチェックを行い、書込み対象でない場合は、表示しないようにします。 *対象の変換先デバイスをオフラインまたはシミュレーションモードにした場合も同様です。
                        Continue For
                    End If
                    '   データのフィルタを行い文字列に変換------------------------------------------------------------
                    Dim paramAttribute As ParameterAttribute = New ParameterAttribute
                    paramAttribute.Name = dstParamInfoTable.Identifier
                    paramAttribute.Unit = dstParamInfoTable.Unit
                    paramAttribute.ByteLength = dstParamInfoTable.Size

                    ' As on the source side, a ParamInfoTbl in the result replaces the destination
                    ' entry before the row is filled.
                    Dim result As Object() = dstInv.ExchangingDataFilter(paramAttribute, dstParamInfoTable.UserValue, dstParamInfoTable.EditValueConvertion)
                    '   リターン情報にパラメータオブジェクトがある
                    If result.Length > 2 AndAlso TypeOf result(1) Is INVInfoClass.ParamInfoTbl Then
                        dstParamInfoTable = CType(result(1), INVInfoClass.ParamInfoTbl)
                    End If

                    ' The ID (column 3) and name (column 8) are filled like the visible columns,
                    ' and ExportTranslation writes both.
                    param(EnumColumn.DstID) = dstParamInfoTable.Identifier  'dataID
                    param(EnumColumn.SetValue) = dstParamInfoTable.GetUserValueStringCulture()  '設定値
                    param(EnumColumn.Unit) = dstParamInfoTable.Unit         '単位
                    param(EnumColumn.DefaultValue) = dstParamInfoTable.GetDefaultValueStringCulture   '初期値
                    param(EnumColumn.Range) = dstParamInfoTable.GetRangeString 'メニュー番号およびテキスト(range)
                    param(EnumColumn.DstName) = dstParamInfoTable.Name       '名称
                    ret2 = True
                End If

                ' A pairing where neither side produced data adds no row. A "dummy" destination
                ' adds none either, even when the source side was filled.
                If ret1 <> True And ret2 <> True Then
                    Continue For
                Else
                    'dummyの場合、データを入れない
                    If dstParamID = "dummy" Then
                        Continue For
                    End If
                    ' Rows.Add with a string array fills cells by index, so the positions in param
                    ' must match EnumColumn. Column 9 holds the default key and column 10 stays
                    ' empty until MakeSortCode fills it.
                    Dim add_line As Integer = DataGridView1.Rows.Add(param)
                    ShowBackColor(DataGridView1.Rows(add_line))
                    ' A row without a destination ID has param(3) = Nothing, which VB string
                    ' comparison treats as equal to "", so its set value cell is made read-only.
                    If param(3) = "" Or param(3) = System.String.Empty Then '2009/01/09 追加
                        DataGridView1.Rows(add_line).Cells(4).ReadOnly = True
                    End If
                End If
            Next
        Next
        ' Restores the sort that was active before the rebuild: by destination ID through
        ' ComparerDataID, by set value through column 10, otherwise by the default key.
        If hd_dstdataid = True Then
            DataGridView1.Columns(EnumColumn.DstID).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Ascending
            DataGridView1.Sort(New ComparerDataID(System.Windows.Forms.SortOrder.Ascending))
        ElseIf hd_setvalue = True Then
            DataGridView1.Columns(EnumColumn.SetValue).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Ascending
            'デフォルトソートはコンパレーターオブジェクト不使用 
            Dim SetValueSortCol As DataGridViewColumn = DataGridView1.Columns(EnumColumn.SortOrder)
            DataGridView1.Sort(SetValueSortCol, System.ComponentModel.ListSortDirection.Ascending)
        Else
            DataGridView1.Columns(EnumColumn.DefaultSortOrder).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Ascending
            'デフォルトソートはコンパレーターオブジェクト不使用 
            Dim DefaultSort As DataGridViewColumn = DataGridView1.Columns(EnumColumn.DefaultSortOrder)
            DataGridView1.Sort(DefaultSort, System.ComponentModel.ListSortDirection.Ascending)
        End If

        '   カレント行の最小化 2008/09/05
        row = Math.Min(DataGridView1.RowCount - 1, row)
        ' The old current row is clamped to the new row count; an empty grid gives -1 and the
        ' selection is left alone. Example: old row 40 with 30 rows now gives row 29.
        If row >= 0 Then
            DataGridView1.CurrentCell = DataGridView1(col, row)
            DataGridView1.Rows(row).Cells(col).Selected = True
            ' The scroll position is restored by index, even if that index now shows different
            ' rows.
            If displayrow >= 0 Then DataGridView1.FirstDisplayedScrollingRowIndex = displayrow   ' 2008/12/09 
        End If
        ' Draws a 1-pixel divider under the last row of each destination ID group and under every
        ' row without an ID, so grouped rows look like one block. Example: IDs b001, b001, b002
        ' put a divider under row 1 but not row 0.
        For i As Integer = 1 To DataGridView1.Rows.Count - 1
            If DataGridView1.Rows(i).Cells(3).Value <> DataGridView1.Rows(i - 1).Cells(3).Value Then
                DataGridView1.Rows(i - 1).DividerHeight = 1
            ElseIf DataGridView1.Rows(i - 1).Cells(3).Value = "" Then
                DataGridView1.Rows(i - 1).DividerHeight = 1
            End If
        Next
        ' The first build runs the one-time validation and notice before the flag changes, so
        ' later rebuilds skip them.
        If mShownFlag = 0 Then
            ParameterTranslatorCsvForm_Shown()
            mShownFlag = -1
        End If
    End Sub     'ShowparameterData

#End Region

#Region "ファンクションボタン"

    ''' <summary>
    ''' Writes the grid as a text CSV: a title and the comment box text, a line naming the source
    ''' and destination devices, a header row for columns 0 to 8 plus two extra titles, then one
    ''' line per grid row. Fields use the current culture's list separator and the system default
    ''' encoding. Returns False with errorMessage filled when writing throws, and False with no
    ''' message for an empty path.
    ''' </summary>
    Private Function ExportTranslation(ByVal filePath As String, ByRef errorMessage As String) As Boolean
        If String.IsNullOrEmpty(filePath) Then
            Return False
        End If

        Dim srcInv As INVInfoClass = mParameterTranslator.SourceParameter
        Dim destInv As INVInfoClass = mParameterTranslator.DestinationParameter


        ' On cultures whose list separator is ";", the file is semicolon-separated.
        Dim dischar As String = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator
        Dim encoding As System.Text.Encoding = System.Text.Encoding.Default

        Dim sw As StreamWriter = Nothing
        Try
            sw = New StreamWriter(filePath, False, encoding)

            Dim sb As New Text.StringBuilder
            '2009/01/15 ADD START
            sb.Append(My.Resources.Strings.DataConverterBMessageTitle)
            sb.Append(Environment.NewLine)
            sb.Append(Environment.NewLine)

            sb.Append(My.Resources.Strings.DataConverterBOutputCsvTitle4)
            sb.Append(Environment.NewLine)
            ' The comment is written inside quotes so separators typed in it stay within one
            ' field.
            sb.Append("""")
            sb.Append(txtComment.Text)
            sb.Append("""")
            sb.Append(Environment.NewLine)
            sb.Append(Environment.NewLine)

            ' The separator counts put the destination name in the fourth field, over column 3
            ' (destination ID), and the trailing title in the tenth field, over the first of the
            ' two flag columns.
            sb.Append("""")
            sb.Append(srcInv.DeviceName)
            sb.Append("""")
            sb.Append(dischar)
            sb.Append(dischar)
            sb.Append(dischar)

            sb.Append("""")
            sb.Append(destInv.DeviceName)
            sb.Append("""")
            sb.Append(dischar)
            sb.Append(dischar)
            sb.Append(dischar)
            sb.Append(dischar)
            sb.Append(dischar)
            sb.Append(dischar)
            sb.Append(My.Resources.Strings.DataConverterBOutputCsvTitle1)
            '2009/01/15 Add End
            sb.Append(Environment.NewLine)

            Dim str As String = String.Empty
            sw.Write(sb.ToString)

            ' Setting Length to 0 lets the same builder be reused for each line.
            sb.Length = 0

            ' Only columns 0 to 8 are exported; the sort key columns 9 and 10 are not.
            For j As Integer = 0 To EnumColumn.DstName
                If DataGridView1.Columns(j).HeaderText Is Nothing Then
                    str = ""
                Else
                    str = DataGridView1.Columns(j).HeaderText.ToString
                End If
                sb.Append("""")
                sb.Append(str)
                sb.Append("""")
                sb.Append(dischar)
            Next

            '2009/01/15 ADD START §1-6	データコンバータでは、BOMとして付加せず保存する仕様
            sb.Append("""")
            sb.Append(My.Resources.Strings.DataConverterBOutputCsvTitle2)
            sb.Append("""")
            sb.Append(dischar)
            sb.Append("""")
            sb.Append(My.Resources.Strings.DataConverterBOutputCsvTitle3)
            sb.Append("""")
            '2009/01/15 ADD END
            sb.Append(Environment.NewLine)
            sw.Write(sb.ToString)

            Dim srcIDStr As String = String.Empty
            Dim dstIDStr As String = String.Empty
            For i As Integer = 0 To DataGridView1.Rows.Count - 1
                sb.Length = 0
                ' srcIDStr holds the previous row's destination ID, not a source ID. When a row
                ' repeats that ID, its columns 3 to 8 are written empty so a group's shared
                ' destination data appears once. Example: two rows with ID b001 write the second
                ' row's destination fields as empty quotes.
                srcIDStr = dstIDStr
                If DataGridView1.Rows(i).Cells(EnumColumn.DstID).Value Is Nothing Then
                    dstIDStr = ""
                Else
                    dstIDStr = DataGridView1.Rows(i).Cells(EnumColumn.DstID).Value.ToString
                End If
                For j As Integer = 0 To EnumColumn.DstName
                    If DataGridView1.Rows(i).Cells(j).Value Is Nothing Then
                        str = ""
                    Else
                        If j >= 3 And dstIDStr = srcIDStr Then
                            str = ""
                        Else
                            str = DataGridView1.Rows(i).Cells(j).Value.ToString
                        End If
                    End If
                    sb.Append("""")
                    sb.Append(str)
                    sb.Append("""")
                    sb.Append(dischar)
                Next


                ' First flag column: "*" when the set value cell is gold or red, meaning Warning
                ' or Bad as painted by ShowBackColor.
                If DataGridView1.Rows(i).Cells(EnumColumn.SetValue).Style.BackColor <> Color.Empty Then
                    Dim parameter As String = CType(DataGridView1.Rows(i).Cells(EnumColumn.DstID).Value, String)
                    If Not System.String.IsNullOrEmpty(parameter) Then
                        If DataGridView1.Rows(i).Cells(EnumColumn.SetValue).Style.BackColor = Color.Gold Or DataGridView1.Rows(i).Cells(EnumColumn.SetValue).Style.BackColor = Color.Red Then
                            sb.Append("*")
                            sb.Append(dischar)
                        Else
                            sb.Append(dischar)
                        End If
                    End If
                Else
                    sb.Append(dischar)
                End If
                ' Second flag column: "*" when the first cell carries the exclusion error text set
                ' by ShowBackColor.
                If Not DataGridView1.Rows(i).Cells(0).Value Is Nothing AndAlso Not System.String.IsNullOrEmpty(DataGridView1.Rows(i).Cells(0).ErrorText) Then

                    '2009/04/02 変換後の値が存在しなくなった時にも付加対応
                    sb.Append("*")
                End If
                sb.Append(dischar)
                sb.Append(Environment.NewLine)
                sw.Write(sb.ToString)
            Next

            ' The Finally block closes the writer again; closing an already closed StreamWriter
            ' has no effect.
            sw.Close()
        Catch ex As Exception
            errorMessage = ex.Message
            Return False
        Finally
            If Not sw Is Nothing Then
                sw.Close()
                sw = Nothing
            End If
        End Try

        Return True

    End Function

#End Region

#Region "ファンクションフォームメソッド"

    ''' <summary>
    ''' 指定された行が、隣の行と同じパラメータであるか判定する
    ''' </summary>
    ''' <param name="row">比較する対象の行番号</param>
    ''' <param name="updown">判定する行が、 現在の行から上下どちらにあるのか （True=上</param>
    ''' <returns>True=同じ;False=違う</returns>
    ''' <remarks></remarks>
    Private Function IsTheSameCellValue(ByVal row As Integer, Optional ByVal updown As Boolean = True) As Boolean
        ' Compares a row's destination ID with the row above (updown True) or below (False). Rows
        ' at the matching edge, and pairs where either value equals Nothing, give False. Only the
        ' ID is compared, so rows with the same ID form one group whatever their set values are.
        If updown And row <= 0 Then Return False
        If Not updown And row >= DataGridView1.Rows.Count - 1 Then Return False

        Dim min As Integer
        If updown = True Then
            min = -1
        Else
            min = 1
        End If
        Dim sc As DataGridViewCell = DataGridView1.Item(EnumColumn.DstID, row)
        Dim nc As DataGridViewCell = DataGridView1.Item(EnumColumn.DstID, row + min)
        ' Late-bound = treats an empty string as equal to Nothing, so rows with empty IDs never
        ' group.
        If sc.Value = Nothing Or nc.Value = Nothing Then
            Return False
        End If
        If sc.Value.ToString = nc.Value.ToString Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' 選択中の行を決定するメソッド
    ''' </summary>
    ''' <param name="Row">基準値</param>
    ''' <remarks></remarks>
    Private Sub SetSelectedLine(ByVal row As Integer)
        ' Selects the whole run of consecutive rows that share the given row's destination ID.
        ' Example: rows 3, 4 and 5 share an ID and rows 2 and 6 do not; starting from 5 it walks
        ' up to 3, then down from 3 to 5, and selects rows 3 to 5.
        Dim top As Integer

        While IsTheSameCellValue(row)
            If row = 1 Then Exit While
            row -= 1
        End While
        top = row
        While IsTheSameCellValue(row, False)
            If row = DataGridView1.Rows.Count Then Exit While
            row += 1
        End While
        Dim bottom As Integer = row
        For i As Integer = top To bottom
            DataGridView1.Rows(i).Selected = True
        Next
    End Sub     'SetSelectedLine

#End Region

#Region "ダイアログイベントメソッド"

    Private Sub ParameterTranslatorCsvForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The label gets the form's background colour for both its text and its background, so it
        ' takes up space without being visible.
        LabelDummyForScrollBar.BackColor = Me.BackColor
        LabelDummyForScrollBar.ForeColor = Me.BackColor
    End Sub

    Private Sub ParameterTranslatorCsvForm_Shown()
        ' One-time pass after the first grid build. Each row with a destination ID is validated,
        ' which writes its value back through ChangeSettingValue (pushing an undo entry) and
        ' grades it; then the first group is selected and the notice shown. The renewing flag is
        ' cleared only while the message box is open, so paints during it do not re-enter
        ' ShowParameterData, and it is set again so that OnPaint, which called this, clears it
        ' afterwards.
        For Each row As DataGridViewRow In DataGridView1.Rows
            If row.Cells(EnumColumn.DstID).Value Is Nothing Then Continue For
            Dim dstParamID As String = CType(row.Cells(EnumColumn.DstID).Value, String)
            If dstParamID Is Nothing Then Continue For
            Dim ix As Integer = mParameterTranslator.DestinationParameter.GetParamInfoIndex(dstParamID)
            Dim pi As INVInfoClass.ParamInfoTbl = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix)

            '   ユーザー値の値チェック-----------------------------------
            ValidateRowValue(pi, row, dstParamID, ix)
            '-----------------------------------------------------------
        Next

        ' The group search starts at row 0, so the first group is selected.
        SetSelectedLine(0)

        Dim msg As New Text.StringBuilder
        msg.Append(My.Resources.Strings.DataConverterBMessage)
        '   メッセージボックスのオーナーを指定-------------------------------------------------
        Me.mGridDataRenewing = False
        MessageBox.Show(Me, msg.ToString, My.Resources.Strings.DataConverterBMessageTitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Me.mGridDataRenewing = True
    End Sub


    ''' <summary>
    ''' カレントセルが変更されたとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_CurrentCellChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGridView1.CurrentCellChanged
        ' Every move of the current cell refills and repositions the combo, or hides it.
        ShowMenuComboBox(EnumOperation.Normal)
    End Sub

    ''' <summary>
    ''' 画面スクロールさせたとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles DataGridView1.Scroll
        ' Scrolling only moves the combo; it is hidden once its cell leaves the visible area.
        ShowMenuComboBox(EnumOperation.Scroll)
    End Sub

    ''' <summary>
    ''' 項目幅が変更されたとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DataGridView1.ColumnWidthChanged
        ' Changing a column's width shifts cell positions, so the combo is set up again in Normal
        ' mode.
        ShowMenuComboBox(EnumOperation.Normal)
    End Sub

    ''' <summary>
    ''' ヘッダーの高さが変更されたとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_ColumnHeadersHeightChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.ColumnHeadersHeightChanged
        ShowMenuComboBox(EnumOperation.Normal)
    End Sub

    ''' <summary>
    ''' データの値が検証される時に発生する（バリデーション: Validating。 検証処理の始まり）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating

        ' Only the set value column (index 4) in rows with a destination ID is checked; all other
        ' edits pass unchecked.
        If 4 <> e.ColumnIndex Then
            Exit Sub
        End If

        Dim row As DataGridViewRow = DataGridView1.Rows(e.RowIndex)
        If System.String.IsNullOrEmpty(CType(row.Cells(EnumColumn.DstID).Value, String)) Then
            Exit Sub
        End If

        ' A rejected edit is cancelled and e.Cancel is set, which restores the cell and keeps
        ' focus on it. An empty entry is accepted only on a row that repeats the ID of the row
        ' above, whose text CellFormatting already shows as empty.
        Dim sv As String = CType(e.FormattedValue, String)
        If System.String.IsNullOrEmpty(sv) Then
            '   ヌルの検証（表示一覧から除外されない行（ヌルがなくなる）へのリセットの保留（ヌルの継続）を許可）
            If IsTheSameCellValue(e.RowIndex) = False Then
                '   バリデーションを失敗し、入力フォーカスの移動を保留にし、セル値を元に戻す（ヌル値へのリセットを拒否）
                DataGridView1.CancelEdit()
                e.Cancel = True
            End If
            Exit Sub
        Else
            '   中身があり、変換先の文字列形式が列挙（ヘルプ）なら
            Dim reParam As String = CType(row.Cells(EnumColumn.DstID).Value, String)
            ' Menu parameters, and a missing entry, accept either the number equal to the current
            ' user value or text found in the entry's list: ValueStrings for "Menu", Strings for
            ' "MenuOnly".
            Dim ix As Integer = mParameterTranslator.DestinationParameter.GetParamInfoIndex(reParam)
            Dim pix As INVInfoClass.ParamInfoTbl = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix)
            If IsNothing(pix) OrElse pix.DisplayKind = "Menu" OrElse pix.DisplayKind = "MenuOnly" Then
                Dim v As Double = 0
                '   メニュー列挙形式ならば文字列の内容が列挙内容であることを検証
                If Double.TryParse(sv, v) Then
                    ' A numeric entry is accepted at once only when it equals the stored value;
                    ' any other number must also match a list string.
                    If CType(sv, Double) = pix.UserValue Then
                        Exit Sub
                    End If
                End If
                Dim found As Boolean = False
                If pix.DisplayKind = "Menu" Then
                    For Each s As String In pix.ValueStrings
                        If sv.Equals(s) Then
                            found = True
                            Exit For
                        End If
                    Next
                ElseIf pix.DisplayKind = "MenuOnly" Then
                    For Each s As String In pix.Strings
                        If sv.Equals(s) Then
                            found = True
                            Exit For
                        End If
                    Next

                End If
                '   メニュー文字列がリストに一致しない
                If Not found Then
                    ' バリデーションを失敗し、入力フォーカスの移動を保留にする
                    DataGridView1.CancelEdit()
                    e.Cancel = True
                End If
            Else    '   メニューではない場合
                '   データ列が数値枠に漏れていたら
                Dim v As Double = 0
                ' Other parameters need text that parses as a Double within the Long range.
                ' Example: "1e20" exceeds about 9.22e18 and is rejected; range limits are left to
                ' the grading in ValidateRowValue.
                If Not Double.TryParse(sv, v) OrElse (v > Long.MaxValue Or v < Long.MinValue) Then
                    ' バリデーションを失敗し、入力フォーカスの移動を保留にする
                    DataGridView1.CancelEdit()
                    e.Cancel = True
                End If
            End If
        End If
        '------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' 値のセル値が確証された時（バリデーション: Validated。 検証完了。）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValidated
        ' Runs after CellValidating has accepted a value, and acts only while the set value cell
        ' is in edit mode, so leaving other cells does nothing. It stores and grades the new
        ' value, recolours the row, then copies the cell text to every other row with the same
        ' destination ID and recolours those rows.
        Dim row As DataGridViewRow = DataGridView1.Rows(e.RowIndex)
        If row.Cells(EnumColumn.SetValue).IsInEditMode = True Then
            '▲を消す事によってValidatedになる(2008/08/26)
            If System.String.IsNullOrEmpty(CType(row.Cells(EnumColumn.SetValue).Value, String)) Then
                'UndoRedo用値記録スタック
                '▲操作中に▲を消す場合、この値を入れないことで１ステップでスキップする
                Exit Sub
            End If
            '前回の値と値が異なっている時にバックカラーを変更する
            Dim reParam As String = CType(row.Cells(EnumColumn.DstID).Value, String)
            ' A row without a destination ID cannot hold a value, so any entry there is cleared.
            If reParam Is Nothing Then
                If DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing = False Then
                    DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Nothing
                End If
                Exit Sub
            End If
            Dim ix As Integer = mParameterTranslator.DestinationParameter.GetParamInfoIndex(reParam)
            Dim pi As INVInfoClass.ParamInfoTbl = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix)
            ValidateRowValue(pi, row, reParam, ix)
            ShowBackColor(DataGridView1.Rows(e.RowIndex))

            ' setV is read after ValidateRowValue has rewritten the cell, so the other rows
            ' receive the display form of the stored value.
            Dim rows As New List(Of DataGridViewRow)
            Dim setV As String = CType(row.Cells(EnumColumn.SetValue).Value, String)
            For Each r As DataGridViewRow In DataGridView1.Rows
                If (Not r.Cells(EnumColumn.DstID) Is Nothing) And (Not r.Cells(EnumColumn.SetValue).Value Is Nothing) AndAlso _
                    r.Cells(EnumColumn.DstID).Value.ToString.Equals(reParam) AndAlso r.Cells(EnumColumn.SetValue).Value <> setV Then
                    rows.Add(r)
                End If
            Next
            For Each r As DataGridViewRow In rows
                r.Cells(EnumColumn.SetValue).Value = setV
                ShowBackColor(r)
            Next
        End If
    End Sub

    ''' <summary>
    ''' コンボボックスの変更コミット時に発生
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks>全ての編集モード画コンボボックスの値と入力値を同期する。</remarks>
    Private Sub ComboBox1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectionChangeCommitted
        ' Applies a menu pick. The combo's Name gives the destination ID, and the current value
        ' text and the picked label go to ChangeSettingValue as an undoable change. The result is
        ' graded Good or Warning directly from ValidateValue, without the live-device Confirmation
        ' check that ValidateRowValue makes. The current cell and every other row with that ID are
        ' then rewritten from the stored value.
        Dim combo As ComboBox = CType(sender, ComboBox)
        Dim reParam As String = combo.Name
        Dim ix As Integer = mParameterTranslator.DestinationParameter.GetParamInfoIndex(reParam)
        Dim pi As INVInfoClass.ParamInfoTbl = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix)
        Dim undo As Boolean = ChangeSettingValue("New", reParam, pi.GetUserValueStringCulture(), CType(combo.SelectedItem, String))
        '   ここでユーザー値をセルが操作したため適切なクオリファインを行う
        pi = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(ix)
        If pi.ValidateValue(pi.UserValue) Then
            mParameterTranslator.Quality.Item(reParam) = TransItem.QualityLevel.Good
        Else
            mParameterTranslator.Quality.Item(reParam) = TransItem.QualityLevel.Warning
        End If
        '   現在のコンボボックスの値をカレントセルの値として設定
        ChangeCurrentComboBoxText()
        '   行の比較とメニューのセットを行うため行を選択
        Dim rows As New List(Of DataGridViewRow)
        For Each r As DataGridViewRow In DataGridView1.Rows
            If (Not r.Cells(EnumColumn.DstID) Is Nothing) And (Not r.Cells(EnumColumn.SetValue).Value Is Nothing) AndAlso _
                r.Cells(EnumColumn.DstID).Value.ToString.Equals(reParam) AndAlso Not r.Cells(EnumColumn.SetValue).Value.ToString.Equals(combo.SelectedItem.ToString) Then
                rows.Add(r)
            End If
        Next
        For Each r As DataGridViewRow In rows
            '   変更すべき共通の行のメニューセルの値を変更
            ChangeTargetComboBoxText(r)
        Next
    End Sub


    ''' <summary>
    ''' タイトルクリック時の制御を行う
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick

    End Sub

    ''' <summary>
    ''' セル描画直前に呼び出す。（セル自動再描画の手段として使う。）
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DataGridView1.CellPainting
        ' Rows never draw a bottom border, and each cell's top border follows the grid's setting.
        ' From row 1 on, in columns 3 and up, a row that repeats the destination ID of the row
        ' above loses its top border, so the group looks like one merged cell.
        e.AdvancedBorderStyle.Top = DataGridView1.AdvancedCellBorderStyle.Top
        e.AdvancedBorderStyle.Bottom = DataGridViewAdvancedCellBorderStyle.None

        If e.ColumnIndex < 3 Then
            Exit Sub
        End If

        If e.RowIndex < 1 Or e.ColumnIndex < 0 Then
            Exit Sub
        End If
        '   ひとつ上の行と一致している場合 罫線を消す処理
        If IsTheSameCellValue(e.RowIndex) Then
            e.AdvancedBorderStyle.Top = DataGridViewAdvancedCellBorderStyle.None
        End If
    End Sub

    ''' <summary>
    ''' セル書式が適用されたとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DataGridView1.CellFormatting
        ' For columns 3 and up, a row that repeats the previous row's destination ID shows empty
        ' text and becomes read-only. Only the displayed value changes; the cell values themselves
        ' stay as they are.
        If e.ColumnIndex < 3 Then
            Exit Sub
        End If

        If 0 = e.RowIndex Then
            Exit Sub
        End If

        If IsTheSameCellValue(e.RowIndex) Then
            e.Value = ""
            DataGridView1(e.ColumnIndex, e.RowIndex).ReadOnly = True
        End If
    End Sub

    ''' <summary>
    ''' 選択されたセル、又は行が変更されたとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        ' Snaps the current cell to a group and selects that group. After Down it moves forward
        ' past rows that repeat the ID of the row above; otherwise it moves up to the group's
        ' first row. The handler is detached while SetSelectedLine changes the selection, so it
        ' does not run again for each row selected.
        If Not DataGridView1.CurrentCell Is Nothing Then
            Dim startRow As Integer = DataGridView1.CurrentCell.RowIndex
            Dim col As Integer = DataGridView1.CurrentCell.ColumnIndex
            If mKeyDown = Keys.Down Then
                While IsTheSameCellValue(startRow - 1, False)
                    startRow = startRow + 1
                    ' If the forward walk reaches the end of the grid, it starts again one row
                    ' above the current row.
                    If startRow = DataGridView1.Rows.Count Then
                        startRow = DataGridView1.CurrentCell.RowIndex - 1
                    End If
                End While
            Else
                While IsTheSameCellValue(startRow)
                    startRow = startRow - 1
                End While
            End If

            DataGridView1.CurrentCell = DataGridView1(col, startRow)
            RemoveHandler DataGridView1.SelectionChanged, AddressOf DataGridView1_SelectionChanged
            SetSelectedLine(startRow)
            AddHandler DataGridView1.SelectionChanged, AddressOf DataGridView1_SelectionChanged
        End If
        ' Reset so a later selection change without a Down key snaps upward.
        mKeyDown = 0
    End Sub

    ''' <summary>
    ''' キーが押されたとき
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        ' Only the key code is kept; modifier keys are ignored.
        mKeyDown = e.KeyCode
    End Sub

#End Region

#Region "ファンクションボタン押下"

    ''' <summary>
    ''' 閉じるボタンメソッド
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Cancel discards the translation: nothing is copied to the live device before the control
        ' is released.
        PrepareToRelease()

    End Sub

    ''' <summary>
    ''' 適用ボタンメソッド
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ' Asks for confirmation with Cancel as the default button. On OK the destination table is
        ' copied into the live device table and pushed to the host parameters, then the control is
        ' released. If any step throws, the error is traced and shown and the form stays open,
        ' with the steps that already ran left in effect.
        Dim dr As DialogResult = MessageBox.Show(Me, My.Resources.Strings.TranslationResultQuery, My.Resources.Strings.Confirmation, MessageBoxButtons.OKCancel, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
        If dr = DialogResult.OK Then
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Try
                '   PrepareToRelease 時に何度でもコピーするため保持されなければならない。
                mFdtInterfaceImpl.InvInfoCls.DataCopy(mParameterTranslator.DestinationParameter)

                '2009/05/20 追加 : 得体の知れないパラメータ更新のための処置
                mFdtInterfaceImpl.Parameter.VariableReNew()

                '   パラメータセット（インバーター多数に対応する）------------
                mFdtInterfaceImpl.Parameter.SetParameter("FDT", mFdtInterfaceImpl.Parameter.GetXmlDocument())

                ' Default values are copied index by index, so the live table must have at least
                ' as many entries as the destination table, in the same order.
                For t_ix As Integer = 0 To mParameterTranslator.DestinationParameter.INVInfo.ParamInfo.Length - 1
                    mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(t_ix).DefaultValue = mParameterTranslator.DestinationParameter.INVInfo.ParamInfo(t_ix).DefaultValue
                Next

                '===========================================================================================

                '2009/05/20 変換先の既存パラメータに対する再初期化
                mFdtInterfaceImpl.Parameter.VariableReNew()
                ' After the second VariableReNew, each parameter's UI value and attributes are
                ' refreshed by ID, then one change notification is sent.
                For Each pi As INVInfoClass.ParamInfoTbl In mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo
                    mFdtInterfaceImpl.Parameter.UpdateUIParameterValueAndAttribute(pi.Identifier)
                Next
                mFdtInterfaceImpl.Parameter.NotifyChanged()
                '===========================================================================================


            Catch ex As Exception
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, ex.Message)
                MessageBox.Show(Me, ex.Message, My.Resources.Strings.DataConverterBTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            Finally
                System.Windows.Forms.Cursor.Current = Cursors.Default
            End Try

            '2009/04/07
            PrepareToRelease()
        End If

    End Sub

    ''' <summary>
    ''' 保存ボタンメソッド
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' On an export failure it shows the second ";"-separated part of the FileSaveError
        ' resource, traces it with the exception message and reports it to the host through
        ' mDtmEvents; the form stays open either way.
        Me.SaveFileDialog1.Filter = "csv File(*.csv)|*.csv|All File(*.*)|*.*"
        '   DataConverterBのダイアログボックスから操作
        Dim drc As DialogResult = Me.SaveFileDialog1.ShowDialog()
        If drc <> DialogResult.OK Then
            Exit Sub
        End If
        Dim errorMessage As String = String.Empty
        Dim anotherResult As Boolean = ExportTranslation(Me.SaveFileDialog1.FileName, errorMessage)
        If anotherResult = False Then
            Dim anotherDeviceError() As String = My.Resources.Strings.FileSaveError.Split(";"c)
            MessageBox.Show(anotherDeviceError(1), My.Resources.Strings.DataConverterBTitle, MessageBoxButtons.OK, MessageBoxIcon.Error)
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, anotherDeviceError(1) & errorMessage)
            mDtmEvents.OnErrorMessage(mFdtInterfaceImpl.SystemTag, anotherDeviceError(1))
            Exit Sub
        End If

    End Sub

#End Region

#Region "イベント"

    ''' <summary>
    ''' Undo and Redo change only the destination table; the grid is then rebuilt from it on the
    ''' next paint, which also refreshes colours and groups.
    ''' </summary>
    Private Sub ToolStripMenuItemUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemUndo.Click
        If mUndoStack.Count = 0 Then Exit Sub
        ChangeSettingValue("Undo", Nothing, Nothing, Nothing)
        mGridDataRenewing = True
        Me.Invalidate()
    End Sub

    Private Sub ToolStripMenuItemRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItemRedo.Click
        If mRedoStack.Count = 0 Then Exit Sub
        ChangeSettingValue("Redo", Nothing, Nothing, Nothing)
        mGridDataRenewing = True
        Me.Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Grid rebuilds happen during painting: code that sets mGridDataRenewing and invalidates
        ' gets one ShowParameterData call here. The flag is cleared before ShowMenuComboBox
        ' because that method hides the combo while the flag is set.
        If mGridDataRenewing Then
            ShowParameterData(mParameterTranslator.SourceParameter, mParameterTranslator.DestinationParameter)
            mGridDataRenewing = False
            ShowMenuComboBox(EnumOperation.Normal)
        End If
        MyBase.OnPaint(e)
    End Sub

#End Region

End Class
End Namespace
