<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SerialParamSetting
    Inherits System.Windows.Forms.UserControl

    'Form は、Dispose をオーバーライドしてコンポーネントの一覧をクリーンアップします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SerialParamSetting))
        Me.LabelDeviceName = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.TextBoxSilentInterval = New System.Windows.Forms.TextBox
        Me.MaskedTextBoxResponseTimeout = New System.Windows.Forms.MaskedTextBox
        Me.TextBoxDataLength = New System.Windows.Forms.TextBox
        Me.TextBoxStopBit = New System.Windows.Forms.TextBox
        Me.TextBoxStartBit = New System.Windows.Forms.TextBox
        Me.ComboBoxParity = New System.Windows.Forms.ComboBox
        Me.ComboBoxBaudrate = New System.Windows.Forms.ComboBox
        Me.ComboBoxSerialPort = New System.Windows.Forms.ComboBox
        Me.ButtonExit = New System.Windows.Forms.Button
        Me.ButtonSet = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.LabelProtocolName = New System.Windows.Forms.Label
        Me.PictureBoxDeviceImage = New System.Windows.Forms.PictureBox
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBoxDeviceImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelDeviceName
        '
        resources.ApplyResources(Me.LabelDeviceName, "LabelDeviceName")
        Me.LabelDeviceName.Name = "LabelDeviceName"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TextBoxSilentInterval)
        Me.GroupBox1.Controls.Add(Me.MaskedTextBoxResponseTimeout)
        Me.GroupBox1.Controls.Add(Me.TextBoxDataLength)
        Me.GroupBox1.Controls.Add(Me.TextBoxStopBit)
        Me.GroupBox1.Controls.Add(Me.TextBoxStartBit)
        Me.GroupBox1.Controls.Add(Me.ComboBoxParity)
        Me.GroupBox1.Controls.Add(Me.ComboBoxBaudrate)
        Me.GroupBox1.Controls.Add(Me.ComboBoxSerialPort)
        Me.GroupBox1.Controls.Add(Me.ButtonExit)
        Me.GroupBox1.Controls.Add(Me.ButtonSet)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.LabelProtocolName)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'TextBoxSilentInterval
        '
        resources.ApplyResources(Me.TextBoxSilentInterval, "TextBoxSilentInterval")
        Me.TextBoxSilentInterval.Name = "TextBoxSilentInterval"
        '
        'MaskedTextBoxResponseTimeout
        '
        Me.MaskedTextBoxResponseTimeout.HidePromptOnLeave = True
        resources.ApplyResources(Me.MaskedTextBoxResponseTimeout, "MaskedTextBoxResponseTimeout")
        Me.MaskedTextBoxResponseTimeout.Name = "MaskedTextBoxResponseTimeout"
        '
        'TextBoxDataLength
        '
        resources.ApplyResources(Me.TextBoxDataLength, "TextBoxDataLength")
        Me.TextBoxDataLength.Name = "TextBoxDataLength"
        Me.TextBoxDataLength.ReadOnly = True
        '
        'TextBoxStopBit
        '
        resources.ApplyResources(Me.TextBoxStopBit, "TextBoxStopBit")
        Me.TextBoxStopBit.Name = "TextBoxStopBit"
        Me.TextBoxStopBit.ReadOnly = True
        '
        'TextBoxStartBit
        '
        resources.ApplyResources(Me.TextBoxStartBit, "TextBoxStartBit")
        Me.TextBoxStartBit.Name = "TextBoxStartBit"
        Me.TextBoxStartBit.ReadOnly = True
        '
        'ComboBoxParity
        '
        Me.ComboBoxParity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxParity.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxParity, "ComboBoxParity")
        Me.ComboBoxParity.Name = "ComboBoxParity"
        '
        'ComboBoxBaudrate
        '
        Me.ComboBoxBaudrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxBaudrate.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxBaudrate, "ComboBoxBaudrate")
        Me.ComboBoxBaudrate.Name = "ComboBoxBaudrate"
        '
        'ComboBoxSerialPort
        '
        Me.ComboBoxSerialPort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSerialPort.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxSerialPort, "ComboBoxSerialPort")
        Me.ComboBoxSerialPort.Name = "ComboBoxSerialPort"
        '
        'ButtonExit
        '
        resources.ApplyResources(Me.ButtonExit, "ButtonExit")
        Me.ButtonExit.Name = "ButtonExit"
        Me.ButtonExit.UseVisualStyleBackColor = True
        '
        'ButtonSet
        '
        resources.ApplyResources(Me.ButtonSet, "ButtonSet")
        Me.ButtonSet.Name = "ButtonSet"
        Me.ButtonSet.UseVisualStyleBackColor = True
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Label14
        '
        resources.ApplyResources(Me.Label14, "Label14")
        Me.Label14.Name = "Label14"
        '
        'Label13
        '
        resources.ApplyResources(Me.Label13, "Label13")
        Me.Label13.Name = "Label13"
        '
        'Label12
        '
        resources.ApplyResources(Me.Label12, "Label12")
        Me.Label12.Name = "Label12"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'LabelProtocolName
        '
        resources.ApplyResources(Me.LabelProtocolName, "LabelProtocolName")
        Me.LabelProtocolName.Name = "LabelProtocolName"
        '
        'PictureBoxDeviceImage
        '
        resources.ApplyResources(Me.PictureBoxDeviceImage, "PictureBoxDeviceImage")
        Me.PictureBoxDeviceImage.Name = "PictureBoxDeviceImage"
        Me.PictureBoxDeviceImage.TabStop = False
        '
        'SerialParamSetting
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.LabelDeviceName)
        Me.Controls.Add(Me.PictureBoxDeviceImage)
        Me.MinimumSize = New System.Drawing.Size(490, 400)
        Me.Name = "SerialChParameterSetting"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBoxDeviceImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelDeviceName As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents MaskedTextBoxResponseTimeout As System.Windows.Forms.MaskedTextBox
    Friend WithEvents TextBoxDataLength As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxStopBit As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxStartBit As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxParity As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxBaudrate As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxSerialPort As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonExit As System.Windows.Forms.Button
    Friend WithEvents ButtonSet As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelProtocolName As System.Windows.Forms.Label
    Friend WithEvents PictureBoxDeviceImage As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxSilentInterval As System.Windows.Forms.TextBox

End Class
