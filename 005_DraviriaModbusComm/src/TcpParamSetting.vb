' Provides a COM-visible settings panel, hosted through IDtmActiveXControl, for editing Modbus TCP
' connection parameters: host IP, scan range, connect, send and receive timeouts, and keep-alive.
' Init binds the control to the DTM, marks the function attribute as toggled, loads the NIC list
' into the grid, parses the "FDT" parameter XML into a DtmParameter and copies its values into the
' controls. Selecting a grid row fills the host IP and a scan range computed from that NIC. Key
' and text events recompute validity flags that gate the apply button. Apply writes the controls
' back and hands the XML to the DTM, cancel-edit re-reads it, and PrepareToRelease restores the
' attribute and notifies the shared closed handlers asynchronously.
Imports Jigfdt.Fdt100
Imports Draviria.DeviceSchema
Imports Draviria.FdtChannelCollection
Imports System.Net.NetworkInformation

<ComClass(TcpParamSetting.ClassId, TcpParamSetting.InterfaceId, TcpParamSetting.EventsId)> _
<System.Runtime.InteropServices.ComVisible(True)> _
Public Class TcpParamSetting
    Inherits UserControl
    Implements IDtmActiveXControl
    ''' <summary>
    ''' The three constants are read by the ComClass attribute above, so changing any of them
    ''' changes the COM class, interface and events identities that hosts bind to.
    ''' </summary>
    Public Const ClassId As String = "919904AA-0110-488d-BD79-EDA362B9313D"
    Public Const InterfaceId As String = "0866C4A4-4575-4b7e-A11D-36E0B4BDA4A8"
    Public Const EventsId As String = "75CB887E-FE77-46ae-882B-ECC75C50591D"
