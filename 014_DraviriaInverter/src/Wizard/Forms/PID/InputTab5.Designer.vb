Imports Draviria.Inverter.Wizard.Controls

Namespace Wizard.Forms.PID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InputTab5
    Inherits BaseEditControl

    'UserControl 은 Dispose 를 재정의하여 구성 요소 목록을 정리합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InputTab5))
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.cmbA143 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.cmbA142 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.cmbA141 = New Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Me.lblMsg1 = New System.Windows.Forms.Label
        Me.lblA142Name = New System.Windows.Forms.Label
        Me.lblA143Name = New System.Windows.Forms.Label
        Me.lblMsg2 = New System.Windows.Forms.Label
        Me.lblA141Name = New System.Windows.Forms.Label
        Me.pnlView = New System.Windows.Forms.Panel
        Me.linView4 = New Draviria.Inverter.Wizard.Controls.Line
        Me.lblViewA141 = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.lblView1 = New System.Windows.Forms.Label
        Me.lblViewA142Id = New System.Windows.Forms.Label
        Me.lblViewA141Id = New System.Windows.Forms.Label
        Me.cirViewA143 = New Draviria.Inverter.Wizard.Controls.Circle
        Me.lblViewA142 = New Draviria.Inverter.Wizard.Controls.LabelEx
        Me.linView2 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView1 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView3 = New Draviria.Inverter.Wizard.Controls.Line
        Me.linView5 = New Draviria.Inverter.Wizard.Controls.Line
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
        Me.pnlEdit.Controls.Add(Me.cmbA143)
        Me.pnlEdit.Controls.Add(Me.cmbA142)
        Me.pnlEdit.Controls.Add(Me.cmbA141)
        Me.pnlEdit.Controls.Add(Me.lblMsg1)
        Me.pnlEdit.Controls.Add(Me.lblA142Name)
        Me.pnlEdit.Controls.Add(Me.lblA143Name)
        Me.pnlEdit.Controls.Add(Me.lblMsg2)
        Me.pnlEdit.Controls.Add(Me.lblA141Name)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
        '
        'cmbA143
        '
        Me.cmbA143.AccessibleDescription = Nothing
        Me.cmbA143.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA143, "cmbA143")
        Me.cmbA143.BackColor = System.Drawing.Color.Gold
        Me.cmbA143.BackgroundImage = Nothing
        Me.cmbA143.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA143.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA143.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA143.Font = Nothing
        Me.cmbA143.FormattingEnabled = True
        Me.cmbA143.Name = "cmbA143"
        Me.cmbA143.SelectedValue = -1
        '
        'cmbA142
        '
        Me.cmbA142.AccessibleDescription = Nothing
        Me.cmbA142.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA142, "cmbA142")
        Me.cmbA142.BackColor = System.Drawing.Color.Gold
        Me.cmbA142.BackgroundImage = Nothing
        Me.cmbA142.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA142.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA142.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA142.Font = Nothing
        Me.cmbA142.FormattingEnabled = True
        Me.cmbA142.Name = "cmbA142"
        Me.cmbA142.SelectedValue = -1
        '
        'cmbA141
        '
        Me.cmbA141.AccessibleDescription = Nothing
        Me.cmbA141.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbA141, "cmbA141")
        Me.cmbA141.BackColor = System.Drawing.Color.Gold
        Me.cmbA141.BackgroundImage = Nothing
        Me.cmbA141.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbA141.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbA141.ErrorColor = System.Drawing.Color.Gold
        Me.cmbA141.Font = Nothing
        Me.cmbA141.FormattingEnabled = True
        Me.cmbA141.Name = "cmbA141"
        Me.cmbA141.SelectedValue = -1
        '
        'lblMsg1
        '
        Me.lblMsg1.AccessibleDescription = Nothing
        Me.lblMsg1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg1, "lblMsg1")
        Me.lblMsg1.AutoEllipsis = True
        Me.lblMsg1.Font = Nothing
        Me.lblMsg1.Name = "lblMsg1"
        '
        'lblA142Name
        '
        Me.lblA142Name.AccessibleDescription = Nothing
        Me.lblA142Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA142Name, "lblA142Name")
        Me.lblA142Name.AutoEllipsis = True
        Me.lblA142Name.Font = Nothing
        Me.lblA142Name.Name = "lblA142Name"
        Me.lblA142Name.UseMnemonic = False
        '
        'lblA143Name
        '
        Me.lblA143Name.AccessibleDescription = Nothing
        Me.lblA143Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA143Name, "lblA143Name")
        Me.lblA143Name.AutoEllipsis = True
        Me.lblA143Name.Font = Nothing
        Me.lblA143Name.Name = "lblA143Name"
        Me.lblA143Name.UseMnemonic = False
        '
        'lblMsg2
        '
        Me.lblMsg2.AccessibleDescription = Nothing
        Me.lblMsg2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg2, "lblMsg2")
        Me.lblMsg2.AutoEllipsis = True
        Me.lblMsg2.Font = Nothing
        Me.lblMsg2.Name = "lblMsg2"
        '
        'lblA141Name
        '
        Me.lblA141Name.AccessibleDescription = Nothing
        Me.lblA141Name.AccessibleName = Nothing
        resources.ApplyResources(Me.lblA141Name, "lblA141Name")
        Me.lblA141Name.AutoEllipsis = True
        Me.lblA141Name.Font = Nothing
        Me.lblA141Name.Name = "lblA141Name"
        Me.lblA141Name.UseMnemonic = False
        '
        'pnlView
        '
        Me.pnlView.AccessibleDescription = Nothing
        Me.pnlView.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlView, "pnlView")
        Me.pnlView.BackColor = System.Drawing.Color.White
        Me.pnlView.BackgroundImage = Nothing
        Me.pnlView.Controls.Add(Me.linView4)
        Me.pnlView.Controls.Add(Me.lblViewA141)
        Me.pnlView.Controls.Add(Me.lblView1)
        Me.pnlView.Controls.Add(Me.lblViewA142Id)
        Me.pnlView.Controls.Add(Me.lblViewA141Id)
        Me.pnlView.Controls.Add(Me.cirViewA143)
        Me.pnlView.Controls.Add(Me.lblViewA142)
        Me.pnlView.Controls.Add(Me.linView2)
        Me.pnlView.Controls.Add(Me.linView1)
        Me.pnlView.Controls.Add(Me.linView3)
        Me.pnlView.Controls.Add(Me.linView5)
        Me.pnlView.Font = Nothing
        Me.pnlView.Name = "pnlView"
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
        Me.linView4.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Vertical
        Me.linView4.LineWidth = 3.0!
        Me.linView4.Name = "linView4"
        Me.linView4.StartArrow = True
        Me.linView4.TabStop = False
        '
        'lblViewA141
        '
        Me.lblViewA141.AccessibleDescription = Nothing
        Me.lblViewA141.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewA141, "lblViewA141")
        Me.lblViewA141.AutoEllipsis = True
        Me.lblViewA141.BackColor = System.Drawing.Color.Lavender
        Me.lblViewA141.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblViewA141.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblViewA141.BorderWidth = 3
        Me.lblViewA141.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblViewA141.Font = Nothing
        Me.lblViewA141.Name = "lblViewA141"
        '
        'lblView1
        '
        Me.lblView1.AccessibleDescription = Nothing
        Me.lblView1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblView1, "lblView1")
        Me.lblView1.AutoEllipsis = True
        Me.lblView1.Font = Nothing
        Me.lblView1.Name = "lblView1"
        '
        'lblViewA142Id
        '
        Me.lblViewA142Id.AccessibleDescription = Nothing
        Me.lblViewA142Id.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewA142Id, "lblViewA142Id")
        Me.lblViewA142Id.Font = Nothing
        Me.lblViewA142Id.Name = "lblViewA142Id"
        '
        'lblViewA141Id
        '
        Me.lblViewA141Id.AccessibleDescription = Nothing
        Me.lblViewA141Id.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewA141Id, "lblViewA141Id")
        Me.lblViewA141Id.Font = Nothing
        Me.lblViewA141Id.Name = "lblViewA141Id"
        '
        'cirViewA143
        '
        Me.cirViewA143.AccessibleDescription = Nothing
        Me.cirViewA143.AccessibleName = Nothing
        resources.ApplyResources(Me.cirViewA143, "cirViewA143")
        Me.cirViewA143.BackColor = System.Drawing.Color.Transparent
        Me.cirViewA143.BackgroundImage = Nothing
        Me.cirViewA143.BorderColor = System.Drawing.Color.RoyalBlue
        Me.cirViewA143.BorderDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.cirViewA143.BorderWidth = 3.0!
        Me.cirViewA143.FillColor = System.Drawing.Color.Lavender
        Me.cirViewA143.LabelAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.cirViewA143.Name = "cirViewA143"
        Me.cirViewA143.TabStop = False
        '
        'lblViewA142
        '
        Me.lblViewA142.AccessibleDescription = Nothing
        Me.lblViewA142.AccessibleName = Nothing
        resources.ApplyResources(Me.lblViewA142, "lblViewA142")
        Me.lblViewA142.AutoEllipsis = True
        Me.lblViewA142.BackColor = System.Drawing.Color.Lavender
        Me.lblViewA142.BorderColor = System.Drawing.Color.RoyalBlue
        Me.lblViewA142.BorderStyle = Draviria.Inverter.Wizard.Controls.EnumSingleBorderStyle.Solid
        Me.lblViewA142.BorderWidth = 3
        Me.lblViewA142.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblViewA142.Font = Nothing
        Me.lblViewA142.Name = "lblViewA142"
        '
        'linView2
        '
        Me.linView2.AccessibleDescription = Nothing
        Me.linView2.AccessibleName = Nothing
        resources.ApplyResources(Me.linView2, "linView2")
        Me.linView2.BackColor = System.Drawing.Color.Transparent
        Me.linView2.BackgroundImage = Nothing
        Me.linView2.EndArrow = True
        Me.linView2.Font = Nothing
        Me.linView2.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView2.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView2.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Vertical
        Me.linView2.LineWidth = 3.0!
        Me.linView2.Name = "linView2"
        Me.linView2.StartArrow = False
        Me.linView2.TabStop = False
        '
        'linView1
        '
        Me.linView1.AccessibleDescription = Nothing
        Me.linView1.AccessibleName = Nothing
        resources.ApplyResources(Me.linView1, "linView1")
        Me.linView1.BackColor = System.Drawing.Color.Transparent
        Me.linView1.BackgroundImage = Nothing
        Me.linView1.EndArrow = False
        Me.linView1.Font = Nothing
        Me.linView1.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView1.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView1.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.linView1.LineWidth = 3.0!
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
        Me.linView3.EndArrow = False
        Me.linView3.Font = Nothing
        Me.linView3.LineColor = System.Drawing.Color.RoyalBlue
        Me.linView3.LineDashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        Me.linView3.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.linView3.LineWidth = 3.0!
        Me.linView3.Name = "linView3"
        Me.linView3.StartArrow = False
        Me.linView3.TabStop = False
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
        Me.linView5.LineDirection = Draviria.Inverter.Wizard.Controls.Line.EnumDirection.Horizontal
        Me.linView5.LineWidth = 3.0!
        Me.linView5.Name = "linView5"
        Me.linView5.StartArrow = False
        Me.linView5.TabStop = False
        '
        'InputTab5
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "InputTab5"
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlEdit.PerformLayout()
        Me.pnlView.ResumeLayout(False)
        Me.pnlView.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents lblA142Name As System.Windows.Forms.Label
    Friend WithEvents lblA143Name As System.Windows.Forms.Label
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label
    Friend WithEvents lblA141Name As System.Windows.Forms.Label
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents linView4 As Line
    Friend WithEvents lblViewA141 As LabelEx
    Friend WithEvents lblView1 As System.Windows.Forms.Label
    Friend WithEvents lblViewA142Id As System.Windows.Forms.Label
    Friend WithEvents lblViewA141Id As System.Windows.Forms.Label
    Friend WithEvents cirViewA143 As Circle
    Friend WithEvents lblViewA142 As LabelEx
    Friend WithEvents linView2 As Line
    Friend WithEvents linView1 As Line
    Friend WithEvents linView3 As Line
    Friend WithEvents linView5 As Line
    Friend WithEvents cmbA143 As ParamDropDownList
    Friend WithEvents cmbA142 As ParamDropDownList
    Friend WithEvents cmbA141 As ParamDropDownList

End Class
End Namespace
