Imports System.Reflection
Imports Jigfdt.Fdt100

''' <summary>Layout helpers of the small dialogs below, which build their controls in code.</summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class DialogBase
    Inherits Form

    Protected mFdtInterfaceImpl As FdtInterfaceImpl
    Private mTop As Integer = 12

    Protected Sub New(ByVal impl As FdtInterfaceImpl, ByVal title As String)
        mFdtInterfaceImpl = impl
        Text = title
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(380, 60)
    End Sub

    Protected Function AddRow(ByVal caption As String, ByVal control As Control) As Control
        Controls.Add(New Label() With {.Text = caption, .Location = New Point(12, mTop + 3), .Size = New Size(130, 20)})
        control.Location = New Point(150, mTop)
        control.Size = New Size(218, 22)
        Controls.Add(control)
        mTop += 30
        Return control
    End Function

    Protected Sub AddText(ByVal text As String)
        Controls.Add(New Label() With {.Text = text, .Location = New Point(12, mTop), .Size = New Size(356, 40)})
        mTop += 44
    End Sub

    Protected Sub AddButtons(ByVal withCancel As Boolean)
        Dim ok As New Button() With {.Text = "OK", .DialogResult = DialogResult.OK, .Size = New Size(80, 26), .Location = New Point(If(withCancel, 202, 288), mTop + 6)}
        AddHandler ok.Click, AddressOf OnOK
        Controls.Add(ok)
        AcceptButton = ok
        If withCancel Then
            Dim cancel As New Button() With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Size = New Size(80, 26), .Location = New Point(288, mTop + 6)}
            Controls.Add(cancel)
            CancelButton = cancel
        End If
        ClientSize = New Size(380, mTop + 44)
    End Sub

    ''' <summary>Runs before the dialog closes with OK.</summary>
    Protected Overridable Sub OnOK(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    ''' <summary>The channel tagged "Main" of the DTM, Nothing when it is offline.</summary>
    Protected Function MainChannel() As DtmCommunication
        Dim main As DtmCommunication = Nothing
        For Each c As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
            If c.Tag = "Main" Then main = c
        Next
        Return main
    End Function

    ''' <summary>A combo box of (value, text) items, the current value selected.</summary>
    Protected Shared Function ListBox(ByVal values() As Integer, ByVal texts() As String, ByVal current As Double) As ComboBox
        Dim cb As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .DisplayMember = "Value", .ValueMember = "Key"}
        Dim items As New List(Of KeyValuePair(Of Integer, String))
        If values IsNot Nothing Then
            For i As Integer = 0 To values.Length - 1
                items.Add(New KeyValuePair(Of Integer, String)(values(i), If(texts IsNot Nothing AndAlso i < texts.Length, texts(i), values(i).ToString())))
            Next
        End If
        cb.BindingContext = New BindingContext()
        cb.DataSource = items
        For i As Integer = 0 To items.Count - 1
            If items(i).Key = current Then cb.SelectedIndex = i
        Next
        Return cb
    End Function

    Protected Shared Function SelectedKey(ByVal cb As ComboBox) As Integer
        If cb.SelectedItem Is Nothing Then Return 0
        Return CType(cb.SelectedItem, KeyValuePair(Of Integer, String)).Key
    End Function
End Class