#Region "メンバー変数"
    ''' <summary>FunctionName</summary>
    Public Const FunctionName As String = "TcpParameterize"
    ''' <summary>IDtm</summary>
    Private mIDtm As IDtm
    ''' <summary>CommMainImpl</summary>
    Private mCommMain As CommMainImpl
    ''' <summary>InvokeId</summary>
    Private mInvokeId As String
    ''' <summary>FunctionAttribute</summary>
    Private mFunctionProp As New FunctionAttribute
    ''' <summary>DtmParameter</summary>
    Private mParameter As DtmParameter
    ''' <summary>NICの一覧</summary>
    Private mNICList As New List(Of NICItem)
    ''' <summary>検索時にTrue</summary>
    Private mIsInitialize As Boolean = True
    ''' <summary>DTMリスト</summary>
    Private mDtmList As IDictionary(Of String, DeviceConnection)
    ''' <summary>Modbus TCPマネージャ</summary>
    Private mTcpManager As ModbusTcpConManager = Nothing
    ''' <summary>HostIPの入力チェック</summary>
    Private mValid_HostIP As Boolean = True
    ''' <summary>スキャン範囲の入力チェック</summary>
    Private mValid_ScanRange As Boolean = True
    ''' <summary>接続タイムアウトの入力チェック</summary>
    Private mValid_ConnectTimeout As Boolean = True
    ''' <summary>送信タイムアウトの入力チェック</summary>
    Private mValid_SendTimeout As Boolean = True
    ''' <summary>受信タイムアウトの入力チェック</summary>
    Private mValid_ReceiveTimeout As Boolean = True
    ''' <summary>Keep Alive周期の入力チェック</summary>
    Private mValid_KeepAlivePeriod As Boolean = True
    ''' <summary>デフォルトでTCP通信は自IPとする</summary>
    Private Const DEF_CHECKHOSTIP As Boolean = True
    ''' <summary>最大文字長</summary>
    Private Const IpMaxLength As Integer = 39
    ''' <summary>列番号</summary>
    Private Enum EnumColumn As Short
        ''' <summary>番号列</summary>
        No
        ''' <summary>IPアドレス列</summary>
        IP
        ''' <summary>サブネット列</summary>
        Subnet
        ''' <summary>NIC列</summary>
        NIC
    End Enum
#End Region
#Region "プロパティ"
    ''' <summary>
    ''' HostIPを選択されている場合Trueを返す
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property IsCheckedHostIP() As Boolean
        Get
            ' Returns True when the checkbox is cleared. In that state txtHostIP is enabled and
            ' its typed address is saved by btnApply_Click. ReadDtmParameter checks the box when
            ' the stored address is empty.
            Return Not chkHostIP.Checked
        End Get
    End Property

    ''' <summary>
    ''' フォーカス行インデックス
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property RowIndex() As Integer
        Get
            ' CurrentCell is Nothing when the grid has no selection. Row 0 is reported then, so
            ' FocusRowItem falls back to the first NIC if one exists.
            If Not IsNothing(dgIP.CurrentCell) Then
                Return dgIP.CurrentCell.RowIndex
            End If
            Return 0
        End Get
    End Property
    ''' <summary>
    ''' フォーカス行を返す
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend ReadOnly Property FocusRowItem() As NICItem
        Get
            ' Guards against the grid and mNICList being out of step. With an empty list, Count is
            ' 0 and Nothing is returned, and callers check for that before use.
            If mNICList.Count > RowIndex Then
                Return mNICList.Item(RowIndex)
            End If
            Return Nothing
        End Get
    End Property

#End Region
#Region "公開関数"
    ''' <summary>
    ''' 初期化
    ''' </summary>
    ''' <param name="invokeId">定数ID</param>
    ''' <param name="functionCall">ファンクションコール</param>
    ''' <param name="dtm">本体通諜クラス</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Init(ByVal invokeId As String, ByVal functionCall As String, ByVal dtm As IDtm) As Boolean Implements IDtmActiveXControl.Init
        SharedResource.TraceEvent(TraceEventType.Information, 0, "IDtmActiveXControl::Init")
        mIDtm = dtm
        ' Both fields point at the same dtm object. The cast throws InvalidCastException if the
        ' host passes an IDtm that is not a CommMainImpl.
        mCommMain = CType(dtm, CommMainImpl)
        mInvokeId = invokeId
        'Check Function Call
        Dim display As Boolean
        ' When the attribute for FunctionName exists, it is marked toggled and not enabled, and
        ' the change is pushed with NotifyChanged. Otherwise mFunctionProp becomes Nothing, so
        ' PrepareToRelease skips restoring it.
        If (CType(mIDtm, CommMainImpl).FunctionInfo.GetFunctionAttribute(FunctionName, mFunctionProp) = True) Then
            mFunctionProp.ToggleBool = True
            mFunctionProp.EnabledBool = False
            CType(mIDtm, CommMainImpl).FunctionInfo.SetFunctionAttribute(FunctionName, mFunctionProp)
            CType(mIDtm, CommMainImpl).FunctionInfo.NotifyChanged()
            display = True
        Else
            mFunctionProp = Nothing
            display = False
        End If
        ' Find Device Instance Pointer
        Dim model As String = String.Empty
        Dim channels As Draviria.FdtChannelCollection.ChannelCollection = CType(mIDtm, CommMainImpl).ChannelList
        Dim channelNumber As Integer = channels.Count
        ' Channels are scanned in order. The first channel with the ModbusSLUuid or ModbusUSBUuid
        ' protocol makes Init fail at once, while the first TCP channel supplies mDtmList and ends
        ' the loop. Channels after that TCP channel are not examined.
        For i As Integer = 0 To channelNumber - 1 Step 1
            If (CType(channels(i), IChannel).ProtocolId = CommMainImpl.ModbusSLUuid) Then
                Return False
            ElseIf (CType(channels(i), IChannel).ProtocolId = CommMainImpl.ModbusUSBUuid) Then
                Return False
            ElseIf (CType(channels(i), IChannel).ProtocolId = CommMainImpl.ModbusTCPUuid) Then
                model = CommMainImpl.ModbusTCPUuid

                mDtmList = CType(channels(i), IChannel).LinkedDtmList
                Exit For
            End If
        Next
        ' Created before the parameter checks below, so it exists even when Init later returns
        ' False.
        mTcpManager = New ModbusTcpConManager(64)

        'NIC一覧を取得
        If Not (IpNetworkProps.GetNICListByWMI(mNICList)) Then
            IpNetworkProps.GetNICListByNetworkInterface(mNICList)
        End If

        ' Further Check to avoid storing invalid property
        If (TypeOf (mIDtm) Is IDtmParameter) = False Then
            Return False
        End If
        ' Any failure while reading or parsing the parameter XML is logged, the DTM references are
        ' dropped, and Init returns False with mParameter left as Nothing.
        Try
            Dim param As String = CType(mIDtm, IDtmParameter).GetParameters("FDT")
            mParameter = New DtmParameter()
            mParameter.CommMain = Nothing
            mParameter.Init(param)
        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message + Chr(13) + ex.StackTrace)
            mParameter = Nothing
            mIDtm = Nothing
            mInvokeId = Nothing
            Return False
        End Try

        ' The order of adding gives index 0 to the disable text and index 1 to the enable text.
        ' ReadDtmParameter uses the stored KeepAliveEnable value directly as this index, and
        ' btnApply_Click saves the index back.
        cmbKeepAliveFunc.Items.Add(My.Resources.DisableText)
        cmbKeepAliveFunc.Items.Add(My.Resources.EnableText)

        ' Initialize sets defaults and fills the grid, and ReadDtmParameter then overwrites the
        ' defaults with stored values. mIsInitialize stays True through both calls, so the grid
        ' selection handler returns early and the IP checks pass everything until it is cleared
        ' here.
        Initialize()
        ReadDtmParameter()
        mIsInitialize = False

        Return True
    End Function

    ''' <summary>
    ''' 現在のコントロール解放
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function PrepareToRelease() As Boolean Implements IDtmActiveXControl.PrepareToRelease
        'Cleaning Code
        If Not (mFunctionProp Is Nothing) Then
            ' Reverses the marking done in Init: toggled off, enabled again, then notified. This
            ' step is skipped when Init found no attribute.
            mFunctionProp.ToggleBool = False
            mFunctionProp.EnabledBool = True
            mCommMain.FunctionInfo.SetFunctionAttribute(FunctionName, mFunctionProp)
            mCommMain.FunctionInfo.NotifyChanged()
        End If

        mParameter = Nothing

        ' Each subscriber of the shared ApplicationClosedHandler is started with BeginInvoke, and
        ' ApplicationClosedCallback ends the call. The args capture mInvokeId and mIDtm before
        ' those fields are cleared below.
        Dim args As New ApplicationEventArgs
        With args
            .InvokeId = mInvokeId
            .IDtmPtr = mIDtm
            Dim caller As ApplicationClosedDelegate
            For Each del As [Delegate] In ApplicationClosedHandler.GetInvocationList
                caller = CType(del, ApplicationClosedDelegate)
                caller.BeginInvoke(args, New AsyncCallback(AddressOf ApplicationClosedCallback), caller)
            Next
        End With

        ' The references are cleared only after they have been copied into args for the
        ' asynchronous notifications.
        mIDtm = Nothing
        mCommMain = Nothing
        mInvokeId = Nothing

        Return True
    End Function
#End Region
#Region "デリゲート"
    ''' <summary>
    ''' アプリケーション終了通知
    ''' </summary>
    ''' <remarks></remarks>
    Public Delegate Sub ApplicationClosedDelegate(ByVal args As ApplicationEventArgs)
    ''' <summary>
    ''' ActiveXコントロール終了通知
    ''' </summary>
    ''' <remarks></remarks>
    Public Delegate Sub ActiveXControlClosingDelegate(ByVal args As ApplicationEventArgs)
#End Region
#Region "shared class member handler"
    ''' <summary>
    ''' Shared fields, so a handler attached once receives notifications from every instance of this
    ''' control.
    ''' </summary>
    Friend Shared ApplicationClosedHandler As ApplicationClosedDelegate ' 1.2
    Friend Shared ActiveXControlClosingHandler As ActiveXControlClosingDelegate 'ver.1.3.0.0
    ''' <summary>
    ''' Completes a call started in PrepareToRelease. EndInvoke rethrows any exception raised by the
    ''' handler, here on the callback's thread.
    ''' </summary>
    Private Shared Sub ApplicationClosedCallback(ByVal ar As IAsyncResult)
        Dim caller As ApplicationClosedDelegate = CType(ar.AsyncState, ApplicationClosedDelegate)
        caller.EndInvoke(ar)
    End Sub

    ''' <summary>
    ''' Completes a call started in btnClose_Click in the same way.
    ''' </summary>
    Private Shared Sub ActiveXControlClosingCallback(ByVal ar As IAsyncResult)
        Dim caller As ActiveXControlClosingDelegate = CType(ar.AsyncState, ActiveXControlClosingDelegate)
        caller.EndInvoke(ar)
    End Sub


