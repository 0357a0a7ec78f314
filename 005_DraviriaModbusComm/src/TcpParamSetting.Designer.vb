<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TcpParamSetting
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TcpParamSetting))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.lblHostIP = New System.Windows.Forms.Label
        Me.txtHostIP = New System.Windows.Forms.TextBox
        Me.grpTcp = New System.Windows.Forms.GroupBox
        Me.dgIP = New System.Windows.Forms.DataGridView
        Me.ColumnNo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnIP = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnSubnet = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ColumnNIC = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.txtScanFrom = New System.Windows.Forms.TextBox
        Me.txtScanTo = New System.Windows.Forms.TextBox
        Me.lblScan = New System.Windows.Forms.Label
        Me.lblAddressList = New System.Windows.Forms.Label
        Me.lblHyphen = New System.Windows.Forms.Label
        Me.chkHostIP = New System.Windows.Forms.CheckBox
        Me.lblConnection = New System.Windows.Forms.Label
        Me.lblCUnit = New System.Windows.Forms.Label
        Me.lblSend = New System.Windows.Forms.Label
        Me.lblSUnit = New System.Windows.Forms.Label
        Me.lblReceive = New System.Windows.Forms.Label
        Me.lblRUnit = New System.Windows.Forms.Label
        Me.lblKeepAliveFunc = New System.Windows.Forms.Label
        Me.lblKeepAlivePeriod = New System.Windows.Forms.Label
        Me.lblKeepUnit = New System.Windows.Forms.Label
        Me.cmbKeepAliveFunc = New System.Windows.Forms.ComboBox
        Me.btnCanselEdit = New System.Windows.Forms.Button
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.nuConnection = New System.Windows.Forms.NumericUpDown
        Me.nuSend = New System.Windows.Forms.NumericUpDown
        Me.nuReceive = New System.Windows.Forms.NumericUpDown
        Me.nuKeepAlivePeriod = New System.Windows.Forms.NumericUpDown
        Me.grpTcp.SuspendLayout()
        CType(Me.dgIP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nuConnection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nuSend, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nuReceive, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nuKeepAlivePeriod, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblHostIP
        '
        Me.lblHostIP.AccessibleDescription = Nothing
        Me.lblHostIP.AccessibleName = Nothing
        resources.ApplyResources(Me.lblHostIP, "lblHostIP")
        Me.lblHostIP.AutoEllipsis = True
        Me.lblHostIP.Font = Nothing
        Me.lblHostIP.Name = "lblHostIP"
        '
        'txtHostIP
        '
        Me.txtHostIP.AccessibleDescription = Nothing
        Me.txtHostIP.AccessibleName = Nothing
        resources.ApplyResources(Me.txtHostIP, "txtHostIP")
        Me.txtHostIP.BackColor = System.Drawing.Color.White
        Me.txtHostIP.BackgroundImage = Nothing
        Me.txtHostIP.Font = Nothing
        Me.txtHostIP.Name = "txtHostIP"
        '
        'grpTcp
        '
        Me.grpTcp.AccessibleDescription = Nothing
        Me.grpTcp.AccessibleName = Nothing
        resources.ApplyResources(Me.grpTcp, "grpTcp")
        Me.grpTcp.BackgroundImage = Nothing
        Me.grpTcp.Controls.Add(Me.dgIP)
        Me.grpTcp.Controls.Add(Me.lblHostIP)
        Me.grpTcp.Controls.Add(Me.txtHostIP)
        Me.grpTcp.Controls.Add(Me.txtScanFrom)
        Me.grpTcp.Controls.Add(Me.txtScanTo)
        Me.grpTcp.Controls.Add(Me.lblScan)
        Me.grpTcp.Controls.Add(Me.lblAddressList)
        Me.grpTcp.Controls.Add(Me.lblHyphen)
        Me.grpTcp.Controls.Add(Me.chkHostIP)
        Me.grpTcp.Font = Nothing
        Me.grpTcp.Name = "grpTcp"
        Me.grpTcp.TabStop = False
        '
        'dgIP
        '
        Me.dgIP.AccessibleDescription = Nothing
        Me.dgIP.AccessibleName = Nothing
        Me.dgIP.AllowUserToAddRows = False
        Me.dgIP.AllowUserToDeleteRows = False
        Me.dgIP.AllowUserToResizeRows = False
        resources.ApplyResources(Me.dgIP, "dgIP")
        Me.dgIP.BackgroundImage = Nothing
        Me.dgIP.BorderStyle = System.Windows.Forms.BorderStyle.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgIP.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgIP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgIP.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnNo, Me.ColumnIP, Me.ColumnSubnet, Me.ColumnNIC})
        Me.dgIP.Font = Nothing
        Me.dgIP.Name = "dgIP"
        Me.dgIP.ReadOnly = True
        Me.dgIP.RowHeadersVisible = False
        Me.dgIP.RowTemplate.Height = 21
        Me.dgIP.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        '
        'ColumnNo
        '
        Me.ColumnNo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        resources.ApplyResources(Me.ColumnNo, "ColumnNo")
        Me.ColumnNo.MaxInputLength = 512
        Me.ColumnNo.Name = "ColumnNo"
        Me.ColumnNo.ReadOnly = True
        Me.ColumnNo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnIP
        '
        Me.ColumnIP.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        resources.ApplyResources(Me.ColumnIP, "ColumnIP")
        Me.ColumnIP.MaxInputLength = 256
        Me.ColumnIP.Name = "ColumnIP"
        Me.ColumnIP.ReadOnly = True
        '
        'ColumnSubnet
        '
        Me.ColumnSubnet.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        resources.ApplyResources(Me.ColumnSubnet, "ColumnSubnet")
        Me.ColumnSubnet.MaxInputLength = 256
        Me.ColumnSubnet.Name = "ColumnSubnet"
        Me.ColumnSubnet.ReadOnly = True
        '
        'ColumnNIC
        '
        Me.ColumnNIC.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.DisplayedCells
        resources.ApplyResources(Me.ColumnNIC, "ColumnNIC")
        Me.ColumnNIC.Name = "ColumnNIC"
        Me.ColumnNIC.ReadOnly = True
        '
        'txtScanFrom
        '
        Me.txtScanFrom.AccessibleDescription = Nothing
        Me.txtScanFrom.AccessibleName = Nothing
        resources.ApplyResources(Me.txtScanFrom, "txtScanFrom")
        Me.txtScanFrom.BackColor = System.Drawing.Color.White
        Me.txtScanFrom.BackgroundImage = Nothing
        Me.txtScanFrom.Font = Nothing
        Me.txtScanFrom.Name = "txtScanFrom"
        '
        'txtScanTo
        '
        Me.txtScanTo.AccessibleDescription = Nothing
        Me.txtScanTo.AccessibleName = Nothing
        resources.ApplyResources(Me.txtScanTo, "txtScanTo")
        Me.txtScanTo.BackColor = System.Drawing.Color.White
        Me.txtScanTo.BackgroundImage = Nothing
        Me.txtScanTo.Font = Nothing
        Me.txtScanTo.Name = "txtScanTo"
        '
        'lblScan
        '
        Me.lblScan.AccessibleDescription = Nothing
        Me.lblScan.AccessibleName = Nothing
        resources.ApplyResources(Me.lblScan, "lblScan")
        Me.lblScan.AutoEllipsis = True
        Me.lblScan.Font = Nothing
        Me.lblScan.Name = "lblScan"
        '
        'lblAddressList
        '
        Me.lblAddressList.AccessibleDescription = Nothing
        Me.lblAddressList.AccessibleName = Nothing
        resources.ApplyResources(Me.lblAddressList, "lblAddressList")
        Me.lblAddressList.AutoEllipsis = True
        Me.lblAddressList.Font = Nothing
        Me.lblAddressList.Name = "lblAddressList"
        '
        'lblHyphen
        '
        Me.lblHyphen.AccessibleDescription = Nothing
        Me.lblHyphen.AccessibleName = Nothing
        resources.ApplyResources(Me.lblHyphen, "lblHyphen")
        Me.lblHyphen.AutoEllipsis = True
        Me.lblHyphen.Name = "lblHyphen"
        '
        'chkHostIP
        '
        Me.chkHostIP.AccessibleDescription = Nothing
        Me.chkHostIP.AccessibleName = Nothing
        resources.ApplyResources(Me.chkHostIP, "chkHostIP")
        Me.chkHostIP.BackgroundImage = Nothing
        Me.chkHostIP.Font = Nothing
        Me.chkHostIP.Name = "chkHostIP"
        Me.chkHostIP.UseVisualStyleBackColor = True
        '
        'lblConnection
        '
        Me.lblConnection.AccessibleDescription = Nothing
        Me.lblConnection.AccessibleName = Nothing
        resources.ApplyResources(Me.lblConnection, "lblConnection")
        Me.lblConnection.AutoEllipsis = True
        Me.lblConnection.Font = Nothing
        Me.lblConnection.Name = "lblConnection"
        '
        'lblCUnit
        '
        Me.lblCUnit.AccessibleDescription = Nothing
        Me.lblCUnit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblCUnit, "lblCUnit")
        Me.lblCUnit.AutoEllipsis = True
        Me.lblCUnit.Font = Nothing
        Me.lblCUnit.Name = "lblCUnit"
        '
        'lblSend
        '
        Me.lblSend.AccessibleDescription = Nothing
        Me.lblSend.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSend, "lblSend")
        Me.lblSend.AutoEllipsis = True
        Me.lblSend.Font = Nothing
        Me.lblSend.Name = "lblSend"
        '
        'lblSUnit
        '
        Me.lblSUnit.AccessibleDescription = Nothing
        Me.lblSUnit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblSUnit, "lblSUnit")
        Me.lblSUnit.AutoEllipsis = True
        Me.lblSUnit.Font = Nothing
        Me.lblSUnit.Name = "lblSUnit"
        '
        'lblReceive
        '
        Me.lblReceive.AccessibleDescription = Nothing
        Me.lblReceive.AccessibleName = Nothing
        resources.ApplyResources(Me.lblReceive, "lblReceive")
        Me.lblReceive.AutoEllipsis = True
        Me.lblReceive.Font = Nothing
        Me.lblReceive.Name = "lblReceive"
        '
        'lblRUnit
        '
        Me.lblRUnit.AccessibleDescription = Nothing
        Me.lblRUnit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblRUnit, "lblRUnit")
        Me.lblRUnit.AutoEllipsis = True
        Me.lblRUnit.Font = Nothing
        Me.lblRUnit.Name = "lblRUnit"
        '
        'lblKeepAliveFunc
        '
        Me.lblKeepAliveFunc.AccessibleDescription = Nothing
        Me.lblKeepAliveFunc.AccessibleName = Nothing
        resources.ApplyResources(Me.lblKeepAliveFunc, "lblKeepAliveFunc")
        Me.lblKeepAliveFunc.AutoEllipsis = True
        Me.lblKeepAliveFunc.Font = Nothing
        Me.lblKeepAliveFunc.Name = "lblKeepAliveFunc"
        '
        'lblKeepAlivePeriod
        '
        Me.lblKeepAlivePeriod.AccessibleDescription = Nothing
        Me.lblKeepAlivePeriod.AccessibleName = Nothing
        resources.ApplyResources(Me.lblKeepAlivePeriod, "lblKeepAlivePeriod")
        Me.lblKeepAlivePeriod.AutoEllipsis = True
        Me.lblKeepAlivePeriod.Font = Nothing
        Me.lblKeepAlivePeriod.Name = "lblKeepAlivePeriod"
        '
        'lblKeepUnit
        '
        Me.lblKeepUnit.AccessibleDescription = Nothing
        Me.lblKeepUnit.AccessibleName = Nothing
        resources.ApplyResources(Me.lblKeepUnit, "lblKeepUnit")
        Me.lblKeepUnit.AutoEllipsis = True
        Me.lblKeepUnit.Font = Nothing
        Me.lblKeepUnit.Name = "lblKeepUnit"
        '
        'cmbKeepAliveFunc
        '
        Me.cmbKeepAliveFunc.AccessibleDescription = Nothing
        Me.cmbKeepAliveFunc.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbKeepAliveFunc, "cmbKeepAliveFunc")
        Me.cmbKeepAliveFunc.BackgroundImage = Nothing
        Me.cmbKeepAliveFunc.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbKeepAliveFunc.DropDownWidth = 120
        Me.cmbKeepAliveFunc.Font = Nothing
        Me.cmbKeepAliveFunc.FormattingEnabled = True
        Me.cmbKeepAliveFunc.Name = "cmbKeepAliveFunc"
        '
        'btnCanselEdit
        '
        Me.btnCanselEdit.AccessibleDescription = Nothing
        Me.btnCanselEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.btnCanselEdit, "btnCanselEdit")
        Me.btnCanselEdit.AutoEllipsis = True
        Me.btnCanselEdit.BackgroundImage = Nothing
        Me.btnCanselEdit.Font = Nothing
        Me.btnCanselEdit.Name = "btnCanselEdit"
        Me.btnCanselEdit.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.AccessibleDescription = Nothing
        Me.btnApply.AccessibleName = Nothing
        resources.ApplyResources(Me.btnApply, "btnApply")
        Me.btnApply.AutoEllipsis = True
        Me.btnApply.BackgroundImage = Nothing
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApply.Font = Nothing
        Me.btnApply.Name = "btnApply"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.AccessibleDescription = Nothing
        Me.btnClose.AccessibleName = Nothing
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.AutoEllipsis = True
        Me.btnClose.BackgroundImage = Nothing
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Font = Nothing
        Me.btnClose.Name = "btnClose"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'nuConnection
        '
        Me.nuConnection.AccessibleDescription = Nothing
        Me.nuConnection.AccessibleName = Nothing
        resources.ApplyResources(Me.nuConnection, "nuConnection")
        Me.nuConnection.Font = Nothing
        Me.nuConnection.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nuConnection.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nuConnection.Name = "nuConnection"
        Me.nuConnection.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nuSend
        '
        Me.nuSend.AccessibleDescription = Nothing
        Me.nuSend.AccessibleName = Nothing
        resources.ApplyResources(Me.nuSend, "nuSend")
        Me.nuSend.Font = Nothing
        Me.nuSend.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nuSend.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nuSend.Name = "nuSend"
        Me.nuSend.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nuReceive
        '
        Me.nuReceive.AccessibleDescription = Nothing
        Me.nuReceive.AccessibleName = Nothing
        resources.ApplyResources(Me.nuReceive, "nuReceive")
        Me.nuReceive.Font = Nothing
        Me.nuReceive.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.nuReceive.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nuReceive.Name = "nuReceive"
        Me.nuReceive.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'nuKeepAlivePeriod
        '
        Me.nuKeepAlivePeriod.AccessibleDescription = Nothing
        Me.nuKeepAlivePeriod.AccessibleName = Nothing
        resources.ApplyResources(Me.nuKeepAlivePeriod, "nuKeepAlivePeriod")
        Me.nuKeepAlivePeriod.Font = Nothing
        Me.nuKeepAlivePeriod.Maximum = New Decimal(New Integer() {120, 0, 0, 0})
        Me.nuKeepAlivePeriod.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nuKeepAlivePeriod.Name = "nuKeepAlivePeriod"
        Me.nuKeepAlivePeriod.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TcpParamSetting
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.nuKeepAlivePeriod)
        Me.Controls.Add(Me.nuReceive)
        Me.Controls.Add(Me.nuSend)
        Me.Controls.Add(Me.nuConnection)
        Me.Controls.Add(Me.btnCanselEdit)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.cmbKeepAliveFunc)
        Me.Controls.Add(Me.lblRUnit)
        Me.Controls.Add(Me.lblKeepUnit)
        Me.Controls.Add(Me.lblSUnit)
        Me.Controls.Add(Me.lblCUnit)
        Me.Controls.Add(Me.lblReceive)
        Me.Controls.Add(Me.lblKeepAlivePeriod)
        Me.Controls.Add(Me.lblSend)
        Me.Controls.Add(Me.lblKeepAliveFunc)
        Me.Controls.Add(Me.lblConnection)
        Me.Controls.Add(Me.grpTcp)
        Me.Font = Nothing
        Me.Name = "TcpParamSetting"
        Me.grpTcp.ResumeLayout(False)
        Me.grpTcp.PerformLayout()
        CType(Me.dgIP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nuConnection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nuSend, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nuReceive, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nuKeepAlivePeriod, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblHostIP As System.Windows.Forms.Label
    Friend WithEvents txtHostIP As System.Windows.Forms.TextBox
    Friend WithEvents grpTcp As System.Windows.Forms.GroupBox
    Friend WithEvents txtScanFrom As System.Windows.Forms.TextBox
    Friend WithEvents lblScan As System.Windows.Forms.Label
    Friend WithEvents txtScanTo As System.Windows.Forms.TextBox
    Friend WithEvents chkHostIP As System.Windows.Forms.CheckBox
    Friend WithEvents lblHyphen As System.Windows.Forms.Label
    Friend WithEvents lblAddressList As System.Windows.Forms.Label
    Friend WithEvents lblConnection As System.Windows.Forms.Label
    Friend WithEvents lblCUnit As System.Windows.Forms.Label
    Friend WithEvents lblSend As System.Windows.Forms.Label
    Friend WithEvents lblSUnit As System.Windows.Forms.Label
    Friend WithEvents lblReceive As System.Windows.Forms.Label
    Friend WithEvents lblRUnit As System.Windows.Forms.Label
    Friend WithEvents lblKeepAliveFunc As System.Windows.Forms.Label
    Friend WithEvents lblKeepAlivePeriod As System.Windows.Forms.Label
    Friend WithEvents lblKeepUnit As System.Windows.Forms.Label
    Friend WithEvents cmbKeepAliveFunc As System.Windows.Forms.ComboBox
    Private WithEvents btnCanselEdit As System.Windows.Forms.Button
    Private WithEvents btnApply As System.Windows.Forms.Button
    Private WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dgIP As System.Windows.Forms.DataGridView
    Friend WithEvents nuConnection As System.Windows.Forms.NumericUpDown
    Friend WithEvents nuSend As System.Windows.Forms.NumericUpDown
    Friend WithEvents nuReceive As System.Windows.Forms.NumericUpDown
    Friend WithEvents nuKeepAlivePeriod As System.Windows.Forms.NumericUpDown
    Friend WithEvents ColumnNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnIP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnSubnet As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnNIC As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
