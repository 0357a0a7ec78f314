' Implements an ActiveX form through which a host edits the serial Modbus channel settings of a
' DTM. Init keeps the DTM and invoke id, marks the "SerialCommParameterize" function attribute as
' toggled and disabled, and loads the DTM's "FDT" parameter XML into a DtmParameter that fills the
' controls. Edits enable the Set button; ButtonSet_Click checks the inputs, copies them back into
' that DtmParameter and sends its XML to the DTM with SetParameters, but not while the channel is
' open. PrepareToRelease restores the function attribute and signals ApplicationClosedHandler, and
' Exit signals ActiveXControlClosingHandler, both asynchronously. Init must succeed before the
' button handlers run, because they use mIDtm and mParameter.
Imports System.IO.Ports
Imports System.Runtime.InteropServices
Imports Jigfdt.Fdt100
Imports System.Text
Imports Draviria.ModbusComm.My.Resources

''' <summary>
''' シリアルCh設定のフォームクラス
''' </summary>
''' <remarks></remarks>
<ComClass(SerialParamSetting.ClassId, SerialParamSetting.InterfaceId, SerialParamSetting.EventsId), _
 ComVisible(True)> _
Public Class SerialParamSetting
    Implements IDtmActiveXControl
    
#Region "COMインターフェイス定義"
    ''' <summary>
    ''' These three identifiers are passed to the ComClass attribute, so they fix the COM identity
    ''' under which the control is registered.
    ''' </summary>
    Public Const ClassId As String = "B33EB75F-6F99-4c5e-871E-A72853AC7DD9"
    Public Const InterfaceId As String = "ADBFD67C-33D0-48b5-9185-25425CADDA87"
    Public Const EventsId As String = "09D93689-05B9-4098-8361-BF7B4E257EA7"
#End Region

#Region "変数定義"
    ''' <summary>
    ''' Holds the host DTM from Init. It is used both as CommMainImpl and as IDtmParameter, and is
    ''' cleared by PrepareToRelease or by a failed Init.
    ''' </summary>
    Private mIDtm As IDtm
    Private mInvokeId As String

    ''' <summary>
    ''' Working copy of the channel parameters: Init loads it from XML and Set writes user values
    ''' into it before serializing it back.
    ''' </summary>
    Private mParameter As DtmParameter
    ''' <summary>
    ''' Attribute record of the "SerialCommParameterize" function. Nothing means there is nothing to
    ''' restore, so the release and failure paths skip it.
    ''' </summary>
    Private mFunctionProp As New FunctionAttribute()

#End Region

#Region "IDtmActiveXControlの非同期デリゲートメソッドコールバック"
    ''' <summary>
    ''' Shared fields, so every instance of the form raises the same subscriber lists; each can hold
    ''' several targets.
    ''' </summary>
    Friend Shared ActiveXControlClosingHandler As ActiveXControlClosingDelegate
    Delegate Sub ActiveXControlClosingDelegate(ByVal args As ApplicationEventArgs)
    Friend Shared ApplicationClosedHandler As ApplicationClosedDelegate
    Delegate Sub ApplicationClosedDelegate(ByVal args As ApplicationEventArgs)

    ''' <summary>
    ''' IDtmActiveXControlの非同期デリゲートメソッドコールバック
    ''' </summary>
    ''' <param name="ar"></param>
    ''' <remarks></remarks>
    Private Shared Sub ApplicationClosedCallback(ByVal ar As IAsyncResult)
        ' The delegate is passed as the async state in BeginInvoke, so the same delegate can call
        ' EndInvoke here, which completes the call and rethrows any exception from the handler.
        Dim deleg As ApplicationClosedDelegate = CType(ar.AsyncState, ApplicationClosedDelegate)
        deleg.EndInvoke(ar)
    End Sub

    ''' <summary>
    ''' IDtmActiveXControlの非同期デリゲートメソッドコールバック
    ''' </summary>
    ''' <param name="ar"></param>
    ''' <remarks></remarks>
    Private Shared Sub ActiveXControlClosingCallback(ByVal ar As IAsyncResult)
        ' Same completion step as ApplicationClosedCallback, for the closing delegate.
        Dim deleg As ActiveXControlClosingDelegate = CType(ar.AsyncState, ActiveXControlClosingDelegate)
        deleg.EndInvoke(ar)
    End Sub

#End Region