#End Region
#Region "ボタンイベント"
    ''' <summary>
    ''' キャンセルボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        'fire Parent to close you
        Dim args As New ApplicationEventArgs
        ' Only signals ActiveXControlClosingHandler subscribers with this control's invoke id and
        ' DTM. Nothing is released or saved here.
        With args
            .InvokeId = mInvokeId
            .IDtmPtr = mIDtm 'ver.1.3.0.0

            Dim caller As ActiveXControlClosingDelegate
            For Each del As [Delegate] In ActiveXControlClosingHandler.GetInvocationList
                caller = CType(del, ActiveXControlClosingDelegate)
                caller.BeginInvoke(args, New AsyncCallback(AddressOf ActiveXControlClosingCallback), caller)
            Next

        End With
    End Sub

    ''' <summary>
    ''' 変更ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click

        ' Update New Parameter
        Me.Cursor = Cursors.WaitCursor

        Dim connect As Integer
        Dim send As Integer
        Dim recv As Integer
        Dim keepenable As Integer
        Dim keepTime As Integer
        Dim scanFrom As String
        Dim scanTo As String
        Dim hostIP As String = String.Empty

        ' The host IP is written only when the checkbox is cleared. Otherwise the stored IpAddress
        ' entry is left as it was.
        If Me.IsCheckedHostIP Then
            hostIP = IpNetworkProps.GetFullIpAddressString(Me.txtHostIP.Text)
        End If
        ' NumericUpDown.Value is Decimal and is converted implicitly to Integer here.
        connect = Me.nuConnection.Value
        send = Me.nuSend.Value
        recv = Me.nuReceive.Value
        ' Saves 0 or 1, matching the item order set in Init, or -1 if nothing is selected.
        keepenable = Me.cmbKeepAliveFunc.SelectedIndex
        keepTime = Me.nuKeepAlivePeriod.Value
        scanFrom = IpNetworkProps.GetFullIpAddressString(Me.txtScanFrom.Text)
        scanTo = IpNetworkProps.GetFullIpAddressString(Me.txtScanTo.Text)

        Try

            If Me.IsCheckedHostIP Then
                mParameter.VariantList("IpAddress").SetValue(hostIP)
            End If
            mParameter.VariantList("ConnectTimeout").SetValue(connect)
            mParameter.VariantList("SendTimeout").SetValue(send)
            mParameter.VariantList("RecvTimeout").SetValue(recv)
            mParameter.VariantList("KeepAliveEnable").SetValue(keepenable)
            mParameter.VariantList("KeepAliveInterval").SetValue(keepTime)
            mParameter.VariantList("ScanStartIP").SetValue(scanFrom)
            mParameter.VariantList("ScanEndIP").SetValue(scanTo)
            ' The DTM receives the XML built from mParameter after all of the entries above have
            ' been set.
            Dim result As String = CType(mIDtm, IDtmParameter).SetParameters("FDT", mParameter.GetXmlDocument())

        Catch ex As Exception
            ' A failure at any step logs the message and stack trace and drops the parameter and
            ' DTM references.
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message + Chr(13) + ex.StackTrace)
            mParameter = Nothing
            mIDtm = Nothing
            mInvokeId = Nothing
        Finally
            ' Runs whether or not the save succeeded, so the wait cursor never stays on.
            Me.Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' 編集取消ボタン処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btnCanselEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCanselEdit.Click
        ' Discards unsaved edits by reloading every control from mParameter, which holds the
        ' values last read or applied.
        Call ReadDtmParameter()

    End Sub