''' <summary>
''' The model selection that InitNew asks when the frame gives no variant: region, capacity and
''' voltage of the drive. OK loads the region and capacity definitions, sets the values and the
''' model type (as the DTM does for a matched variant).
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class TypeSelDlg
    Inherits DialogBase

    Private mSetting As SettingIniClass.SetInvInfoTbl
    Private mRegion, mPower, mVoltage As ComboBox

    Public Sub New(ByVal settingIndex As Integer, ByVal impl As FdtInterfaceImpl, ByVal modeChange As Boolean)
        MyBase.New(impl, impl.DeviceName)
        mSetting = impl.SetIniCls.SetInvInfo(settingIndex)
        Dim inv As INVInfoClass = impl.InvInfoCls
        If inv.INVInfo.ParamInfo Is Nothing Then inv.DataCopy(impl.ReadInvInfo)
        AddText(My.Resources.Strings.FuncMenuInvTypeSet)
        Dim r As Integer = inv.GetParamInfoIndex(mSetting.CdIDRegion)
        mRegion = CType(AddRow("Region", If(r >= 0, ListBox(inv.INVInfo.ParamInfo(r).Values, inv.INVInfo.ParamInfo(r).Strings, inv.INVInfo.ParamInfo(r).UserValue), ListBox(Nothing, Nothing, 0))), ComboBox)
        mPower = CType(AddRow("Capacity", Combination(inv.INVInfo.PowerListCmb, impl.InvTypeInfoPower)), ComboBox)
        mVoltage = CType(AddRow("Voltage", Combination2(inv.INVInfo.VoltageListCmb, impl.InvTypeInfoVoltage)), ComboBox)
        AddButtons(True)
    End Sub

    Private Shared Function Combination(ByVal list() As INVInfoClass.ListCombinationTbl, ByVal current As Integer) As ComboBox
        If list Is Nothing Then Return ListBox(Nothing, Nothing, 0)
        Return ListBox(Array.ConvertAll(list, Function(x) x.ID), Array.ConvertAll(list, Function(x) x.Name), current)
    End Function

    Private Shared Function Combination2(ByVal list() As INVInfoClass.ListCombinationTbl2, ByVal current As Integer) As ComboBox
        If list Is Nothing Then Return ListBox(Nothing, Nothing, 0)
        Return ListBox(Array.ConvertAll(list, Function(x) x.ID), Array.ConvertAll(list, Function(x) x.Name), current)
    End Function

    Protected Overrides Sub OnOK(ByVal sender As Object, ByVal e As EventArgs)
        Dim impl As FdtInterfaceImpl = mFdtInterfaceImpl
        Dim inv As INVInfoClass = impl.InvInfoCls
        Dim region As Integer = SelectedKey(mRegion), power As Integer = SelectedKey(mPower), voltage As Integer = SelectedKey(mVoltage)
        inv.INVInfo.SoftNoCheckFlag = False
        inv.InitRegion(impl.DeviceName, region)
        inv.InitCapacity(impl.DeviceName, power, voltage)
        inv.InitValue()
        For Each p As KeyValuePair(Of String, Integer) In New Dictionary(Of String, Integer) From {{mSetting.CdIDRegion, region}, {mSetting.CdIDPower, power}, {mSetting.CdIDVolt, voltage}}
            Dim idx As Integer = inv.GetParamInfoIndex(p.Key)
            If idx >= 0 Then
                inv.INVInfo.ParamInfo(idx).DefaultValue = p.Value
                inv.INVInfo.ParamInfo(idx).DefValue = p.Value
                inv.INVInfo.ParamInfo(idx).UserValue = p.Value
            End If
        Next
        Dim invType As String = inv.GetInvType(power, voltage)
        impl.InvType = inv.INVInfo.InvClass & "-" & invType
        Dim info As FdtInterfaceImpl.INVTypeInfoTbl = impl.InvTypeInfo
        info.TypeCode = mSetting.TypeCode
        info.index = mSetting.ArrayIndex
        info.Name = invType
        info.Power = CByte(power)
        info.Voltage = CByte(voltage)
        info.RegionCode = CByte(region)
        info.SoftNo = 0
        impl.InvTypeInfo = info
        impl.EndianFlag = inv.INVInfo.EndianFlag
        impl.StatusCommandFlag = True
        inv.InitMode(impl.DeviceName)
        inv.ChangeValueAllParameter(True, False, False)
        inv.CreateHierarchy()
        impl.TypeSelDlgFlag = False
    End Sub
End Class

