Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Class SignalSettingControl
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SignalSettingControl))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ButtonColor = New System.Windows.Forms.Button()
        Me.ButtonDefault = New System.Windows.Forms.Button()
        Me.PictureBoxColor = New System.Windows.Forms.PictureBox()
        Me.TextBoxLegend = New System.Windows.Forms.TextBox()
        Me.ComboBoxOutputTerminal = New System.Windows.Forms.ComboBox()
        Me.ComboBoxIO = New System.Windows.Forms.ComboBox()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.ComboBoxInputTerminal = New System.Windows.Forms.ComboBox()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.ComboBoxEnabled = New System.Windows.Forms.ComboBox()
        CType(Me.PictureBoxColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoEllipsis = True
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'Label2
        '
        Me.Label2.AutoEllipsis = True
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label3
        '
        Me.Label3.AutoEllipsis = True
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'ButtonColor
        '
        Me.ButtonColor.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonColor, "ButtonColor")
        Me.ButtonColor.Name = "ButtonColor"
        Me.ButtonColor.UseVisualStyleBackColor = True
        '
        'ButtonDefault
        '
        Me.ButtonDefault.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonDefault, "ButtonDefault")
        Me.ButtonDefault.Name = "ButtonDefault"
        Me.ButtonDefault.UseVisualStyleBackColor = True
        '
        'PictureBoxColor
        '
        Me.PictureBoxColor.BackColor = System.Drawing.Color.Red
        Me.PictureBoxColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.PictureBoxColor, "PictureBoxColor")
        Me.PictureBoxColor.Name = "PictureBoxColor"
        Me.PictureBoxColor.TabStop = False
        '
        'TextBoxLegend
        '
        resources.ApplyResources(Me.TextBoxLegend, "TextBoxLegend")
        Me.TextBoxLegend.Name = "TextBoxLegend"
        '
        'ComboBoxOutputTerminal
        '
        Me.ComboBoxOutputTerminal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxOutputTerminal.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxOutputTerminal, "ComboBoxOutputTerminal")
        Me.ComboBoxOutputTerminal.Name = "ComboBoxOutputTerminal"
        '
        'ComboBoxIO
        '
        Me.ComboBoxIO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxIO.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxIO, "ComboBoxIO")
        Me.ComboBoxIO.Name = "ComboBoxIO"
        '
        'Panel
        '
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel.Controls.Add(Me.ComboBoxInputTerminal)
        Me.Panel.Controls.Add(Me.Label1)
        Me.Panel.Controls.Add(Me.ButtonColor)
        Me.Panel.Controls.Add(Me.PictureBoxColor)
        Me.Panel.Controls.Add(Me.TextBoxLegend)
        Me.Panel.Controls.Add(Me.ButtonDefault)
        Me.Panel.Controls.Add(Me.Label4)
        Me.Panel.Controls.Add(Me.ComboBoxOutputTerminal)
        Me.Panel.Controls.Add(Me.ComboBoxIO)
        Me.Panel.Controls.Add(Me.Label3)
        Me.Panel.Controls.Add(Me.Label2)
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.Name = "Panel"
        '
        'ComboBoxInputTerminal
        '
        Me.ComboBoxInputTerminal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxInputTerminal.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxInputTerminal, "ComboBoxInputTerminal")
        Me.ComboBoxInputTerminal.Name = "ComboBoxInputTerminal"
        '
        'LabelTitle
        '
        Me.LabelTitle.AutoEllipsis = True
        resources.ApplyResources(Me.LabelTitle, "LabelTitle")
        Me.LabelTitle.Name = "LabelTitle"
        '
        'ComboBoxEnabled
        '
        Me.ComboBoxEnabled.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxEnabled.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxEnabled, "ComboBoxEnabled")
        Me.ComboBoxEnabled.Name = "ComboBoxEnabled"
        '
        'SignalSettingControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboBoxEnabled)
        Me.Controls.Add(Me.LabelTitle)
        Me.Controls.Add(Me.Panel)
        Me.Name = "SignalSettingControl"
        CType(Me.PictureBoxColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ButtonColor As System.Windows.Forms.Button
    Friend WithEvents ButtonDefault As System.Windows.Forms.Button
    Friend WithEvents PictureBoxColor As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxLegend As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxOutputTerminal As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxIO As System.Windows.Forms.ComboBox
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents ComboBoxInputTerminal As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxEnabled As System.Windows.Forms.ComboBox

End Class
End Namespace