#End Region
#Region "コントロールイベント"
    ''' <summary>
    ''' フォーカス行が変わるときの処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub dgIP_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgIP.CurrentCellChanged

        ' フォームの初期化中操作したのか？
        If mIsInitialize Then
            ' Filling the grid during Init raises this event. Returning here keeps the first row
            ' from overwriting the stored host IP and scan range that ReadDtmParameter loads.
            Return
        End If
        If Me.FocusRowItem Is Nothing Then
            Return
        End If

        ' HostIPに値を入力
        Me.txtHostIP.Text = Me.FocusRowItem.IPAddress

        '抽出処理
        Dim item As New NICItem()
        Dim ip As String = String.Empty
        Dim subnet As String = String.Empty
        Dim ret As Boolean = False
        ' The scan boxes are cleared first, so a NIC whose range cannot be computed leaves them
        ' empty instead of keeping the previous row's range.
        Me.txtScanFrom.Text = String.Empty
        Me.txtScanTo.Text = String.Empty
        ' A separate NICItem with string copies of the address fields and the type is passed to
        ' CalcScanRange.
        If Not (Me.FocusRowItem.IPAddress Is Nothing) Then
            item.IPAddress = Me.FocusRowItem.IPAddress.ToString()
        End If
        If Not (Me.FocusRowItem.Subnet Is Nothing) Then
            item.Subnet = Me.FocusRowItem.Subnet.ToString()
        End If
        item.Type = Me.FocusRowItem.Type

        ' The out arguments named ip and subnet receive the range start and end shown in the From
        ' and To boxes. Assigning those boxes fires their TextChanged validation.
        ret = IpNetworkProps.CalcScanRange(item, ip, subnet)

        If ret = False Then
            Return
        End If

        ' スキャン範囲を表示
        Me.txtScanFrom.Text = ip
        Me.txtScanTo.Text = subnet

    End Sub
    ''' <summary>
    ''' HostIPチェックボタン押下時のイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub chkHostIP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHostIP.CheckedChanged
        ' Checked means no host address is entered, so the textbox is disabled. Its text is kept
        ' but is not saved by btnApply_Click.
        If Me.chkHostIP.Checked Then
            Me.txtHostIP.Enabled = False
        Else
            Me.txtHostIP.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' HostIPフォームのキー処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtHostIP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtHostIP.KeyPress
        ' The key is filtered first. The validity check then sees the text before this key is
        ' applied, because KeyPress precedes the change, and TextChanged rechecks it afterwards.
        CheckPressKeyIpAddr(sender, e, IpMaxLength)

        mValid_HostIP = IsValid_HostIp()
        SetBtnApplyEnable()
    End Sub
    ''' <summary>
    ''' HostIPフォームの値が変更された追加
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtHostIP_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtHostIP.TextChanged
        mValid_HostIP = IsValid_HostIp()
        SetBtnApplyEnable()
    End Sub
    ''' <summary>
    ''' スキャン開始アドレスフォームのキー処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtScanFrom_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtScanFrom.KeyPress
        CheckPressKeyIpAddr(sender, e, IpMaxLength)

        mValid_ScanRange = IsValid_ScanRange()
        SetBtnApplyEnable()
    End Sub
    ''' <summary>
    ''' スキャン開始アドレスフォームの値が変更された追加
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtScanFrom_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScanFrom.TextChanged
        ' Only this box is parsed here, and IsValid_ScanRange then checks both boxes and their
        ' order. An empty string fails TryParse, so clearing the box by hand after Init marks the
        ' range invalid here, even though IsValid_ScanRange accepts both boxes empty.
        Dim valid As Boolean = CheckTextChangedIpAddr(Me.txtScanFrom.Text)
        If (valid = False) Then
            mValid_ScanRange = False
        Else
            mValid_ScanRange = IsValid_ScanRange()
        End If

        SetBtnApplyEnable()
    End Sub
    ''' <summary>
    ''' スキャン終了アドレスフォームのキー処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtScanTo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtScanTo.KeyPress
        ' Same filtering and pre-key check as the From box.
        CheckPressKeyIpAddr(sender, e, IpMaxLength)

        mValid_ScanRange = IsValid_ScanRange()
        SetBtnApplyEnable()
    End Sub
    ''' <summary>
    ''' スキャン終了アドレスフォームの値が変更された追加
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub txtScanTo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtScanTo.TextChanged
        ' Mirrors the From handler: this box is parsed alone, then the pair is checked together.
        Dim valid As Boolean = CheckTextChangedIpAddr(Me.txtScanTo.Text)
        If (valid = False) Then
            mValid_ScanRange = False
        Else
            mValid_ScanRange = IsValid_ScanRange()
        End If

        SetBtnApplyEnable()
    End Sub
    ''' <summary>
    ''' 接続タイムアウトのフォーカスが消えた時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nuConnection_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nuConnection.LostFocus
        ' After focus leaves, the committed Value is written back into Text, so the box never
        ' keeps partially typed text that differs from what Apply saves.
        Me.nuConnection.Text = Me.nuConnection.Value.ToString()
    End Sub
    ''' <summary>
    ''' 送信タイムアウトのフォーカスが消えた時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nuSend_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nuSend.LostFocus
        Me.nuSend.Text = Me.nuSend.Value.ToString()
    End Sub
    ''' <summary>
    ''' 受信タイムアウトのフォーカスが消えた時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nuReceive_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nuReceive.LostFocus
        Me.nuReceive.Text = Me.nuReceive.Value.ToString()
    End Sub
    ''' <summary>
    ''' Keep Alive周期のフォーカスが消えた時の処理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub nuKeepAlivePeriod_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles nuKeepAlivePeriod.LostFocus
        Me.nuKeepAlivePeriod.Text = Me.nuKeepAlivePeriod.Value.ToString()
    End Sub
