Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataSettingControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataSettingControl))
        Me.LabelTraceTarget = New System.Windows.Forms.Label()
        Me.Panel = New System.Windows.Forms.Panel()
        Me.UpDownMaxValue = New System.Windows.Forms.NumericUpDown()
        Me.UpDownMinValue = New System.Windows.Forms.NumericUpDown()
        Me.ButtonColor = New System.Windows.Forms.Button()
        Me.PictureBoxColor = New System.Windows.Forms.PictureBox()
        Me.TextBoxUnit = New System.Windows.Forms.TextBox()
        Me.TextBoxAddress = New System.Windows.Forms.TextBox()
        Me.TextBoxLegend = New System.Windows.Forms.TextBox()
        Me.ButtonDefault = New System.Windows.Forms.Button()
        Me.LabelColor = New System.Windows.Forms.Label()
        Me.ComboBoxType = New System.Windows.Forms.ComboBox()
        Me.ComboBoxTraceTarget = New System.Windows.Forms.ComboBox()
        Me.LabelParameter = New System.Windows.Forms.Label()
        Me.LabelTilde = New System.Windows.Forms.Label()
        Me.LabelUnit = New System.Windows.Forms.Label()
        Me.LabelType = New System.Windows.Forms.Label()
        Me.LabelAddress = New System.Windows.Forms.Label()
        Me.LabelMaxValue = New System.Windows.Forms.Label()
        Me.LabelMinValue = New System.Windows.Forms.Label()
        Me.LabelDataRange = New System.Windows.Forms.Label()
        Me.LabelLegend = New System.Windows.Forms.Label()
        Me.ComboBoxParameter = New System.Windows.Forms.ComboBox()
        Me.LabelTitle = New System.Windows.Forms.Label()
        Me.ComboBoxEnabled = New System.Windows.Forms.ComboBox()
        Me.Panel.SuspendLayout()
        CType(Me.UpDownMaxValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UpDownMinValue, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelTraceTarget
        '
        Me.LabelTraceTarget.AutoEllipsis = True
        resources.ApplyResources(Me.LabelTraceTarget, "LabelTraceTarget")
        Me.LabelTraceTarget.Name = "LabelTraceTarget"
        '
        'Panel
        '
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel.Controls.Add(Me.UpDownMaxValue)
        Me.Panel.Controls.Add(Me.UpDownMinValue)
        Me.Panel.Controls.Add(Me.LabelTraceTarget)
        Me.Panel.Controls.Add(Me.ButtonColor)
        Me.Panel.Controls.Add(Me.PictureBoxColor)
        Me.Panel.Controls.Add(Me.TextBoxUnit)
        Me.Panel.Controls.Add(Me.TextBoxAddress)
        Me.Panel.Controls.Add(Me.TextBoxLegend)
        Me.Panel.Controls.Add(Me.ButtonDefault)
        Me.Panel.Controls.Add(Me.LabelColor)
        Me.Panel.Controls.Add(Me.ComboBoxType)
        Me.Panel.Controls.Add(Me.ComboBoxTraceTarget)
        Me.Panel.Controls.Add(Me.LabelParameter)
        Me.Panel.Controls.Add(Me.LabelTilde)
        Me.Panel.Controls.Add(Me.LabelUnit)
        Me.Panel.Controls.Add(Me.LabelType)
        Me.Panel.Controls.Add(Me.LabelAddress)
        Me.Panel.Controls.Add(Me.LabelMaxValue)
        Me.Panel.Controls.Add(Me.LabelMinValue)
        Me.Panel.Controls.Add(Me.LabelDataRange)
        Me.Panel.Controls.Add(Me.LabelLegend)
        Me.Panel.Controls.Add(Me.ComboBoxParameter)
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.Name = "Panel"
        '
        'UpDownMaxValue
        '
        Me.UpDownMaxValue.DecimalPlaces = 2
        resources.ApplyResources(Me.UpDownMaxValue, "UpDownMaxValue")
        Me.UpDownMaxValue.Name = "UpDownMaxValue"
        '
        'UpDownMinValue
        '
        Me.UpDownMinValue.DecimalPlaces = 2
        resources.ApplyResources(Me.UpDownMinValue, "UpDownMinValue")
        Me.UpDownMinValue.Name = "UpDownMinValue"
        '
        'ButtonColor
        '
        Me.ButtonColor.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonColor, "ButtonColor")
        Me.ButtonColor.Name = "ButtonColor"
        Me.ButtonColor.UseVisualStyleBackColor = True
        '
        'PictureBoxColor
        '
        Me.PictureBoxColor.BackColor = System.Drawing.Color.Red
        Me.PictureBoxColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.PictureBoxColor, "PictureBoxColor")
        Me.PictureBoxColor.Name = "PictureBoxColor"
        Me.PictureBoxColor.TabStop = False
        '
        'TextBoxUnit
        '
        resources.ApplyResources(Me.TextBoxUnit, "TextBoxUnit")
        Me.TextBoxUnit.Name = "TextBoxUnit"
        '
        'TextBoxAddress
        '
        resources.ApplyResources(Me.TextBoxAddress, "TextBoxAddress")
        Me.TextBoxAddress.Name = "TextBoxAddress"
        '
        'TextBoxLegend
        '
        resources.ApplyResources(Me.TextBoxLegend, "TextBoxLegend")
        Me.TextBoxLegend.Name = "TextBoxLegend"
        '
        'ButtonDefault
        '
        Me.ButtonDefault.AutoEllipsis = True
        resources.ApplyResources(Me.ButtonDefault, "ButtonDefault")
        Me.ButtonDefault.Name = "ButtonDefault"
        Me.ButtonDefault.UseVisualStyleBackColor = True
        '
        'LabelColor
        '
        Me.LabelColor.AutoEllipsis = True
        resources.ApplyResources(Me.LabelColor, "LabelColor")
        Me.LabelColor.Name = "LabelColor"
        '
        'ComboBoxType
        '
        Me.ComboBoxType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxType.FormattingEnabled = True
        Me.ComboBoxType.Items.AddRange(New Object() {resources.GetString("ComboBoxType.Items"), resources.GetString("ComboBoxType.Items1"), resources.GetString("ComboBoxType.Items2"), resources.GetString("ComboBoxType.Items3"), resources.GetString("ComboBoxType.Items4"), resources.GetString("ComboBoxType.Items5")})
        resources.ApplyResources(Me.ComboBoxType, "ComboBoxType")
        Me.ComboBoxType.Name = "ComboBoxType"
        '
        'ComboBoxTraceTarget
        '
        Me.ComboBoxTraceTarget.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxTraceTarget.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxTraceTarget, "ComboBoxTraceTarget")
        Me.ComboBoxTraceTarget.Name = "ComboBoxTraceTarget"
        '
        'LabelParameter
        '
        Me.LabelParameter.AutoEllipsis = True
        resources.ApplyResources(Me.LabelParameter, "LabelParameter")
        Me.LabelParameter.Name = "LabelParameter"
        '
        'LabelTilde
        '
        resources.ApplyResources(Me.LabelTilde, "LabelTilde")
        Me.LabelTilde.Name = "LabelTilde"
        '
        'LabelUnit
        '
        Me.LabelUnit.AutoEllipsis = True
        resources.ApplyResources(Me.LabelUnit, "LabelUnit")
        Me.LabelUnit.Name = "LabelUnit"
        '
        'LabelType
        '
        Me.LabelType.AutoEllipsis = True
        resources.ApplyResources(Me.LabelType, "LabelType")
        Me.LabelType.Name = "LabelType"
        '
        'LabelAddress
        '
        Me.LabelAddress.AutoEllipsis = True
        resources.ApplyResources(Me.LabelAddress, "LabelAddress")
        Me.LabelAddress.Name = "LabelAddress"
        '
        'LabelMaxValue
        '
        Me.LabelMaxValue.AutoEllipsis = True
        resources.ApplyResources(Me.LabelMaxValue, "LabelMaxValue")
        Me.LabelMaxValue.Name = "LabelMaxValue"
        '
        'LabelMinValue
        '
        Me.LabelMinValue.AutoEllipsis = True
        resources.ApplyResources(Me.LabelMinValue, "LabelMinValue")
        Me.LabelMinValue.Name = "LabelMinValue"
        '
        'LabelDataRange
        '
        Me.LabelDataRange.AutoEllipsis = True
        resources.ApplyResources(Me.LabelDataRange, "LabelDataRange")
        Me.LabelDataRange.Name = "LabelDataRange"
        '
        'LabelLegend
        '
        Me.LabelLegend.AutoEllipsis = True
        resources.ApplyResources(Me.LabelLegend, "LabelLegend")
        Me.LabelLegend.Name = "LabelLegend"
        '
        'ComboBoxParameter
        '
        Me.ComboBoxParameter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxParameter.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBoxParameter, "ComboBoxParameter")
        Me.ComboBoxParameter.Name = "ComboBoxParameter"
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
        'DataSettingControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ComboBoxEnabled)
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.LabelTitle)
        Me.Name = "DataSettingControl"
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        CType(Me.UpDownMaxValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UpDownMinValue, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelTraceTarget As System.Windows.Forms.Label
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents ButtonColor As System.Windows.Forms.Button
    Friend WithEvents PictureBoxColor As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxAddress As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxLegend As System.Windows.Forms.TextBox
    Friend WithEvents ButtonDefault As System.Windows.Forms.Button
    Friend WithEvents LabelColor As System.Windows.Forms.Label
    Friend WithEvents ComboBoxParameter As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxTraceTarget As System.Windows.Forms.ComboBox
    Friend WithEvents LabelParameter As System.Windows.Forms.Label
    Friend WithEvents LabelTilde As System.Windows.Forms.Label
    Friend WithEvents LabelUnit As System.Windows.Forms.Label
    Friend WithEvents LabelType As System.Windows.Forms.Label
    Friend WithEvents LabelAddress As System.Windows.Forms.Label
    Friend WithEvents LabelMaxValue As System.Windows.Forms.Label
    Friend WithEvents LabelMinValue As System.Windows.Forms.Label
    Friend WithEvents LabelDataRange As System.Windows.Forms.Label
    Friend WithEvents LabelLegend As System.Windows.Forms.Label
    Friend WithEvents LabelTitle As System.Windows.Forms.Label
    Friend WithEvents TextBoxUnit As System.Windows.Forms.TextBox
    Friend WithEvents ComboBoxType As System.Windows.Forms.ComboBox
    Friend WithEvents UpDownMaxValue As System.Windows.Forms.NumericUpDown
    Friend WithEvents UpDownMinValue As System.Windows.Forms.NumericUpDown
    Friend WithEvents ComboBoxEnabled As System.Windows.Forms.ComboBox

End Class
End Namespace