''' <summary>Shows the model type the DTM is set to (function "WizardModelSelection").</summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class TypeCheckDlg
    Inherits DialogBase

    Public Sub New(ByVal index As Integer, ByVal impl As FdtInterfaceImpl)
        MyBase.New(impl, My.Resources.Strings.DeviceTypeCheckTitle)
        Dim info As FdtInterfaceImpl.INVTypeInfoTbl = impl.InvTypeInfo
        AddRow("Model", New TextBox() With {.ReadOnly = True, .Text = impl.DeviceName})
        AddRow("Type", New TextBox() With {.ReadOnly = True, .Text = impl.InvType})
        Dim setting As SettingIniClass.SetInvInfoTbl = impl.SetIniCls.InvertersProperty.Item(impl.DeviceName)
        AddRow("Region", New TextBox() With {.ReadOnly = True, .Text = HelpOf(setting.CdIDRegion, info.RegionCode)})
        AddRow("Capacity", New TextBox() With {.ReadOnly = True, .Text = HelpOf(setting.CdIDPower, info.Power)})
        AddRow("Voltage", New TextBox() With {.ReadOnly = True, .Text = HelpOf(setting.CdIDVolt, info.Voltage)})
        AddButtons(False)
    End Sub

    Private Function HelpOf(ByVal id As String, ByVal value As Integer) As String
        Dim idx As Integer = mFdtInterfaceImpl.InvInfoCls.GetParamInfoIndex(id)
        If idx < 0 Then Return value.ToString()
        Dim text As String = mFdtInterfaceImpl.InvInfoCls.INVInfo.ParamInfo(idx).GetValuesHelp(value)
        Return If(String.IsNullOrEmpty(text), value.ToString(), text)
    End Function
End Class

''' <summary>
''' Changes the drive's mode (the first ModeSelect parameter, function "ModeChange"): OK sets the
''' chosen mode, loads that mode's definition and re-evaluates the parameters.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class InvModeChangeCheckDialog
    Inherits DialogBase

    Private mMode As ComboBox
    Private mModeIndex As Integer = -1

    Public Sub New(ByVal impl As FdtInterfaceImpl, ByVal deviceName As String, ByVal message As String)
        MyBase.New(impl, My.Resources.Strings.InvModeChangeTitle)
        Dim inv As INVInfoClass = impl.InvInfoCls
        AddText(If(String.IsNullOrEmpty(message), My.Resources.Strings.InvModeChangeCheckMessage, message))
        If inv.INVInfo.ModeSelect IsNot Nothing AndAlso inv.INVInfo.ModeSelect.Length > 0 Then mModeIndex = inv.GetParamInfoIndex(inv.INVInfo.ModeSelect(0))
        If mModeIndex >= 0 Then
            With inv.INVInfo.ParamInfo(mModeIndex)
                mMode = CType(AddRow(.Name, ListBox(.Values, .Strings, .UserValue)), ComboBox)
            End With
        Else
            AddText(My.Resources.Strings.FunctionNotSupported)
        End If
        AddButtons(mModeIndex >= 0)
    End Sub

    Protected Overrides Sub OnOK(ByVal sender As Object, ByVal e As EventArgs)
        If mModeIndex < 0 Then Return
        Dim inv As INVInfoClass = mFdtInterfaceImpl.InvInfoCls
        Dim mode As Integer = SelectedKey(mMode)
        If inv.INVInfo.ParamInfo(mModeIndex).UserValue = mode Then Return
        inv.INVInfo.ParamInfo(mModeIndex).UserValue = mode
        inv.InitMode(mFdtInterfaceImpl.DeviceName)
        inv.ChangeValueAllParameter(True, False, False)
        inv.ChangeValueRelationID(inv.INVInfo.ParamInfo(mModeIndex).RelationID, True)
        mFdtInterfaceImpl.RequiresSave = True
    End Sub
End Class

''' <summary>Asks before resetting the drive (function "Reset") and sends the reset over the main channel.</summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class InvResetForm
    Inherits DialogBase

    Private mInvokeId As String

    Public Sub New(ByVal impl As FdtInterfaceImpl, ByVal invokeId As String)
        MyBase.New(impl, impl.DeviceName)
        mInvokeId = invokeId
        AddText(My.Resources.Strings.InverterResetConfirm)
        AddButtons(True)
    End Sub

    Protected Overrides Sub OnOK(ByVal sender As Object, ByVal e As EventArgs)
        Dim main As DtmCommunication = MainChannel()
        If main Is Nothing Then
            MessageBox.Show(My.Resources.Strings.InverterNotOnline, Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim ok As Boolean = main.CommandRun(BasicCommunication.Commands.Reset)
        Dim events As IDtmEvents = TryCast(mFdtInterfaceImpl.FdtContainer, IDtmEvents)
        If events IsNot Nothing Then events.OnInvokedFunctionFinished(mInvokeId, ok)
    End Sub
End Class

''' <summary>The DTM's version box (function "Version"): product, version and the device type.</summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Friend Class AboutBox
    Inherits DialogBase

    Public Sub New(ByVal impl As FdtInterfaceImpl)
        MyBase.New(impl, "About")
        Dim asm As Assembly = Assembly.GetExecutingAssembly()
        Dim product As AssemblyProductAttribute = TryCast(Attribute.GetCustomAttribute(asm, GetType(AssemblyProductAttribute)), AssemblyProductAttribute)
        AddRow("Product", New TextBox() With {.ReadOnly = True, .Text = If(product IsNot Nothing, product.Product, asm.GetName().Name)})
        AddRow("Version", New TextBox() With {.ReadOnly = True, .Text = asm.GetName().Version.ToString()})
        AddRow("Device", New TextBox() With {.ReadOnly = True, .Text = impl.DeviceName})
        AddButtons(False)
    End Sub
End Class