#End Region
    ''' <summary>
    ''' コントロールの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Initialize()
        ' Defaults before stored values are read: host IP checkbox checked, both scan boxes empty,
        ' and keep-alive set to index 1, the enable text.
        Me.chkHostIP.Checked = True
        Me.txtScanFrom.Text = String.Empty
        Me.txtScanTo.Text = String.Empty
        Me.txtHostIP.Text = String.Empty
        Me.cmbKeepAliveFunc.SelectedIndex = 1

        Call InitializeGrid()
        Call ShowGrid()

    End Sub
    ''' <summary>
    ''' DataGridViewの初期化
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitializeGrid()
        Dim culture As System.Globalization.CultureInfo = My.Application.UICulture
        Dim subnet As String = My.Resources.Subnetmask
        Dim prefix As String = My.Resources.Prefix
        ' EnumColumn gives the designer column indexes No=0, IP=1, Subnet=2 and NIC=3. The Subnet
        ' header joins two resource strings on two lines.
        Me.dgIP.Columns(CType(EnumColumn.Subnet, Integer)).HeaderText = subnet + " /" + Environment.NewLine + prefix
        Me.dgIP.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        '文字数に応じて幅が変わるように設定してある
        For Each col As DataGridViewColumn In Me.dgIP.Columns
            col.HeaderCell.Style.WrapMode = DataGridViewTriState.NotSet
        Next
        Me.dgIP.Columns(CType(EnumColumn.No, Integer)).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

    End Sub
    ''' <summary>
    ''' DataGridViewの一覧を表示する
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ShowGrid()
        ' Rows are cleared first so repeated calls don't duplicate entries. The cell order in each
        ' row must follow EnumColumn.
        Me.dgIP.Rows.Clear()
        For Each item As NICItem In mNICList
            Me.dgIP.Rows.Add(New String() {item.No.ToString(), item.IPAddress, item.Subnet, item.Nic})
        Next
    End Sub

    ''' <summary>
    ''' DTMのパラメータを読み込み
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ReadDtmParameter()
        Dim tmp As Integer
        Try
            ' An empty stored address checks the host IP box. Any other value unchecks it, which
            ' also enables the textbox through chkHostIP_CheckedChanged.
            Me.txtHostIP.Text = mParameter.VariantList("IpAddress").ToValue.ToString()
            Me.chkHostIP.Checked = String.IsNullOrEmpty(Me.txtHostIP.Text)
            ' Assigning a Value outside the control's Minimum and Maximum throws
            ' ArgumentOutOfRangeException, which the Catch below handles. Controls already set
            ' before the throw keep their new values, and later ones keep their old values.
            Me.nuConnection.Value = Convert.ToDecimal(mParameter.VariantList("ConnectTimeout").ToValue)
            Me.nuSend.Value = Convert.ToDecimal(mParameter.VariantList("SendTimeout").ToValue)
            Me.nuReceive.Value = Convert.ToDecimal(mParameter.VariantList("RecvTimeout").ToValue)
            ' Text is set explicitly so the displayed text matches the Value that was just loaded.
            Me.nuConnection.Text = Me.nuConnection.Value.ToString()
            Me.nuSend.Text = Me.nuSend.Value.ToString()
            Me.nuReceive.Text = Me.nuReceive.Value.ToString()
            ' The stored number is used as the combo index. A value other than 0 or 1 throws when
            ' assigned and ends in the Catch.
            tmp = Convert.ToInt16(mParameter.VariantList("KeepAliveEnable").ToValue)
            Me.cmbKeepAliveFunc.SelectedIndex = tmp
            Me.nuKeepAlivePeriod.Value = Convert.ToDecimal(mParameter.VariantList("KeepAliveInterval").ToValue)
            Me.nuKeepAlivePeriod.Text = Me.nuKeepAlivePeriod.Value.ToString()
            ' Assigning the scan boxes fires their TextChanged validation. During Init,
            ' mIsInitialize keeps those checks passing.
            Me.txtScanFrom.Text = mParameter.VariantList("ScanStartIP").ToValue.ToString()
            Me.txtScanTo.Text = mParameter.VariantList("ScanEndIP").ToValue.ToString()

        Catch ex As Exception
            SharedResource.TraceEvent(TraceEventType.Error, 0, ex.Message + Chr(13) + ex.StackTrace)
            mParameter = Nothing
            mIDtm = Nothing
            mInvokeId = Nothing
        End Try
    End Sub

