Namespace Wizard.Forms.PID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class InputTab1
    Inherits BaseEditControl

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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InputTab1))
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.lblA077Description = New System.Windows.Forms.Label
        Me.cmbA079 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.cmbA076 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.cmbA001 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblDescription = New System.Windows.Forms.Label
        Me.lblHead1 = New System.Windows.Forms.Label
        Me.lblHead2 = New System.Windows.Forms.Label
        Me.chkA077 = New System.Windows.Forms.CheckBox
        Me.lblA001Name = New System.Windows.Forms.Label
        Me.lblA076Name = New System.Windows.Forms.Label
        Me.lblA079Name = New System.Windows.Forms.Label
        Me.pnlView = New System.Windows.Forms.Panel
        Me.lblViewSign4 = New System.Windows.Forms.Label
        Me.lblViewSign3 = New System.Windows.Forms.Label
        Me.lblViewFeedback = New System.Windows.Forms.Label
        Me.linView9 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView2 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView5 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView4 = New Draviria.Inverter.Wizard.Controls.Line
        Me.cirView1 = New Draviria.Inverter.Wizard.Controls.Circle
        Me.cirView3 = New Draviria.Inverter.Wizard.Controls.Circle
        Me.linView10 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView6 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView1 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView3 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView7 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView8 = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblViewSensor = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.cirViewMotor = New Draviria.Inverter.Wizard.Controls.Circle
        Me.lblexInpViewPID = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblViewA079 = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblexInpViewINV = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblViewA076 = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblViewFreq = New System.Windows.Forms.Label
        Me.lblViewSign2 = New System.Windows.Forms.Label
        Me.lblViewSign1 = New System.Windows.Forms.Label
        Me.lblViewA001 = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblViewFeedforward = New System.Windows.Forms.Label
        Me.pnlEdit.SuspendLayout()
        Me.pnlView.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.AccessibleDescription = Nothing
        Me.pnlEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEdit, "pnlEdit")
        Me.pnlEdit.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEdit.BackgroundImage = Nothing
        Me.pnlEdit.Controls.Add(Me.lblA077Description)
        Me.pnlEdit.Controls.Add(Me.cmbA079)
        Me.pnlEdit.Controls.Add(Me.cmbA076)
        Me.pnlEdit.Controls.Add(Me.cmbA001)
        Me.pnlEdit.Controls.Add(Me.lblDescription)
        Me.pnlEdit.Controls.Add(Me.lblHead1)
        Me.pnlEdit.Controls.Add(Me.lblHead2)
        Me.pnlEdit.Controls.Add(Me.chkA077)
        Me.pnlEdit.Controls.Add(Me.lblA001Name)
        Me.pnlEdit.Controls.Add(Me.lblA076Name)
        Me.pnlEdit.Controls.Add(Me.lblA079Name)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
        '
        'lblA077Description
        '
        Me.lblA077Description.AccessibleDescription = Nothing
        Me.lblA077Description.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA077Description, "lblA077Description")
        Me.lblA077Description.AutoEllipsis = True
        Me.lblA077Description.Font = Nothing
        Me.lblA077Description.Name = "lblA077Description"
        '
        'cmbA079
        '
        Me.cmbA079.AccessibleDescription = Nothing
        Me.cmbA079.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA079, "cmbA079")
        Me.cmbA079.BackColor = System.Drawing.Color.Gold
        Me.cmbA079.BackgroundImage = Nothing
        Me.cmbA079.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA079.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA079.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA079.Font = Nothing
        Me.cmbA079.FormattingEnabled = True
        Me.cmbA079.Name = "cmbA079"
        Me.cmbA079.SelectedValue = -1
        '
        'cmbA076
        '
        Me.cmbA076.AccessibleDescription = Nothing
        Me.cmbA076.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA076, "cmbA076")
        Me.cmbA076.BackColor = System.Drawing.Color.Gold
        Me.cmbA076.BackgroundImage = Nothing
        Me.cmbA076.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA076.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA076.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA076.Font = Nothing
        Me.cmbA076.FormattingEnabled = True
        Me.cmbA076.Name = "cmbA076"
        Me.cmbA076.SelectedValue = -1
        '
        'cmbA001
        '
        Me.cmbA001.AccessibleDescription = Nothing
        Me.cmbA001.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA001, "cmbA001")
        Me.cmbA001.BackColor = System.Drawing.Color.Gold
        Me.cmbA001.BackgroundImage = Nothing
        Me.cmbA001.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA001.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA001.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA001.Font = Nothing
        Me.cmbA001.FormattingEnabled = True
        Me.cmbA001.Name = "cmbA001"
        Me.cmbA001.SelectedValue = -1
        '
        'lblDescription
        '
        Me.lblDescription.AccessibleDescription = Nothing
        Me.lblDescription.AccessibleName = Nothing
        resources.ApplyResources(Me.lblDescription, "lblDescription")
        Me.lblDescription.AutoEllipsis = True
        Me.lblDescription.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDescription.Font = Nothing
        Me.lblDescription.Name = "lblDescription"
        '
        'lblHead1
        '
        Me.lblHead1.AccessibleDescription = Nothing
        Me.lblHead1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblHead1, "lblHead1")
        Me.lblHead1.AutoEllipsis = True
        Me.lblHead1.Font = Nothing
        Me.lblHead1.Name = "lblHead1"
        '
        'lblHead2
        '
        Me.lblHead2.AccessibleDescription = Nothing
        Me.lblHead2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblHead2, "lblHead2")
        Me.lblHead2.AutoEllipsis = True
        Me.lblHead2.Font = Nothing
        Me.lblHead2.Name = "lblHead2"
        '
        'chkA077
        '
        Me.chkA077.AccessibleDescription = Nothing
        Me.chkA077.AccessibleName = Nothing
        resources.ApplyResources(Me.chkA077, "chkA077")
        Me.chkA077.BackgroundImage = Nothing
        Me.chkA077.Font = Nothing
        Me.chkA077.Name = "chkA077"
        Me.chkA077.UseVisualStyleBackColor = True
        '
        'lblA001Name
        '
        Me.lblA001Name.AccessibleDescription = Nothing
        Me.lblA001Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA001Name, "lblA001Name")
        Me.lblA001Name.AutoEllipsis = True
        Me.lblA001Name.Font = Nothing
        Me.lblA001Name.Name = "lblA001Name"
        Me.lblA001Name.UseMnemonic = False
        '
        'lblA076Name
        '
        Me.lblA076Name.AccessibleDescription = Nothing
        Me.lblA076Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA076Name, "lblA076Name")
        Me.lblA076Name.AutoEllipsis = True
        Me.lblA076Name.Font = Nothing
        Me.lblA076Name.Name = "lblA076Name"
        Me.lblA076Name.UseMnemonic = False
        '
        'lblA079Name
        '
        Me.lblA079Name.AccessibleDescription = Nothing
        Me.lblA079Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA079Name, "lblA079Name")
        Me.lblA079Name.AutoEllipsis = True
        Me.lblA079Name.Font = Nothing
        Me.lblA079Name.Name = "lblA079Name"
        Me.lblA079Name.UseMnemonic = False
        '
        'pnlView
        '
        Me.pnlView.AccessibleDescription = Nothing
        Me.pnlView.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlView, "pnlView")
        Me.pnlView.BackColor = System.Drawing.Color.White
        Me.pnlView.BackgroundImage = Nothing
        Me.pnlView.Controls.Add(Me.lblViewSign4)
        Me.pnlView.Controls.Add(Me.lblViewSign3)
        Me.pnlView.Controls.Add(Me.lblViewFeedback)
        Me.pnlView.Controls.Add(Me.linView9)
        Me.pnlView.Controls.Add(Me.linView2)
        Me.pnlView.Controls.Add(Me.linView5)
        Me.pnlView.Controls.Add(Me.linView4)
        Me.pnlView.Controls.Add(Me.cirView1)
        Me.pnlView.Controls.Add(Me.cirView3)
        Me.pnlView.Controls.Add(Me.linView10)
        Me.pnlView.Controls.Add(Me.linView6)
        Me.pnlView.Controls.Add(Me.linView1)
        Me.pnlView.Controls.Add(Me.linView3)
        Me.pnlView.Controls.Add(Me.linView7)
        Me.pnlView.Controls.Add(Me.linView8)
        Me.pnlView.Controls.Add(Me.lblViewSensor)
        Me.pnlView.Controls.Add(Me.cirViewMotor)
        Me.pnlView.Controls.Add(Me.lblexInpViewPID)
        Me.pnlView.Controls.Add(Me.lblViewA079)
        Me.pnlView.Controls.Add(Me.lblexInpViewINV)
        Me.pnlView.Controls.Add(Me.lblViewA076)
        Me.pnlView.Controls.Add(Me.lblViewFreq)
        Me.pnlView.Controls.Add(Me.lblViewSign2)
        Me.pnlView.Controls.Add(Me.lblViewSign1)
        Me.pnlView.Controls.Add(Me.lblViewA001)
        Me.pnlView.Controls.Add(Me.lblViewFeedforward)
        Me.pnlView.Font = Nothing
        Me.pnlView.Name = "pnlView"
        '
        'lblViewSign4
        '
        Me.lblViewSign4.AccessibleDescription = Nothing
        Me.lblViewSign4.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewSign4, "lblViewSign4")
        Me.lblViewSign4.BackColor = System.Drawing.Color.PeachPuff
        Me.lblViewSign4.Font = Nothing
        Me.lblViewSign4.Name = "lblViewSign4"
        '
        'lblViewSign3
        '
        Me.lblViewSign3.AccessibleDescription = Nothing
        Me.lblViewSign3.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewSign3, "lblViewSign3")
        Me.lblViewSign3.BackColor = System.Drawing.Color.PeachPuff
        Me.lblViewSign3.Font = Nothing
        Me.lblViewSign3.Name = "lblViewSign3"
        '
        'lblViewFeedback
        '
        Me.lblViewFeedback.AccessibleDescription = Nothing
        Me.lblViewFeedback.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewFeedback, "lblViewFeedback")
        Me.lblViewFeedback.AutoEllipsis = True
        Me.lblViewFeedback.Font = Nothing
        Me.lblViewFeedback.Name = "lblViewFeedback"
        '
        'linView9
        '
        Me.linView9.AccessibleDescription = Nothing
        Me.linView9.AccessibleName = Nothing
        resources.ApplyResources(Me.linView9, "linView9")
        Me.linView9.BackColor = System.Drawing.Color.Transparent
        Me.linView9.BackgroundImage = Nothing
        Me.linView9.EndArrow = False
        Me.linView9.Font = Nothing
        Me.linView9.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView9.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView9.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Vertical
        Me.linView9.LineWidth = 3
        Me.linView9.Name = "linView9"
        Me.linView9.StartArrow = False
        Me.linView9.TabStop = False
        '
        'linView2
        '
        Me.linView2.AccessibleDescription = Nothing
        Me.linView2.AccessibleName = Nothing
        resources.ApplyResources(Me.linView2, "linView2")
        Me.linView2.BackColor = System.Drawing.Color.Transparent
        Me.linView2.BackgroundImage = Nothing
        Me.linView2.EndArrow = False
        Me.linView2.Font = Nothing
        Me.linView2.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView2.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView2.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Vertical
        Me.linView2.LineWidth = 3
        Me.linView2.Name = "linView2"
        Me.linView2.StartArrow = True
        Me.linView2.TabStop = False
        '
        'linView5
        '
        Me.linView5.AccessibleDescription = Nothing
        Me.linView5.AccessibleName = Nothing
        resources.ApplyResources(Me.linView5, "linView5")
        Me.linView5.BackColor = System.Drawing.Color.Transparent
        Me.linView5.BackgroundImage = Nothing
        Me.linView5.EndArrow = True
        Me.linView5.Font = Nothing
        Me.linView5.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView5.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView5.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Vertical
        Me.linView5.LineWidth = 3
        Me.linView5.Name = "linView5"
        Me.linView5.StartArrow = False
        Me.linView5.TabStop = False
        '
        'linView4
        '
        Me.linView4.AccessibleDescription = Nothing
        Me.linView4.AccessibleName = Nothing
        resources.ApplyResources(Me.linView4, "linView4")
        Me.linView4.BackColor = System.Drawing.Color.Transparent
        Me.linView4.BackgroundImage = Nothing
        Me.linView4.EndArrow = False
        Me.linView4.Font = Nothing
        Me.linView4.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView4.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView4.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.linView4.LineWidth = 3
        Me.linView4.Name = "linView4"
        Me.linView4.StartArrow = False
        Me.linView4.TabStop = False
        '
        'cirView1
        '
        Me.cirView1.AccessibleDescription = Nothing
        Me.cirView1.AccessibleName = Nothing
        resources.ApplyResources(Me.cirView1, "cirView1")
        Me.cirView1.BackColor = System.Drawing.Color.Transparent
        Me.cirView1.BackgroundImage = Nothing
        Me.cirView1.BorderColor = System.Drawing.Color.RoyalBlue
        Me.cirView1.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.cirView1.BorderWidth = 3.0!
        Me.cirView1.FillColor = System.Drawing.Color.Lavender
        Me.cirView1.Font = Nothing
        Me.cirView1.LabelAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cirView1.Name = "cirView1"
        Me.cirView1.TabStop = False
        '
        'cirView3
        '
        Me.cirView3.AccessibleDescription = Nothing
        Me.cirView3.AccessibleName = Nothing
        resources.ApplyResources(Me.cirView3, "cirView3")
        Me.cirView3.BackColor = System.Drawing.Color.Transparent
        Me.cirView3.BackgroundImage = Nothing
        Me.cirView3.BorderColor = System.Drawing.Color.RoyalBlue
        Me.cirView3.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.cirView3.BorderWidth = 3.0!
        Me.cirView3.FillColor = System.Drawing.Color.Lavender
        Me.cirView3.Font = Nothing
        Me.cirView3.LabelAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cirView3.Name = "cirView3"
        Me.cirView3.TabStop = False
        '
        'linView10
        '
        Me.linView10.AccessibleDescription = Nothing
        Me.linView10.AccessibleName = Nothing
        resources.ApplyResources(Me.linView10, "linView10")
        Me.linView10.BackColor = System.Drawing.Color.Transparent
        Me.linView10.BackgroundImage = Nothing
        Me.linView10.EndArrow = False
        Me.linView10.Font = Nothing
        Me.linView10.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView10.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView10.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.linView10.LineWidth = 3
        Me.linView10.Name = "linView10"
        Me.linView10.StartArrow = True
        Me.linView10.TabStop = False
        '
        'linView6
        '
        Me.linView6.AccessibleDescription = Nothing
        Me.linView6.AccessibleName = Nothing
        resources.ApplyResources(Me.linView6, "linView6")
        Me.linView6.BackColor = System.Drawing.Color.Transparent
        Me.linView6.BackgroundImage = Nothing
        Me.linView6.EndArrow = False
        Me.linView6.Font = Nothing
        Me.linView6.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView6.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView6.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.linView6.LineWidth = 3
        Me.linView6.Name = "linView6"
        Me.linView6.StartArrow = False
        Me.linView6.TabStop = False
        '
        'linView1
        '
        Me.linView1.AccessibleDescription = Nothing
        Me.linView1.AccessibleName = Nothing
        resources.ApplyResources(Me.linView1, "linView1")
        Me.linView1.BackColor = System.Drawing.Color.Transparent
        Me.linView1.BackgroundImage = Nothing
        Me.linView1.EndArrow = True
        Me.linView1.Font = Nothing
        Me.linView1.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView1.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView1.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.linView1.LineWidth = 3
        Me.linView1.Name = "linView1"
        Me.linView1.StartArrow = False
        Me.linView1.TabStop = False
        '
        'linView3
        '
        Me.linView3.AccessibleDescription = Nothing
        Me.linView3.AccessibleName = Nothing
        resources.ApplyResources(Me.linView3, "linView3")
        Me.linView3.BackColor = System.Drawing.Color.Transparent
        Me.linView3.BackgroundImage = Nothing
        Me.linView3.EndArrow = True
        Me.linView3.Font = Nothing
        Me.linView3.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView3.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView3.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.linView3.LineWidth = 3
        Me.linView3.Name = "linView3"
        Me.linView3.StartArrow = False
        Me.linView3.TabStop = False
        '
        'linView7
        '
        Me.linView7.AccessibleDescription = Nothing
        Me.linView7.AccessibleName = Nothing
        resources.ApplyResources(Me.linView7, "linView7")
        Me.linView7.BackColor = System.Drawing.Color.Transparent
        Me.linView7.BackgroundImage = Nothing
        Me.linView7.EndArrow = True
        Me.linView7.Font = Nothing
        Me.linView7.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView7.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView7.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.linView7.LineWidth = 3
        Me.linView7.Name = "linView7"
        Me.linView7.StartArrow = False
        Me.linView7.TabStop = False
        '
        'linView8
        '
        Me.linView8.AccessibleDescription = Nothing
        Me.linView8.AccessibleName = Nothing
        resources.ApplyResources(Me.linView8, "linView8")
        Me.linView8.BackColor = System.Drawing.Color.Transparent
        Me.linView8.BackgroundImage = Nothing
        Me.linView8.EndArrow = False
        Me.linView8.Font = Nothing
        Me.linView8.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView8.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Dash
        Me.linView8.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.linView8.LineWidth = 3
        Me.linView8.Name = "linView8"
        Me.linView8.StartArrow = False
        Me.linView8.TabStop = False
        '
        'lblViewSensor
        '
        Me.lblViewSensor.AccessibleDescription = Nothing
        Me.lblViewSensor.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewSensor, "lblViewSensor")
        Me.lblViewSensor.AutoEllipsis = True
        Me.lblViewSensor.BackColor = System.Drawing.Color.Honeydew
        Me.lblViewSensor.BorderColor = System.Drawing.Color.LimeGreen
        Me.lblViewSensor.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.[Solid]
        Me.lblViewSensor.BorderWidth = 3
        Me.lblViewSensor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblViewSensor.Font = Nothing
        Me.lblViewSensor.Name = "lblViewSensor"
        '
        'cirViewMotor
        '
        Me.cirViewMotor.AccessibleDescription = Nothing
        Me.cirViewMotor.AccessibleName = Nothing
        resources.ApplyResources(Me.cirViewMotor, "cirViewMotor")
        Me.cirViewMotor.BackColor = System.Drawing.Color.Transparent
        Me.cirViewMotor.BackgroundImage = Nothing
        Me.cirViewMotor.BorderColor = System.Drawing.Color.LimeGreen
        Me.cirViewMotor.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.cirViewMotor.BorderWidth = 3.0!
        Me.cirViewMotor.FillColor = System.Drawing.Color.Honeydew
        Me.cirViewMotor.Font = Nothing
        Me.cirViewMotor.LabelAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cirViewMotor.Name = "cirViewMotor"
        Me.cirViewMotor.TabStop = False
        '
        'lblexInpViewPID
        '
        Me.lblexInpViewPID.AccessibleDescription = Nothing
        Me.lblexInpViewPID.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexInpViewPID, "lblexInpViewPID")
        Me.lblexInpViewPID.AutoEllipsis = True
        Me.lblexInpViewPID.BackColor = System.Drawing.Color.PaleGreen
        Me.lblexInpViewPID.BorderColor = System.Drawing.Color.LimeGreen
        Me.lblexInpViewPID.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.[Solid]
        Me.lblexInpViewPID.BorderWidth = 3
        Me.lblexInpViewPID.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexInpViewPID.Font = Nothing
        Me.lblexInpViewPID.Name = "lblexInpViewPID"
        '
        'lblViewA079
        '
        Me.lblViewA079.AccessibleDescription = Nothing
        Me.lblViewA079.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewA079, "lblViewA079")
        Me.lblViewA079.AutoEllipsis = True
        Me.lblViewA079.BackColor = System.Drawing.Color.Lavender
        Me.lblViewA079.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblViewA079.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.[Solid]
        Me.lblViewA079.BorderWidth = 3
        Me.lblViewA079.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblViewA079.Font = Nothing
        Me.lblViewA079.Name = "lblViewA079"
        '
        'lblexInpViewINV
        '
        Me.lblexInpViewINV.AccessibleDescription = Nothing
        Me.lblexInpViewINV.AccessibleName = Nothing
        resources.ApplyResources(Me.lblexInpViewINV, "lblexInpViewINV")
        Me.lblexInpViewINV.AutoEllipsis = True
        Me.lblexInpViewINV.BackColor = System.Drawing.Color.PaleGreen
        Me.lblexInpViewINV.BorderColor = System.Drawing.Color.LimeGreen
        Me.lblexInpViewINV.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.[Solid]
        Me.lblexInpViewINV.BorderWidth = 3
        Me.lblexInpViewINV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblexInpViewINV.Font = Nothing
        Me.lblexInpViewINV.Name = "lblexInpViewINV"
        '
        'lblViewA076
        '
        Me.lblViewA076.AccessibleDescription = Nothing
        Me.lblViewA076.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewA076, "lblViewA076")
        Me.lblViewA076.AutoEllipsis = True
        Me.lblViewA076.BackColor = System.Drawing.Color.Lavender
        Me.lblViewA076.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblViewA076.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.[Solid]
        Me.lblViewA076.BorderWidth = 3
        Me.lblViewA076.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblViewA076.Font = Nothing
        Me.lblViewA076.Name = "lblViewA076"
        '
        'lblViewFreq
        '
        Me.lblViewFreq.AccessibleDescription = Nothing
        Me.lblViewFreq.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewFreq, "lblViewFreq")
        Me.lblViewFreq.AutoEllipsis = True
        Me.lblViewFreq.Font = Nothing
        Me.lblViewFreq.Name = "lblViewFreq"
        '
        'lblViewSign2
        '
        Me.lblViewSign2.AccessibleDescription = Nothing
        Me.lblViewSign2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewSign2, "lblViewSign2")
        Me.lblViewSign2.BackColor = System.Drawing.Color.PeachPuff
        Me.lblViewSign2.Font = Nothing
        Me.lblViewSign2.Name = "lblViewSign2"
        '
        'lblViewSign1
        '
        Me.lblViewSign1.AccessibleDescription = Nothing
        Me.lblViewSign1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewSign1, "lblViewSign1")
        Me.lblViewSign1.BackColor = System.Drawing.Color.PeachPuff
        Me.lblViewSign1.Font = Nothing
        Me.lblViewSign1.Name = "lblViewSign1"
        '
        'lblViewA001
        '
        Me.lblViewA001.AccessibleDescription = Nothing
        Me.lblViewA001.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewA001, "lblViewA001")
        Me.lblViewA001.AutoEllipsis = True
        Me.lblViewA001.BackColor = System.Drawing.Color.Lavender
        Me.lblViewA001.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblViewA001.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.[Solid]
        Me.lblViewA001.BorderWidth = 3
        Me.lblViewA001.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblViewA001.Font = Nothing
        Me.lblViewA001.Name = "lblViewA001"
        '
        'lblViewFeedforward
        '
        Me.lblViewFeedforward.AccessibleDescription = Nothing
        Me.lblViewFeedforward.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewFeedforward, "lblViewFeedforward")
        Me.lblViewFeedforward.AutoEllipsis = True
        Me.lblViewFeedforward.Font = Nothing
        Me.lblViewFeedforward.Name = "lblViewFeedforward"
        '
        'InputTab1
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "InputTab1"
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlEdit.PerformLayout()
        Me.pnlView.ResumeLayout(False)
        Me.pnlView.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents lblHead1 As System.Windows.Forms.Label
    Friend WithEvents lblHead2 As System.Windows.Forms.Label
    Friend WithEvents chkA077 As System.Windows.Forms.CheckBox
    Friend WithEvents lblA001Name As System.Windows.Forms.Label
    Friend WithEvents lblA076Name As System.Windows.Forms.Label
    Friend WithEvents lblA079Name As System.Windows.Forms.Label
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents lblViewSign4 As System.Windows.Forms.Label
    Friend WithEvents lblViewSign3 As System.Windows.Forms.Label
    Friend WithEvents lblViewFeedback As System.Windows.Forms.Label
    Friend WithEvents linView9 As Draviria.Inverter.Wizard.Controls.Line
    Friend WithEvents linView2 As Draviria.Inverter.Wizard.Controls.Line
    Friend WithEvents linView5 As Draviria.Inverter.Wizard.Controls.Line
    Friend WithEvents linView4 As Draviria.Inverter.Wizard.Controls.Line
    Friend WithEvents cirView1 As Draviria.Inverter.Wizard.Controls.Circle
    Friend WithEvents cirView3 As Draviria.Inverter.Wizard.Controls.Circle
    Friend WithEvents linView10 As Draviria.Inverter.Wizard.Controls.Line
    Friend WithEvents linView6 As Draviria.Inverter.Wizard.Controls.Line
    Friend WithEvents linView1 As Draviria.Inverter.Wizard.Controls.Line
    Friend WithEvents linView3 As Draviria.Inverter.Wizard.Controls.Line
    Friend WithEvents linView7 As Draviria.Inverter.Wizard.Controls.Line
    Friend WithEvents linView8 As Draviria.Inverter.Wizard.Controls.Line
    Friend WithEvents lblViewSensor As Draviria.Inverter.Wizard.Controls.LabelEx
    Friend WithEvents cirViewMotor As Draviria.Inverter.Wizard.Controls.Circle
    Friend WithEvents lblexInpViewPID As Draviria.Inverter.Wizard.Controls.LabelEx
    Friend WithEvents lblViewA079 As Draviria.Inverter.Wizard.Controls.LabelEx
    Friend WithEvents lblexInpViewINV As Draviria.Inverter.Wizard.Controls.LabelEx
    Friend WithEvents lblViewA076 As Draviria.Inverter.Wizard.Controls.LabelEx
    Friend WithEvents lblViewFreq As System.Windows.Forms.Label
    Friend WithEvents lblViewSign2 As System.Windows.Forms.Label
    Friend WithEvents lblViewSign1 As System.Windows.Forms.Label
    Friend WithEvents lblViewA001 As Draviria.Inverter.Wizard.Controls.LabelEx
    Friend WithEvents lblViewFeedforward As System.Windows.Forms.Label
    Friend WithEvents cmbA001 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents cmbA076 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents cmbA079 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
    Friend WithEvents lblA077Description As System.Windows.Forms.Label
End Class
End Namespace