#Region "Public メソッドの定義"

#Region "FDT Interface Specification (2007.1)に定義されるメソッド"


    '2003年度のIDtmActiveXControlの初期化手続き。
    Public Function Init(ByVal invokeId As String, ByVal functionCall As String, ByVal dtm As Jigfdt.Fdt100.IDtm) As Boolean Implements IDtmActiveXControl.Init


        ' Traces entry so host calls can be followed in the log.
        SharedResource.TraceEvent(System.Diagnostics.TraceEventType.Information, 0, "IDtmActiveXControl::Init")

        '初期化ステートメントを記録する。
        mIDtm = dtm
        ' The invoke id is kept only to be echoed in the ApplicationEventArgs of later events.
        mInvokeId = invokeId
        'START FD20090325 CO2346
        If CType(mIDtm, CommMainImpl).FunctionInfo.GetFunctionAttribute("SerialCommParameterize", mFunctionProp) Then
            ' While this form is open the function shows as toggled and cannot be chosen again;
            ' NotifyChanged tells listeners. PrepareToRelease or a failed Init reverses both
            ' flags.
            mFunctionProp.ToggleBool = True
            mFunctionProp.EnabledBool = False

            CType(mIDtm, CommMainImpl).FunctionInfo.SetFunctionAttribute("SerialCommParameterize", mFunctionProp)
            CType(mIDtm, CommMainImpl).FunctionInfo.NotifyChanged()
        Else
            ' No attribute was found, so later restore steps must do nothing.
            mFunctionProp = Nothing
        End If
        'END FD20090325 CO2346

        '初期化時の引数を検査する。
        If Not TypeOf mIDtm Is IDtmParameter Then
            ' Without IDtmParameter there is no way to read or write parameters, so Init reports
            ' failure.
            Return False
        End If

        '2003年度のようなパラメータ管理ルーチンで初期化する。
        Try
            ' The "FDT" parameter XML is parsed into a fresh DtmParameter with no CommMain
            ' attached.
            Dim xmlParam As String = CType(mIDtm, IDtmParameter).GetParameters("FDT")
            '仮のパラメータでデータ定義をセットする
            mParameter = New DtmParameter
            mParameter.CommMain = Nothing
            mParameter.Init(xmlParam)

            'Jigfdt.DtmParameterのデータをフォームにマッピングする

            'デバイスアイコンの設定
            Try
                ' A device bitmap is preferred over an icon, and only the first entry of either
                ' list is used. Image errors are only traced by the inner Try, so a missing file
                ' does not fail Init.
                If Not mParameter.DeviceTypeInfo.DeviceBitmap Is Nothing AndAlso _
                    0 < mParameter.DeviceTypeInfo.DeviceBitmap.Length Then

                    Me.PictureBoxDeviceImage.ImageLocation = mParameter.DeviceTypeInfo.DeviceBitmap(0).path

                ElseIf Not mParameter.DeviceTypeInfo.DeviceIcon Is Nothing AndAlso _
                        0 < mParameter.DeviceTypeInfo.DeviceIcon.Length Then
                    ' ToBitmap gives a separate bitmap, so the icon can be disposed by Using while
                    ' the picture box keeps the image.
                    Using deviceIcon As Icon = New Icon(mParameter.DeviceTypeInfo.DeviceIcon(0).path)
                        Me.PictureBoxDeviceImage.Image = deviceIcon.ToBitmap
                    End Using
                End If

            Catch ex As Exception
                SharedResource.TraceEvent(Diagnostics.TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            End Try

            'デバイスタイプの設定
            Me.LabelDeviceName.Text = mParameter.DeviceTypeInfo.VersionInformation(0).name
            ' The protocol label is the fixed serial Modbus name, not read from the parameters.
            Me.LabelProtocolName.Text = CommMainImpl.ModbusSLName


            'シリアルポート名
            ComboBoxSerialPort.Items.AddRange(SerialPort.GetPortNames())
            ' If the stored port name is not among the ports found now, nothing is selected and
            ' the first port is taken. With no ports at all the index stays -1, and Set later
            ' reports the port as invalid.
            ComboBoxSerialPort.SelectedItem = mParameter.VariantList("PortName").ToValue
            If ComboBoxSerialPort.SelectedIndex < 0 And 0 < ComboBoxSerialPort.Items.Count Then
                ComboBoxSerialPort.SelectedIndex = 0
            End If

            ' domain is reused for each enumerated parameter; its ValueList keys are the allowed
            ' choices.
            Dim domain As ParameterAttribute = Nothing
            Dim values() As String

            'ボーレート
            domain = mParameter.GetParameterAttribute("Baudrate")
            ' ReDim to Count - 1 gives exactly Count slots; for 5 keys the array runs 0 to 4,
            ' which CopyTo fills completely.
            ReDim values(domain.ValueList.Count - 1)
            domain.ValueList.Keys.CopyTo(values, 0)
            ComboBoxBaudrate.Items.AddRange(values)
            ' Selection only succeeds when the stored value equals one of the keys; otherwise the
            ' combo stays unselected and Set rejects it.
            ComboBoxBaudrate.SelectedItem = mParameter.VariantList("Baudrate").ToValue

            'パリティ
            domain = mParameter.GetParameterAttribute("Parity")
            ReDim values(domain.ValueList.Count - 1)
            domain.ValueList.Keys.CopyTo(values, 0)
            ComboBoxParity.Items.AddRange(values)
            ComboBoxParity.SelectedItem = mParameter.VariantList("Parity").ToValue

            'データ長
            Me.TextBoxDataLength.Text = mParameter.VariantList("DataLength").ToValue.ToString

            'スタートビット
            Me.TextBoxStartBit.Text = mParameter.VariantList("StartBit").ToValue.ToString

            'ストップビット
            Me.TextBoxStopBit.Text = CStr(mParameter.VariantList("StopBit").ToValue)

            '無通信時間
            Me.TextBoxSilentInterval.Text = String.Format("{0:#0.0}", mParameter.VariantList("SilentInterval").ToValue)


            '応答タイムアウト
            Me.MaskedTextBoxResponseTimeout.Text = mParameter.VariantList("ResponseTimeout").ToValue.ToString

        Catch ex As Exception
            ' On any mapping failure the function attribute is restored and all state is cleared,
            ' so the form holds nothing from a half-done Init before returning False.
            SharedResource.TraceEvent(System.Diagnostics.TraceEventType.Error, 0, ex.Message & vbCr & ex.StackTrace)
            If mFunctionProp IsNot Nothing Then
                mFunctionProp.ToggleBool = False
                mFunctionProp.EnabledBool = True
                CType(mIDtm, CommMainImpl).FunctionInfo.SetFunctionAttribute("SerialCommParameterize", mFunctionProp)
                CType(mIDtm, CommMainImpl).FunctionInfo.NotifyChanged()
                mFunctionProp = Nothing
            End If
            mParameter = Nothing
            mIDtm = Nothing
            mInvokeId = Nothing
            Return False
        End Try
        ' Setting the selections above fires the change handlers that enable Set, so it is
        ' disabled last to show the loaded values as unchanged.
        Me.ButtonSet.Enabled = False
        Return True
    End Function
    ''' <summary>
    ''' Undoes Init: the function attribute becomes untoggled and enabled again, then subscribers
    ''' learn the application closed.
    ''' </summary>
    Public Function PrepareToRelease() As Boolean Implements IDtmActiveXControl.PrepareToRelease

        SharedResource.TraceEvent(System.Diagnostics.TraceEventType.Information, 0, "IDtmActiveXControl::PrepareToRelease")

        If mFunctionProp IsNot Nothing Then
            mFunctionProp.ToggleBool = False
            mFunctionProp.EnabledBool = True
            CType(mIDtm, CommMainImpl).FunctionInfo.SetFunctionAttribute("SerialCommParameterize", mFunctionProp)
            CType(mIDtm, CommMainImpl).FunctionInfo.NotifyChanged()
        End If
        
        mParameter = Nothing

        ' The event arguments are filled before mIDtm and mInvokeId are cleared, so listeners
        ' still receive both.
        Dim e As New ApplicationEventArgs
        e.InvokeId = mInvokeId
        e.IDtmPtr = mIDtm
        ' Each target is started separately because BeginInvoke is only allowed on a delegate with
        ' a single target; the calls return at once and run on pool threads.
        For Each Item As [Delegate] In ApplicationClosedHandler.GetInvocationList
            Dim deleg As ApplicationClosedDelegate = CType(Item, ApplicationClosedDelegate)
            Dim ar As IAsyncResult = deleg.BeginInvoke(e, New AsyncCallback(AddressOf ApplicationClosedCallback), deleg)
        Next

        mIDtm = Nothing
        mInvokeId = Nothing

        Return True

    End Function
#End Region

#End Region

    ''' <summary>
    ''' Exit only asks subscribers to close the control, asynchronously and one target at a time; it
    ''' releases nothing itself.
    ''' </summary>
    Private Sub ButtonExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonExit.Click

        Dim args As New ApplicationEventArgs
        args.InvokeId = mInvokeId
        args.IDtmPtr = mIDtm
        For Each Item As [Delegate] In ActiveXControlClosingHandler.GetInvocationList
            Dim deleg As ActiveXControlClosingDelegate = CType(Item, ActiveXControlClosingDelegate)
            deleg.BeginInvoke(args, New AsyncCallback(AddressOf ActiveXControlClosingCallback), deleg)
        Next

    End Sub

    Private Sub ButtonSet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSet.Click

        Me.Cursor = Cursors.WaitCursor

        'オンライン中の場合は内部パラメータを更新しない。
        If CType(mIDtm, CommMainImpl).ChannelOpenStatus Then

            ' While the channel is open the parameters are left untouched and only a message
            ' naming the device is shown.
            Dim message As String
            Dim title As String = String.Format(MessageBoxTitleOnlineFormat, MessageBoxTitleSlSettings)
            message = ParameterSettingOnlineError & vbLf & String.Format(OnlineErrorListFormat, mParameter.DeviceTypeInfo.VersionInformation(0).name)
            MsgBox(message, , title)

            Me.Cursor = Cursors.Default
            Return
        End If

        ' Every invalid field adds one line, so all problems appear in one message; an empty list
        ' means the input passed.
        Dim errList As StringBuilder = New StringBuilder
        If Me.ComboBoxSerialPort.SelectedIndex < 0 Then
            errList.AppendLine(String.Format(SLParameterErrorListFormat, _
                                             Me.Label1.Text, Me.ComboBoxSerialPort.Text))
            Err()
        End If
        If Me.ComboBoxBaudrate.SelectedIndex < 0 Then
            errList.AppendLine(String.Format(SLParameterErrorListFormat, _
                                             Me.Label2.Text, Me.ComboBoxBaudrate.Text))
        End If
        If Me.ComboBoxParity.SelectedIndex < 0 Then
            errList.AppendLine(String.Format(SLParameterErrorListFormat, _
                                             Me.Label3.Text, Me.ComboBoxParity.Text))
        End If
        ' The silent interval must be present, numeric and at least 3.5: "3.4" is listed as out of
        ' range, "3.5" passes.
        If Me.TextBoxSilentInterval.Text.Trim.Length <= 0 Then
            errList.AppendLine(String.Format(SLParameterErrorListFormat + " (" + SetValueMessage + ")", _
                                             Me.Label7.Text, ""))
        Else
            Dim val As Double
            If Not Double.TryParse(Me.TextBoxSilentInterval.Text, val) Then
                errList.AppendLine(String.Format(SLParameterErrorListFormat, _
                                                 Me.Label7.Text, Me.TextBoxSilentInterval.Text))
            ElseIf val < 3.5 Then
                errList.AppendLine(String.Format(SLParameterErrorListFormat + " (" + IntervalRangeErrorMessag + ")", _
                                                 Me.Label7.Text, Me.TextBoxSilentInterval.Text))
            End If
        End If
        If Me.MaskedTextBoxResponseTimeout.Text.Trim.Length <= 0 Then
            errList.AppendLine(String.Format(SLParameterErrorListFormat + " (" + SetValueMessage + ")", _
                                             Me.Label8.Text, ""))
        Else
            ' The response timeout must be at least 500: "499" is listed, "500" passes.
            If Int32.Parse(Me.MaskedTextBoxResponseTimeout.Text) < 500 Then
                errList.AppendLine(String.Format(SLParameterErrorListFormat + " (" + TimeoutRangeErrorMessage + ")", _
                                                 Me.Label8.Text, Me.MaskedTextBoxResponseTimeout.Text))
            End If
        End If

        ' Values are written back under the same keys Init read, and the whole XML is then sent to
        ' the DTM.
        If errList.Length <= 0 Then

            ' デバイスタイプ情報
            mParameter.DeviceTypeInformation = String.Format(DeviceTypeSLInformation, CommMainImpl.ModbusSLName, Me.ComboBoxSerialPort.SelectedItem)
            'シリアルポート名
            mParameter.VariantList("PortName").SetValue(Me.ComboBoxSerialPort.SelectedItem)
            'ボーレート
            mParameter.VariantList("Baudrate").SetValue(Me.ComboBoxBaudrate.SelectedItem)
            'パリティ
            mParameter.VariantList("Parity").SetValue(Me.ComboBoxParity.SelectedItem)
            'ストップビット
            mParameter.VariantList("StopBit").SetValue(Me.TextBoxStopBit.Text)
            '無通信時間
            mParameter.VariantList("SilentInterval").SetValue(Me.TextBoxSilentInterval.Text)
            '応答タイムアウト
            mParameter.VariantList("ResponseTimeout").SetValue(Me.MaskedTextBoxResponseTimeout.Text)

            'デバイス/プロトコル間が共有しているパラメータを DTMにXML形式で設定する
            Dim result As String = CStr(CType(mIDtm, IDtmParameter).SetParameters("FDT", mParameter.GetXmlDocument()))
            ' Set stays disabled until the next edit.
            Me.ButtonSet.Enabled = False

        Else
            Dim errorTitle As String
            errorTitle = String.Format(MessageBoxTitleErrorFormat, MessageBoxTitleSlSettings)
            ' The general error header is inserted once at the front, ahead of the per-field
            ' lines.
            errList.Insert(0, ParameterSettingError & vbLf, 1)
            MsgBox(errList.ToString, , errorTitle)
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Parity None sets two stop bits and any other parity one. Init fills the stop bit box after
    ''' choosing parity, so on load the stored value wins.
    ''' </summary>
    Private Sub ComboBoxParity_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxParity.SelectedValueChanged

        If CStr(Me.ComboBoxParity.SelectedItem) = "None" Then
            Me.TextBoxStopBit.Text = "2"
        Else
            Me.TextBoxStopBit.Text = "1"
        End If

        Me.ButtonSet.Enabled = True

    End Sub

    ''' <summary>
    ''' One handler serves port, baud rate, silent interval and timeout, so any of these edits
    ''' enables Set.
    ''' </summary>
    Private Sub ComboBoxSerialPort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSerialPort.SelectedIndexChanged, ComboBoxBaudrate.SelectedIndexChanged, TextBoxSilentInterval.TextChanged, MaskedTextBoxResponseTimeout.TextChanged

        '値が変更された時にSetボタンを有効にする
        Me.ButtonSet.Enabled = True

    End Sub

    ''' <summary>
    ''' A digit is checked against the text it would make, with any selection removed and the digit
    ''' appended. The key is refused past 4 characters, above 99.9, or with more than one decimal
    ''' place: "12.3" plus "4" gives "12.34" and is refused, "99" plus "9" gives 999 and is refused,
    ''' "5." plus "5" is accepted.
    ''' </summary>
    Private Sub TextBoxSilentInterval_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxSilentInterval.KeyPress
        If ("0"c <= e.KeyChar And e.KeyChar <= "9"c) Then
            Dim builder As New StringBuilder
            If CType(sender, TextBox).SelectionLength > 0 Then
                builder.Append(CType(sender, TextBox).Text.Remove( _
                        CType(sender, TextBox).SelectionStart, _
                        CType(sender, TextBox).SelectionLength))
            Else
                builder.Append(CType(sender, TextBox).Text)
            End If
            builder.Append(e.KeyChar)
            'str length
            If (4 < builder.Length) Then e.Handled = True
            ' val range
            If (99.9 < Double.Parse(builder.ToString)) Then
                e.Handled = True
            ElseIf -1 < builder.ToString.IndexOf(".") Then
                ' over decimal
                If 1 < builder.ToString.Substring(builder.ToString.IndexOf(".") + 1).Length Then
                    e.Handled = True
                End If
            End If
        ElseIf e.KeyChar = "."c Then
            ' decimal only one
            If 0 < CType(sender, TextBox).Text.IndexOf("."c) Or CType(sender, TextBox).Text.Length = 0 Then
                e.Handled = True
            End If
        ElseIf (e.KeyChar <> vbBack) And (e.KeyChar <> vbTab) Then
            e.Handled = True
        End If
    End Sub

End Class