#Region "チェック関数"
    ''' <summary>
    ''' フォームのキー処理をチェック
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <param name="maxLength">文字列長</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CheckPressKeyIpAddr(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs, ByVal maxLength As Integer) As String
        ' Builds the text as it would read after this key: the current text with any selection
        ' removed, plus the key appended at the end rather than at the caret.
        Dim newstring As New System.Text.StringBuilder

        If TypeOf sender Is TextBox Then
            If CType(sender, TextBox).SelectionLength > 0 Then
                newstring.Append(CType(sender, TextBox).Text.Remove(CType(sender, TextBox).SelectionStart, CType(sender, TextBox).SelectionLength))
            Else
                newstring.Append(CType(sender, TextBox).Text)
            End If
        End If

        If ("0"c <= e.KeyChar And e.KeyChar <= "9"c) Or e.KeyChar = ":" Or e.KeyChar = "." Or _
            (Convert.ToInt32(e.KeyChar) >= AscW("a"c)) And (Convert.ToInt32(e.KeyChar) <= AscW("f"c)) Or _
            (Convert.ToInt32(e.KeyChar) >= AscW("A"c)) And (Convert.ToInt32(e.KeyChar) <= AscW("F"c)) Then
            newstring.Append(e.KeyChar)
            If newstring.Length > maxLength Then
                e.Handled = True
            End If
        ElseIf e.KeyChar <> vbBack And e.KeyChar <> vbTab Then
            e.Handled = True
        End If

        Return newstring.ToString()
    End Function

    ''' <summary>
    ''' フォームの文字列が変更された時のチェック処理
    ''' </summary>
    ''' <param name="ipString">文字列</param>
    ''' <returns>IPアドレスが正しければTrue</returns>
    ''' <remarks></remarks>
    Private Function CheckTextChangedIpAddr(ByVal ipString As String) As Boolean

        ' 初期化中であればチェックしない
        If mIsInitialize Then
            ' While the form is being filled, every string passes.
            Return True
        End If

        Dim ip As System.Net.IPAddress = Nothing
        ' The text must first parse as an address, and then it must also satisfy IsValidIpAddr.
        If System.Net.IPAddress.TryParse(ipString, ip) = False Then
            Return False
        End If
        Dim ret As Boolean = IpNetworkProps.IsValidIpAddr(ipString)

        If ret = False Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' スキャン範囲のチェック
    ''' </summary>
    ''' <param name="ipFrom">スキャン開始アドレス</param>
    ''' <param name="ipTo">スキャン終了アドレス</param>
    ''' <returns>IPアドレスが正しければTrue</returns>
    ''' <remarks></remarks>
    Private Function CheckScanFromToText(ByVal ipFrom As String, ByVal ipTo As String) As Boolean

        Dim ret As Boolean = True

        ' 初期化中であれば制限しない
        If mIsInitialize Then
            ret = True
            Return ret
        End If

        ' Both ends go through GetFullIpAddressString before parsing and splitting. The loops
        ' index toArgs with fromArgs' indexes, so both strings are expected to yield the same
        ' number of fields.
        Dim fromstring As String = IpNetworkProps.GetFullIpAddressString(ipFrom)
        Dim from As System.Net.IPAddress = Nothing
        If System.Net.IPAddress.TryParse(fromstring, from) = False Then
            ret = False
            Return ret
        End If
        Dim toIpString As String = IpNetworkProps.GetFullIpAddressString(ipTo)
        Dim [to] As System.Net.IPAddress = Nothing
        If System.Net.IPAddress.TryParse(toIpString, [to]) = False Then
            ret = False
            Return ret
        End If

        '両方ともIPv4 または IPv6であるか？
        If Not from.AddressFamily = [to].AddressFamily Then
            ret = False
        Else
            Dim fromArgs() As String
            Dim toArgs() As String
            Dim i As Short

            ' Fields are compared from the left, as hex for IPv6 and decimal for IPv4, and the
            ' first field that differs decides. Equal addresses pass.
            If (from.AddressFamily = Net.Sockets.AddressFamily.InterNetworkV6) Then
                fromArgs = fromstring.ToString.Split(":")
                toArgs = toIpString.ToString.Split(":")
                For i = 0 To fromArgs.Length - 1
                    If (Convert.ToInt32(fromArgs(i), 16) > Convert.ToInt32(toArgs(i), 16)) Then
                        ret = False
                        Exit For
                    ElseIf (Convert.ToInt32(fromArgs(i), 16) < Convert.ToInt32(toArgs(i), 16)) Then
                        Exit For
                    End If
                Next
            ElseIf (from.AddressFamily = Net.Sockets.AddressFamily.InterNetwork) Then
                fromArgs = fromstring.ToString.Split(".")
                toArgs = toIpString.ToString.Split(".")
                Dim fromNum As Integer
                Dim toNum As Integer
                For i = 0 To fromArgs.Length - 1
                    fromNum = Convert.ToInt32(fromArgs(i))
                    toNum = Convert.ToInt32(toArgs(i))
                    If (fromNum > toNum) Then
                        ret = False
                        Exit For
                    ElseIf (fromNum < toNum) Then
                        Exit For
                    End If
                Next
            End If
        End If


        Return ret
    End Function

    ''' <summary>
    ''' IpAddressが使用できるかどうかチェックする
    ''' 入っていないor不正な入力があればNG
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValid_HostIp() As Boolean
        Dim valid As Boolean = True
        ' An empty host IP is valid. Any other text must pass CheckTextChangedIpAddr.
        If String.IsNullOrEmpty(Me.txtHostIP.Text) Then
            '値が入っていなけれはOK（自動IP取得）
            valid = True
        Else
            'IP入力チェック
            valid = CheckTextChangedIpAddr(Me.txtHostIP.Text)
        End If

        Return valid
    End Function

    ''' <summary>
    ''' スキャン範囲が使用できるかどうかチェックする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValid_ScanRange() As Boolean
        Dim valid As Boolean = True
        ' Both boxes empty is valid, and exactly one empty is invalid. Only when both are filled
        ' is the order check run.
        If String.IsNullOrEmpty(Me.txtScanFrom.Text) Then
            If String.IsNullOrEmpty(Me.txtScanTo.Text) Then
                '値が入っていなけれはOK（制限なし）
                valid = True
            Else
                'From&Toの入力項目の不一致（From未入力でToに値が入っている）
                valid = False
            End If
        Else
            If String.IsNullOrEmpty(Me.txtScanTo.Text) Then
                'From&Toの入力項目の不一致（To未入力でFromに値が入っている）
                valid = False
            Else
                '範囲チェック
                If Not CheckScanFromToText(Me.txtScanFrom.Text, Me.txtScanTo.Text) Then
                    valid = False
                End If
            End If
        End If

        Return valid
    End Function

    ''' <summary>
    ''' 接続タイムアウト時間が使用できるかどうかチェックする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValid_ConnectTimeout() As Boolean
        Dim valid As Boolean = True
        ' Accepts 1 to 60 inclusive.
        If ((Me.nuConnection.Value < 1) Or (Me.nuConnection.Value > 60)) Then
            valid = False
        End If

        Return valid
    End Function

    ''' <summary>
    ''' 送信タイムアウト時間が使用できるかどうかチェックする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValid_SendTimeout() As Boolean
        Dim valid As Boolean = True
        ' Accepts 1 to 60 inclusive.
        If ((Me.nuSend.Value < 1) Or (Me.nuSend.Value > 60)) Then
            valid = False
        End If

        Return valid
    End Function

    ''' <summary>
    ''' 受信タイムアウト時間が使用できるかどうかチェックする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValid_ReceiveTimeout() As Boolean
        Dim valid As Boolean = True
        ' Accepts 1 to 60 inclusive.
        If ((Me.nuReceive.Value < 1) Or (Me.nuReceive.Value > 60)) Then
            valid = False
        End If

        Return valid
    End Function

    ''' <summary>
    ''' Keep Alive時間が使用できるかどうかチェックする
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsValid_KeepAlivePeriod() As Boolean

        Dim valid As Boolean = True
        ' Accepts 1 to 120 inclusive.
        If ((Me.nuKeepAlivePeriod.Value < 1) Or (Me.nuKeepAlivePeriod.Value > 120)) Then
            valid = False
        End If

        Return valid

    End Function
    ''' <summary>
    ''' 変更ボタンを押下できるように制御する
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SetBtnApplyEnable() As Boolean

        ' Apply is enabled only when all six stored flags are True. Each flag is recomputed by its
        ' own field's handler, so this method reads them and checks nothing itself.
        Dim valid As Boolean = mValid_HostIP _
                               And mValid_ScanRange _
                               And mValid_ConnectTimeout _
                               And mValid_SendTimeout _
                               And mValid_ReceiveTimeout _
                               And mValid_KeepAlivePeriod


        Me.btnApply.Enabled = valid

        Return valid
    End Function
#End Region


End Class
