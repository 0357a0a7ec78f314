Namespace Wizard.Forms
Partial Class InputSignal
    Inherits BaseEditControl

    'UserControl は コンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
    Private components As System.ComponentModel.IContainer = Nothing

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コードエディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InputSignal))
        Me.tabInputSignal = New System.Windows.Forms.TabControl()
        Me.tabPageIntelligentIn = New System.Windows.Forms.TabPage()
        Me.pnlViewIntelligent = New System.Windows.Forms.Panel()
        Me.trmInteView1 = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.trmInteView2 = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.trmInteView3 = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.trmInteView4 = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.trmInteView5 = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.trmInteView6 = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.trmInteView7 = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.trmInteViewP24 = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.trmInteViewPLC = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.trmInteViewL1 = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.trmInteViewSN = New Draviria.Inverter.Wizard.Controls.Terminal()
        Me.lblInteViewTitle = New System.Windows.Forms.Label()
        Me.pnlEditIntelligent = New System.Windows.Forms.Panel()
        Me.pcmbInteC007 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.pcmbInteC006 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.pcmbInteC005 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.pcmbInteC004 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.pcmbInteC003 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.pcmbInteC002 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.pcmbInteC001 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.lblInteDescription = New System.Windows.Forms.Label()
        Me.lblInteText1 = New System.Windows.Forms.Label()
        Me.pcmbInteC017 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.lblInteText2 = New System.Windows.Forms.Label()
        Me.pcmbInteC016 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.lblInteText3 = New System.Windows.Forms.Label()
        Me.pcmbInteC015 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.lblInteText4 = New System.Windows.Forms.Label()
        Me.pcmbInteC014 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.pcmbInteC013 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.pcmbInteC012 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.pcmbInteC011 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList()
        Me.lblInteC001Name = New System.Windows.Forms.Label()
        Me.lblInteC002Name = New System.Windows.Forms.Label()
        Me.lblInteC003Name = New System.Windows.Forms.Label()
        Me.lblInteC004Name = New System.Windows.Forms.Label()
        Me.lblInteC005Name = New System.Windows.Forms.Label()
        Me.lblInteC006Name = New System.Windows.Forms.Label()
        Me.lblInteC007Name = New System.Windows.Forms.Label()
        Me.tabInputSignal.SuspendLayout()
        Me.tabPageIntelligentIn.SuspendLayout()
        Me.pnlViewIntelligent.SuspendLayout()
        Me.pnlEditIntelligent.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabInputSignal
        '
        Me.tabInputSignal.AccessibleDescription = Nothing
        Me.tabInputSignal.AccessibleName = Nothing
        resources.ApplyResources(Me.tabInputSignal, "tabInputSignal")
        Me.tabInputSignal.BackgroundImage = Nothing
        Me.tabInputSignal.Controls.Add(Me.tabPageIntelligentIn)
        Me.tabInputSignal.Font = Nothing
        Me.tabInputSignal.Name = "tabInputSignal"
        Me.tabInputSignal.SelectedIndex = 0
        Me.tabInputSignal.TabStop = False
        '
        'tabPageIntelligentIn
        '
        Me.tabPageIntelligentIn.AccessibleDescription = Nothing
        Me.tabPageIntelligentIn.AccessibleName = Nothing
        resources.ApplyResources(Me.tabPageIntelligentIn, "tabPageIntelligentIn")
        Me.tabPageIntelligentIn.BackColor = System.Drawing.Color.Transparent
        Me.tabPageIntelligentIn.BackgroundImage = Nothing
        Me.tabPageIntelligentIn.Controls.Add(Me.pnlViewIntelligent)
        Me.tabPageIntelligentIn.Controls.Add(Me.pnlEditIntelligent)
        Me.tabPageIntelligentIn.Font = Nothing
        Me.tabPageIntelligentIn.Name = "tabPageIntelligentIn"
        Me.tabPageIntelligentIn.UseVisualStyleBackColor = True
        '
        'pnlViewIntelligent
        '
        Me.pnlViewIntelligent.AccessibleDescription = Nothing
        Me.pnlViewIntelligent.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlViewIntelligent, "pnlViewIntelligent")
        Me.pnlViewIntelligent.BackColor = System.Drawing.Color.White
        Me.pnlViewIntelligent.BackgroundImage = Nothing
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteView1)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteView2)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteView3)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteView4)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteView5)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteView6)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteView7)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewP24)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewPLC)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewL1)
        Me.pnlViewIntelligent.Controls.Add(Me.trmInteViewSN)
        Me.pnlViewIntelligent.Controls.Add(Me.lblInteViewTitle)
        Me.pnlViewIntelligent.Font = Nothing
        Me.pnlViewIntelligent.Name = "pnlViewIntelligent"
        '
        'trmInteView1
        '
        Me.trmInteView1.AccessibleDescription = Nothing
        Me.trmInteView1.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteView1, "trmInteView1")
        Me.trmInteView1.BackgroundImage = Nothing
        Me.trmInteView1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteView1.Font = Nothing
        Me.trmInteView1.Name = "trmInteView1"
        Me.trmInteView1.NoText = "1"
        Me.trmInteView1.TabStop = False
        '
        'trmInteView2
        '
        Me.trmInteView2.AccessibleDescription = Nothing
        Me.trmInteView2.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteView2, "trmInteView2")
        Me.trmInteView2.BackgroundImage = Nothing
        Me.trmInteView2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteView2.Font = Nothing
        Me.trmInteView2.Name = "trmInteView2"
        Me.trmInteView2.NoText = "2"
        Me.trmInteView2.TabStop = False
        '
        'trmInteView3
        '
        Me.trmInteView3.AccessibleDescription = Nothing
        Me.trmInteView3.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteView3, "trmInteView3")
        Me.trmInteView3.BackgroundImage = Nothing
        Me.trmInteView3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteView3.Font = Nothing
        Me.trmInteView3.Name = "trmInteView3"
        Me.trmInteView3.NoText = "3"
        Me.trmInteView3.TabStop = False
        '
        'trmInteView4
        '
        Me.trmInteView4.AccessibleDescription = Nothing
        Me.trmInteView4.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteView4, "trmInteView4")
        Me.trmInteView4.BackgroundImage = Nothing
        Me.trmInteView4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteView4.Font = Nothing
        Me.trmInteView4.Name = "trmInteView4"
        Me.trmInteView4.NoText = "4"
        Me.trmInteView4.TabStop = False
        '
        'trmInteView5
        '
        Me.trmInteView5.AccessibleDescription = Nothing
        Me.trmInteView5.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteView5, "trmInteView5")
        Me.trmInteView5.BackgroundImage = Nothing
        Me.trmInteView5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteView5.Font = Nothing
        Me.trmInteView5.Name = "trmInteView5"
        Me.trmInteView5.NoText = "5"
        Me.trmInteView5.TabStop = False
        '
        'trmInteView6
        '
        Me.trmInteView6.AccessibleDescription = Nothing
        Me.trmInteView6.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteView6, "trmInteView6")
        Me.trmInteView6.BackgroundImage = Nothing
        Me.trmInteView6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteView6.Font = Nothing
        Me.trmInteView6.Name = "trmInteView6"
        Me.trmInteView6.NoText = "6"
        Me.trmInteView6.TabStop = False
        '
        'trmInteView7
        '
        Me.trmInteView7.AccessibleDescription = Nothing
        Me.trmInteView7.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteView7, "trmInteView7")
        Me.trmInteView7.BackgroundImage = Nothing
        Me.trmInteView7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteView7.Font = Nothing
        Me.trmInteView7.Name = "trmInteView7"
        Me.trmInteView7.NoText = "7"
        Me.trmInteView7.TabStop = False
        '
        'trmInteViewP24
        '
        Me.trmInteViewP24.AccessibleDescription = Nothing
        Me.trmInteViewP24.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewP24, "trmInteViewP24")
        Me.trmInteViewP24.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewP24.BackgroundImage = Nothing
        Me.trmInteViewP24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewP24.Font = Nothing
        Me.trmInteViewP24.Name = "trmInteViewP24"
        Me.trmInteViewP24.NoText = "P24"
        Me.trmInteViewP24.TabStop = False
        '
        'trmInteViewPLC
        '
        Me.trmInteViewPLC.AccessibleDescription = Nothing
        Me.trmInteViewPLC.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewPLC, "trmInteViewPLC")
        Me.trmInteViewPLC.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewPLC.BackgroundImage = Nothing
        Me.trmInteViewPLC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewPLC.Font = Nothing
        Me.trmInteViewPLC.Name = "trmInteViewPLC"
        Me.trmInteViewPLC.NoText = "PLC"
        Me.trmInteViewPLC.TabStop = False
        '
        'trmInteViewL1
        '
        Me.trmInteViewL1.AccessibleDescription = Nothing
        Me.trmInteViewL1.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewL1, "trmInteViewL1")
        Me.trmInteViewL1.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewL1.BackgroundImage = Nothing
        Me.trmInteViewL1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewL1.Font = Nothing
        Me.trmInteViewL1.Name = "trmInteViewL1"
        Me.trmInteViewL1.NoText = "L"
        Me.trmInteViewL1.TabStop = False
        '
        'trmInteViewSN
        '
        Me.trmInteViewSN.AccessibleDescription = Nothing
        Me.trmInteViewSN.AccessibleName = Nothing
        resources.ApplyResources(Me.trmInteViewSN, "trmInteViewSN")
        Me.trmInteViewSN.BackColor = System.Drawing.SystemColors.Control
        Me.trmInteViewSN.BackgroundImage = Nothing
        Me.trmInteViewSN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trmInteViewSN.Font = Nothing
        Me.trmInteViewSN.Name = "trmInteViewSN"
        Me.trmInteViewSN.NoText = "SN"
        Me.trmInteViewSN.TabStop = False
        '
        'lblInteViewTitle
        '
        Me.lblInteViewTitle.AccessibleDescription = Nothing
        Me.lblInteViewTitle.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteViewTitle, "lblInteViewTitle")
        Me.lblInteViewTitle.Font = Nothing
        Me.lblInteViewTitle.Name = "lblInteViewTitle"
        '
        'pnlEditIntelligent
        '
        Me.pnlEditIntelligent.AccessibleDescription = Nothing
        Me.pnlEditIntelligent.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEditIntelligent, "pnlEditIntelligent")
        Me.pnlEditIntelligent.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEditIntelligent.BackgroundImage = Nothing
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC007)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC006)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC005)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC004)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC003)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC002)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC001)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteDescription)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteText1)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC017)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteText2)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC016)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteText3)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC015)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteText4)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC014)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC013)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC012)
        Me.pnlEditIntelligent.Controls.Add(Me.pcmbInteC011)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteC001Name)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteC002Name)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteC003Name)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteC004Name)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteC005Name)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteC006Name)
        Me.pnlEditIntelligent.Controls.Add(Me.lblInteC007Name)
        Me.pnlEditIntelligent.Font = Nothing
        Me.pnlEditIntelligent.Name = "pnlEditIntelligent"
        '
        'pcmbInteC007
        '
        Me.pcmbInteC007.AccessibleDescription = Nothing
        Me.pcmbInteC007.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC007, "pcmbInteC007")
        Me.pcmbInteC007.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC007.BackgroundImage = Nothing
        Me.pcmbInteC007.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC007.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC007.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC007.Font = Nothing
        Me.pcmbInteC007.Name = "pcmbInteC007"
        Me.pcmbInteC007.SelectedValue = -1
        '
        'pcmbInteC006
        '
        Me.pcmbInteC006.AccessibleDescription = Nothing
        Me.pcmbInteC006.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC006, "pcmbInteC006")
        Me.pcmbInteC006.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC006.BackgroundImage = Nothing
        Me.pcmbInteC006.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC006.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC006.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC006.Font = Nothing
        Me.pcmbInteC006.Name = "pcmbInteC006"
        Me.pcmbInteC006.SelectedValue = -1
        '
        'pcmbInteC005
        '
        Me.pcmbInteC005.AccessibleDescription = Nothing
        Me.pcmbInteC005.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC005, "pcmbInteC005")
        Me.pcmbInteC005.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC005.BackgroundImage = Nothing
        Me.pcmbInteC005.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC005.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC005.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC005.Font = Nothing
        Me.pcmbInteC005.Name = "pcmbInteC005"
        Me.pcmbInteC005.SelectedValue = -1
        '
        'pcmbInteC004
        '
        Me.pcmbInteC004.AccessibleDescription = Nothing
        Me.pcmbInteC004.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC004, "pcmbInteC004")
        Me.pcmbInteC004.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC004.BackgroundImage = Nothing
        Me.pcmbInteC004.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC004.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC004.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC004.Font = Nothing
        Me.pcmbInteC004.Name = "pcmbInteC004"
        Me.pcmbInteC004.SelectedValue = -1
        '
        'pcmbInteC003
        '
        Me.pcmbInteC003.AccessibleDescription = Nothing
        Me.pcmbInteC003.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC003, "pcmbInteC003")
        Me.pcmbInteC003.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC003.BackgroundImage = Nothing
        Me.pcmbInteC003.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC003.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC003.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC003.Font = Nothing
        Me.pcmbInteC003.Name = "pcmbInteC003"
        Me.pcmbInteC003.SelectedValue = -1
        '
        'pcmbInteC002
        '
        Me.pcmbInteC002.AccessibleDescription = Nothing
        Me.pcmbInteC002.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC002, "pcmbInteC002")
        Me.pcmbInteC002.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC002.BackgroundImage = Nothing
        Me.pcmbInteC002.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC002.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC002.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC002.Font = Nothing
        Me.pcmbInteC002.Name = "pcmbInteC002"
        Me.pcmbInteC002.SelectedValue = -1
        '
        'pcmbInteC001
        '
        Me.pcmbInteC001.AccessibleDescription = Nothing
        Me.pcmbInteC001.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC001, "pcmbInteC001")
        Me.pcmbInteC001.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC001.BackgroundImage = Nothing
        Me.pcmbInteC001.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC001.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC001.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC001.Font = Nothing
        Me.pcmbInteC001.Name = "pcmbInteC001"
        Me.pcmbInteC001.SelectedValue = -1
        '
        'lblInteDescription
        '
        Me.lblInteDescription.AccessibleDescription = Nothing
        Me.lblInteDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteDescription, "lblInteDescription")
        Me.lblInteDescription.AutoEllipsis = True
        Me.lblInteDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInteDescription.Font = Nothing
        Me.lblInteDescription.Name = "lblInteDescription"
        '
        'lblInteText1
        '
        Me.lblInteText1.AccessibleDescription = Nothing
        Me.lblInteText1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteText1, "lblInteText1")
        Me.lblInteText1.AutoEllipsis = True
        Me.lblInteText1.Font = Nothing
        Me.lblInteText1.Name = "lblInteText1"
        '
        'pcmbInteC017
        '
        Me.pcmbInteC017.AccessibleDescription = Nothing
        Me.pcmbInteC017.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC017, "pcmbInteC017")
        Me.pcmbInteC017.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC017.BackgroundImage = Nothing
        Me.pcmbInteC017.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC017.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC017.DropDownWidth = 150
        Me.pcmbInteC017.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC017.Font = Nothing
        Me.pcmbInteC017.FormattingEnabled = True
        Me.pcmbInteC017.Name = "pcmbInteC017"
        Me.pcmbInteC017.SelectedValue = -1
        '
        'lblInteText2
        '
        Me.lblInteText2.AccessibleDescription = Nothing
        Me.lblInteText2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteText2, "lblInteText2")
        Me.lblInteText2.AutoEllipsis = True
        Me.lblInteText2.Font = Nothing
        Me.lblInteText2.Name = "lblInteText2"
        '
        'pcmbInteC016
        '
        Me.pcmbInteC016.AccessibleDescription = Nothing
        Me.pcmbInteC016.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC016, "pcmbInteC016")
        Me.pcmbInteC016.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC016.BackgroundImage = Nothing
        Me.pcmbInteC016.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC016.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC016.DropDownWidth = 150
        Me.pcmbInteC016.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC016.Font = Nothing
        Me.pcmbInteC016.FormattingEnabled = True
        Me.pcmbInteC016.Name = "pcmbInteC016"
        Me.pcmbInteC016.SelectedValue = -1
        '
        'lblInteText3
        '
        Me.lblInteText3.AccessibleDescription = Nothing
        Me.lblInteText3.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteText3, "lblInteText3")
        Me.lblInteText3.AutoEllipsis = True
        Me.lblInteText3.Font = Nothing
        Me.lblInteText3.Name = "lblInteText3"
        '
        'pcmbInteC015
        '
        Me.pcmbInteC015.AccessibleDescription = Nothing
        Me.pcmbInteC015.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC015, "pcmbInteC015")
        Me.pcmbInteC015.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC015.BackgroundImage = Nothing
        Me.pcmbInteC015.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC015.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC015.DropDownWidth = 150
        Me.pcmbInteC015.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC015.Font = Nothing
        Me.pcmbInteC015.FormattingEnabled = True
        Me.pcmbInteC015.Name = "pcmbInteC015"
        Me.pcmbInteC015.SelectedValue = -1
        '
        'lblInteText4
        '
        Me.lblInteText4.AccessibleDescription = Nothing
        Me.lblInteText4.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteText4, "lblInteText4")
        Me.lblInteText4.AutoEllipsis = True
        Me.lblInteText4.Font = Nothing
        Me.lblInteText4.Name = "lblInteText4"
        '
        'pcmbInteC014
        '
        Me.pcmbInteC014.AccessibleDescription = Nothing
        Me.pcmbInteC014.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC014, "pcmbInteC014")
        Me.pcmbInteC014.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC014.BackgroundImage = Nothing
        Me.pcmbInteC014.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC014.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC014.DropDownWidth = 150
        Me.pcmbInteC014.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC014.Font = Nothing
        Me.pcmbInteC014.FormattingEnabled = True
        Me.pcmbInteC014.Name = "pcmbInteC014"
        Me.pcmbInteC014.SelectedValue = -1
        '
        'pcmbInteC013
        '
        Me.pcmbInteC013.AccessibleDescription = Nothing
        Me.pcmbInteC013.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC013, "pcmbInteC013")
        Me.pcmbInteC013.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC013.BackgroundImage = Nothing
        Me.pcmbInteC013.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC013.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC013.DropDownWidth = 150
        Me.pcmbInteC013.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC013.Font = Nothing
        Me.pcmbInteC013.FormattingEnabled = True
        Me.pcmbInteC013.Name = "pcmbInteC013"
        Me.pcmbInteC013.SelectedValue = -1
        '
        'pcmbInteC012
        '
        Me.pcmbInteC012.AccessibleDescription = Nothing
        Me.pcmbInteC012.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC012, "pcmbInteC012")
        Me.pcmbInteC012.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC012.BackgroundImage = Nothing
        Me.pcmbInteC012.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC012.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC012.DropDownWidth = 150
        Me.pcmbInteC012.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC012.Font = Nothing
        Me.pcmbInteC012.FormattingEnabled = True
        Me.pcmbInteC012.Name = "pcmbInteC012"
        Me.pcmbInteC012.SelectedValue = -1
        '
        'pcmbInteC011
        '
        Me.pcmbInteC011.AccessibleDescription = Nothing
        Me.pcmbInteC011.AccessibleName = Nothing
        resources.ApplyResources(Me.pcmbInteC011, "pcmbInteC011")
        Me.pcmbInteC011.BackColor = System.Drawing.Color.Gold
        Me.pcmbInteC011.BackgroundImage = Nothing
        Me.pcmbInteC011.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.pcmbInteC011.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.pcmbInteC011.DropDownWidth = 150
        Me.pcmbInteC011.ErrorColor = System.Drawing.Color.Gold
        Me.pcmbInteC011.Font = Nothing
        Me.pcmbInteC011.FormattingEnabled = True
        Me.pcmbInteC011.Name = "pcmbInteC011"
        Me.pcmbInteC011.SelectedValue = -1
        '
        'lblInteC001Name
        '
        Me.lblInteC001Name.AccessibleDescription = Nothing
        Me.lblInteC001Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteC001Name, "lblInteC001Name")
        Me.lblInteC001Name.AutoEllipsis = True
        Me.lblInteC001Name.Font = Nothing
        Me.lblInteC001Name.Name = "lblInteC001Name"
        '
        'lblInteC002Name
        '
        Me.lblInteC002Name.AccessibleDescription = Nothing
        Me.lblInteC002Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteC002Name, "lblInteC002Name")
        Me.lblInteC002Name.AutoEllipsis = True
        Me.lblInteC002Name.Font = Nothing
        Me.lblInteC002Name.Name = "lblInteC002Name"
        '
        'lblInteC003Name
        '
        Me.lblInteC003Name.AccessibleDescription = Nothing
        Me.lblInteC003Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteC003Name, "lblInteC003Name")
        Me.lblInteC003Name.AutoEllipsis = True
        Me.lblInteC003Name.Font = Nothing
        Me.lblInteC003Name.Name = "lblInteC003Name"
        '
        'lblInteC004Name
        '
        Me.lblInteC004Name.AccessibleDescription = Nothing
        Me.lblInteC004Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteC004Name, "lblInteC004Name")
        Me.lblInteC004Name.AutoEllipsis = True
        Me.lblInteC004Name.Font = Nothing
        Me.lblInteC004Name.Name = "lblInteC004Name"
        '
        'lblInteC005Name
        '
        Me.lblInteC005Name.AccessibleDescription = Nothing
        Me.lblInteC005Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteC005Name, "lblInteC005Name")
        Me.lblInteC005Name.AutoEllipsis = True
        Me.lblInteC005Name.Font = Nothing
        Me.lblInteC005Name.Name = "lblInteC005Name"
        '
        'lblInteC006Name
        '
        Me.lblInteC006Name.AccessibleDescription = Nothing
        Me.lblInteC006Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteC006Name, "lblInteC006Name")
        Me.lblInteC006Name.AutoEllipsis = True
        Me.lblInteC006Name.Font = Nothing
        Me.lblInteC006Name.Name = "lblInteC006Name"
        '
        'lblInteC007Name
        '
        Me.lblInteC007Name.AccessibleDescription = Nothing
        Me.lblInteC007Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblInteC007Name, "lblInteC007Name")
        Me.lblInteC007Name.AutoEllipsis = True
        Me.lblInteC007Name.Font = Nothing
        Me.lblInteC007Name.Name = "lblInteC007Name"
        '
        'InputSignal
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.tabInputSignal)
        Me.Font = Nothing
        Me.Name = "InputSignal"
        Me.tabInputSignal.ResumeLayout(False)
        Me.tabPageIntelligentIn.ResumeLayout(False)
        Me.pnlViewIntelligent.ResumeLayout(False)
        Me.pnlEditIntelligent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tabInputSignal As System.Windows.Forms.TabControl
    Friend WithEvents tabPageIntelligentIn As System.Windows.Forms.TabPage
    Friend WithEvents pnlEditIntelligent As System.Windows.Forms.Panel
    Friend WithEvents lblInteDescription As System.Windows.Forms.Label
    Friend WithEvents lblInteText1 As System.Windows.Forms.Label
    Friend WithEvents pcmbInteC017 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblInteText2 As System.Windows.Forms.Label
    Friend WithEvents pcmbInteC016 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblInteText3 As System.Windows.Forms.Label
    Friend WithEvents pcmbInteC015 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblInteText4 As System.Windows.Forms.Label
    Friend WithEvents pcmbInteC014 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblInteC001Name As System.Windows.Forms.Label
    Friend WithEvents pcmbInteC013 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblInteC002Name As System.Windows.Forms.Label
    Friend WithEvents pcmbInteC012 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblInteC003Name As System.Windows.Forms.Label
    Friend WithEvents pcmbInteC011 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblInteC004Name As System.Windows.Forms.Label
    Friend WithEvents lblInteC005Name As System.Windows.Forms.Label
    Friend WithEvents lblInteC006Name As System.Windows.Forms.Label
    Friend WithEvents lblInteC007Name As System.Windows.Forms.Label
    Friend WithEvents pnlViewIntelligent As System.Windows.Forms.Panel
    Friend WithEvents lblInteViewTitle As System.Windows.Forms.Label
    Friend WithEvents trmInteView1 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteView2 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteView3 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteView4 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteView5 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteView6 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteView7 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewP24 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewPLC As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewL1 As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents trmInteViewSN As Draviria.Inverter.Wizard.Controls.Terminal
    Friend WithEvents pcmbInteC001 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC007 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC006 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC005 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC004 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC003 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents pcmbInteC002 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
End Class

End Namespace
