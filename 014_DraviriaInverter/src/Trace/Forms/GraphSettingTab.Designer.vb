Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class GraphSettingTab
    Inherits BaseSettingTab

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub 'Dispose

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GraphSettingTab))
        Me.LabelColorSetting = New System.Windows.Forms.Label
        Me.LabelViewSetting = New System.Windows.Forms.Label
        Me.PanelColorSetting = New System.Windows.Forms.Panel
        Me.ButtonTriggerPoint = New System.Windows.Forms.Button
        Me.ButtonVCur2 = New System.Windows.Forms.Button
        Me.ButtonVCur1 = New System.Windows.Forms.Button
        Me.ButtonHCur2 = New System.Windows.Forms.Button
        Me.ButtonHCur1 = New System.Windows.Forms.Button
        Me.ButtonGraphBackColor = New System.Windows.Forms.Button
        Me.PictureBoxHCur1 = New System.Windows.Forms.PictureBox
        Me.PictureBoxTriggerPoint = New System.Windows.Forms.PictureBox
        Me.PictureBoxVCur2 = New System.Windows.Forms.PictureBox
        Me.PictureBoxVCur1 = New System.Windows.Forms.PictureBox
        Me.PictureBoxHCur2 = New System.Windows.Forms.PictureBox
        Me.PictureBoxGraphBackColor = New System.Windows.Forms.PictureBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.LabelGraphBackColor = New System.Windows.Forms.Label
        Me.PanelViewSetting = New System.Windows.Forms.Panel
        Me.CheckBoxMeasure = New System.Windows.Forms.CheckBox
        Me.CheckBoxGraphTitle = New System.Windows.Forms.CheckBox
        Me.PanelColorSetting.SuspendLayout()
        CType(Me.PictureBoxHCur1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxTriggerPoint, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxVCur2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxVCur1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxHCur2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxGraphBackColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelViewSetting.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelColorSetting
        '
        Me.LabelColorSetting.AccessibleDescription = Nothing
        Me.LabelColorSetting.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelColorSetting, "LabelColorSetting")
        Me.LabelColorSetting.AutoEllipsis = True
        Me.LabelColorSetting.Font = Nothing
        Me.LabelColorSetting.Name = "LabelColorSetting"
        '
        'LabelViewSetting
        '
        Me.LabelViewSetting.AccessibleDescription = Nothing
        Me.LabelViewSetting.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelViewSetting, "LabelViewSetting")
        Me.LabelViewSetting.AutoEllipsis = True
        Me.LabelViewSetting.Font = Nothing
        Me.LabelViewSetting.Name = "LabelViewSetting"
        '
        'PanelColorSetting
        '
        Me.PanelColorSetting.AccessibleDescription = Nothing
        Me.PanelColorSetting.AccessibleName = Nothing
        resources.ApplyResources(Me.PanelColorSetting, "PanelColorSetting")
        Me.PanelColorSetting.BackgroundImage = Nothing
        Me.PanelColorSetting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelColorSetting.Controls.Add(Me.ButtonTriggerPoint)
        Me.PanelColorSetting.Controls.Add(Me.ButtonVCur2)
        Me.PanelColorSetting.Controls.Add(Me.ButtonVCur1)
        Me.PanelColorSetting.Controls.Add(Me.ButtonHCur2)
        Me.PanelColorSetting.Controls.Add(Me.ButtonHCur1)
        Me.PanelColorSetting.Controls.Add(Me.ButtonGraphBackColor)
        Me.PanelColorSetting.Controls.Add(Me.PictureBoxHCur1)
        Me.PanelColorSetting.Controls.Add(Me.PictureBoxTriggerPoint)
        Me.PanelColorSetting.Controls.Add(Me.PictureBoxVCur2)
        Me.PanelColorSetting.Controls.Add(Me.PictureBoxVCur1)
        Me.PanelColorSetting.Controls.Add(Me.PictureBoxHCur2)
        Me.PanelColorSetting.Controls.Add(Me.PictureBoxGraphBackColor)
        Me.PanelColorSetting.Controls.Add(Me.Label5)
        Me.PanelColorSetting.Controls.Add(Me.Label1)
        Me.PanelColorSetting.Controls.Add(Me.Label4)
        Me.PanelColorSetting.Controls.Add(Me.Label3)
        Me.PanelColorSetting.Controls.Add(Me.Label2)
        Me.PanelColorSetting.Controls.Add(Me.LabelGraphBackColor)
        Me.PanelColorSetting.Font = Nothing
        Me.PanelColorSetting.Name = "PanelColorSetting"
        '
        'ButtonTriggerPoint
        '
        Me.ButtonTriggerPoint.AccessibleDescription = Nothing
        Me.ButtonTriggerPoint.AccessibleName = Nothing
        resources.ApplyResources(Me.ButtonTriggerPoint, "ButtonTriggerPoint")
        Me.ButtonTriggerPoint.AutoEllipsis = True
        Me.ButtonTriggerPoint.BackgroundImage = Nothing
        Me.ButtonTriggerPoint.Font = Nothing
        Me.ButtonTriggerPoint.Name = "ButtonTriggerPoint"
        Me.ButtonTriggerPoint.UseVisualStyleBackColor = True
        '
        'ButtonVCur2
        '
        Me.ButtonVCur2.AccessibleDescription = Nothing
        Me.ButtonVCur2.AccessibleName = Nothing
        resources.ApplyResources(Me.ButtonVCur2, "ButtonVCur2")
        Me.ButtonVCur2.AutoEllipsis = True
        Me.ButtonVCur2.BackgroundImage = Nothing
        Me.ButtonVCur2.Font = Nothing
        Me.ButtonVCur2.Name = "ButtonVCur2"
        Me.ButtonVCur2.UseVisualStyleBackColor = True
        '
        'ButtonVCur1
        '
        Me.ButtonVCur1.AccessibleDescription = Nothing
        Me.ButtonVCur1.AccessibleName = Nothing
        resources.ApplyResources(Me.ButtonVCur1, "ButtonVCur1")
        Me.ButtonVCur1.AutoEllipsis = True
        Me.ButtonVCur1.BackgroundImage = Nothing
        Me.ButtonVCur1.Font = Nothing
        Me.ButtonVCur1.Name = "ButtonVCur1"
        Me.ButtonVCur1.UseVisualStyleBackColor = True
        '
        'ButtonHCur2
        '
        Me.ButtonHCur2.AccessibleDescription = Nothing
        Me.ButtonHCur2.AccessibleName = Nothing
        resources.ApplyResources(Me.ButtonHCur2, "ButtonHCur2")
        Me.ButtonHCur2.AutoEllipsis = True
        Me.ButtonHCur2.BackgroundImage = Nothing
        Me.ButtonHCur2.Font = Nothing
        Me.ButtonHCur2.Name = "ButtonHCur2"
        Me.ButtonHCur2.UseVisualStyleBackColor = True
        '
        'ButtonHCur1
        '
        Me.ButtonHCur1.AccessibleDescription = Nothing
        Me.ButtonHCur1.AccessibleName = Nothing
        resources.ApplyResources(Me.ButtonHCur1, "ButtonHCur1")
        Me.ButtonHCur1.AutoEllipsis = True
        Me.ButtonHCur1.BackgroundImage = Nothing
        Me.ButtonHCur1.Font = Nothing
        Me.ButtonHCur1.Name = "ButtonHCur1"
        Me.ButtonHCur1.UseVisualStyleBackColor = True
        '
        'ButtonGraphBackColor
        '
        Me.ButtonGraphBackColor.AccessibleDescription = Nothing
        Me.ButtonGraphBackColor.AccessibleName = Nothing
        resources.ApplyResources(Me.ButtonGraphBackColor, "ButtonGraphBackColor")
        Me.ButtonGraphBackColor.AutoEllipsis = True
        Me.ButtonGraphBackColor.BackgroundImage = Nothing
        Me.ButtonGraphBackColor.Font = Nothing
        Me.ButtonGraphBackColor.Name = "ButtonGraphBackColor"
        Me.ButtonGraphBackColor.UseVisualStyleBackColor = True
        '
        'PictureBoxHCur1
        '
        Me.PictureBoxHCur1.AccessibleDescription = Nothing
        Me.PictureBoxHCur1.AccessibleName = Nothing
        resources.ApplyResources(Me.PictureBoxHCur1, "PictureBoxHCur1")
        Me.PictureBoxHCur1.BackColor = System.Drawing.Color.Black
        Me.PictureBoxHCur1.BackgroundImage = Nothing
        Me.PictureBoxHCur1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxHCur1.Font = Nothing
        Me.PictureBoxHCur1.ImageLocation = Nothing
        Me.PictureBoxHCur1.Name = "PictureBoxHCur1"
        Me.PictureBoxHCur1.TabStop = False
        '
        'PictureBoxTriggerPoint
        '
        Me.PictureBoxTriggerPoint.AccessibleDescription = Nothing
        Me.PictureBoxTriggerPoint.AccessibleName = Nothing
        resources.ApplyResources(Me.PictureBoxTriggerPoint, "PictureBoxTriggerPoint")
        Me.PictureBoxTriggerPoint.BackColor = System.Drawing.Color.Black
        Me.PictureBoxTriggerPoint.BackgroundImage = Nothing
        Me.PictureBoxTriggerPoint.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxTriggerPoint.Font = Nothing
        Me.PictureBoxTriggerPoint.ImageLocation = Nothing
        Me.PictureBoxTriggerPoint.Name = "PictureBoxTriggerPoint"
        Me.PictureBoxTriggerPoint.TabStop = False
        '
        'PictureBoxVCur2
        '
        Me.PictureBoxVCur2.AccessibleDescription = Nothing
        Me.PictureBoxVCur2.AccessibleName = Nothing
        resources.ApplyResources(Me.PictureBoxVCur2, "PictureBoxVCur2")
        Me.PictureBoxVCur2.BackColor = System.Drawing.Color.Black
        Me.PictureBoxVCur2.BackgroundImage = Nothing
        Me.PictureBoxVCur2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxVCur2.Font = Nothing
        Me.PictureBoxVCur2.ImageLocation = Nothing
        Me.PictureBoxVCur2.Name = "PictureBoxVCur2"
        Me.PictureBoxVCur2.TabStop = False
        '
        'PictureBoxVCur1
        '
        Me.PictureBoxVCur1.AccessibleDescription = Nothing
        Me.PictureBoxVCur1.AccessibleName = Nothing
        resources.ApplyResources(Me.PictureBoxVCur1, "PictureBoxVCur1")
        Me.PictureBoxVCur1.BackColor = System.Drawing.Color.Black
        Me.PictureBoxVCur1.BackgroundImage = Nothing
        Me.PictureBoxVCur1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxVCur1.Font = Nothing
        Me.PictureBoxVCur1.ImageLocation = Nothing
        Me.PictureBoxVCur1.Name = "PictureBoxVCur1"
        Me.PictureBoxVCur1.TabStop = False
        '
        'PictureBoxHCur2
        '
        Me.PictureBoxHCur2.AccessibleDescription = Nothing
        Me.PictureBoxHCur2.AccessibleName = Nothing
        resources.ApplyResources(Me.PictureBoxHCur2, "PictureBoxHCur2")
        Me.PictureBoxHCur2.BackColor = System.Drawing.Color.Black
        Me.PictureBoxHCur2.BackgroundImage = Nothing
        Me.PictureBoxHCur2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxHCur2.Font = Nothing
        Me.PictureBoxHCur2.ImageLocation = Nothing
        Me.PictureBoxHCur2.Name = "PictureBoxHCur2"
        Me.PictureBoxHCur2.TabStop = False
        '
        'PictureBoxGraphBackColor
        '
        Me.PictureBoxGraphBackColor.AccessibleDescription = Nothing
        Me.PictureBoxGraphBackColor.AccessibleName = Nothing
        resources.ApplyResources(Me.PictureBoxGraphBackColor, "PictureBoxGraphBackColor")
        Me.PictureBoxGraphBackColor.BackColor = System.Drawing.Color.White
        Me.PictureBoxGraphBackColor.BackgroundImage = Nothing
        Me.PictureBoxGraphBackColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxGraphBackColor.Font = Nothing
        Me.PictureBoxGraphBackColor.ImageLocation = Nothing
        Me.PictureBoxGraphBackColor.Name = "PictureBoxGraphBackColor"
        Me.PictureBoxGraphBackColor.TabStop = False
        '
        'Label5
        '
        Me.Label5.AccessibleDescription = Nothing
        Me.Label5.AccessibleName = Nothing
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.AutoEllipsis = True
        Me.Label5.Font = Nothing
        Me.Label5.Name = "Label5"
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.AutoEllipsis = True
        Me.Label1.Font = Nothing
        Me.Label1.Name = "Label1"
        '
        'Label4
        '
        Me.Label4.AccessibleDescription = Nothing
        Me.Label4.AccessibleName = Nothing
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.AutoEllipsis = True
        Me.Label4.Font = Nothing
        Me.Label4.Name = "Label4"
        '
        'Label3
        '
        Me.Label3.AccessibleDescription = Nothing
        Me.Label3.AccessibleName = Nothing
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.AutoEllipsis = True
        Me.Label3.Font = Nothing
        Me.Label3.Name = "Label3"
        '
        'Label2
        '
        Me.Label2.AccessibleDescription = Nothing
        Me.Label2.AccessibleName = Nothing
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.AutoEllipsis = True
        Me.Label2.Font = Nothing
        Me.Label2.Name = "Label2"
        '
        'LabelGraphBackColor
        '
        Me.LabelGraphBackColor.AccessibleDescription = Nothing
        Me.LabelGraphBackColor.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelGraphBackColor, "LabelGraphBackColor")
        Me.LabelGraphBackColor.AutoEllipsis = True
        Me.LabelGraphBackColor.Font = Nothing
        Me.LabelGraphBackColor.Name = "LabelGraphBackColor"
        '
        'PanelViewSetting
        '
        Me.PanelViewSetting.AccessibleDescription = Nothing
        Me.PanelViewSetting.AccessibleName = Nothing
        resources.ApplyResources(Me.PanelViewSetting, "PanelViewSetting")
        Me.PanelViewSetting.BackgroundImage = Nothing
        Me.PanelViewSetting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelViewSetting.Controls.Add(Me.CheckBoxMeasure)
        Me.PanelViewSetting.Controls.Add(Me.CheckBoxGraphTitle)
        Me.PanelViewSetting.Font = Nothing
        Me.PanelViewSetting.Name = "PanelViewSetting"
        '
        'CheckBoxMeasure
        '
        Me.CheckBoxMeasure.AccessibleDescription = Nothing
        Me.CheckBoxMeasure.AccessibleName = Nothing
        resources.ApplyResources(Me.CheckBoxMeasure, "CheckBoxMeasure")
        Me.CheckBoxMeasure.AutoEllipsis = True
        Me.CheckBoxMeasure.BackgroundImage = Nothing
        Me.CheckBoxMeasure.Font = Nothing
        Me.CheckBoxMeasure.Name = "CheckBoxMeasure"
        Me.CheckBoxMeasure.UseVisualStyleBackColor = True
        '
        'CheckBoxGraphTitle
        '
        Me.CheckBoxGraphTitle.AccessibleDescription = Nothing
        Me.CheckBoxGraphTitle.AccessibleName = Nothing
        resources.ApplyResources(Me.CheckBoxGraphTitle, "CheckBoxGraphTitle")
        Me.CheckBoxGraphTitle.AutoEllipsis = True
        Me.CheckBoxGraphTitle.BackgroundImage = Nothing
        Me.CheckBoxGraphTitle.Font = Nothing
        Me.CheckBoxGraphTitle.Name = "CheckBoxGraphTitle"
        Me.CheckBoxGraphTitle.UseVisualStyleBackColor = True
        '
        'GraphSettingTab
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.LabelColorSetting)
        Me.Controls.Add(Me.LabelViewSetting)
        Me.Controls.Add(Me.PanelColorSetting)
        Me.Controls.Add(Me.PanelViewSetting)
        Me.Font = Nothing
        Me.Name = "GraphSettingTab"
        Me.PanelColorSetting.ResumeLayout(False)
        CType(Me.PictureBoxHCur1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxTriggerPoint, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxVCur2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxVCur1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxHCur2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxGraphBackColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelViewSetting.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelColorSetting As System.Windows.Forms.Label
    Friend WithEvents LabelViewSetting As System.Windows.Forms.Label
    Friend WithEvents PanelColorSetting As System.Windows.Forms.Panel
    Friend WithEvents ButtonTriggerPoint As System.Windows.Forms.Button
    Friend WithEvents ButtonVCur2 As System.Windows.Forms.Button
    Friend WithEvents ButtonVCur1 As System.Windows.Forms.Button
    Friend WithEvents ButtonHCur2 As System.Windows.Forms.Button
    Friend WithEvents ButtonHCur1 As System.Windows.Forms.Button
    Friend WithEvents ButtonGraphBackColor As System.Windows.Forms.Button
    Friend WithEvents PictureBoxHCur1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxTriggerPoint As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxVCur2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxVCur1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxHCur2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxGraphBackColor As System.Windows.Forms.PictureBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelGraphBackColor As System.Windows.Forms.Label
    Friend WithEvents PanelViewSetting As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxMeasure As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxGraphTitle As System.Windows.Forms.CheckBox

End Class
End Namespace
