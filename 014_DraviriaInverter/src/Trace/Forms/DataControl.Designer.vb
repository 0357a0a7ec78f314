Namespace Trace.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Class DataControl
    Inherits System.Windows.Forms.UserControl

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
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataControl))
        Me.CheckBoxEnable = New System.Windows.Forms.CheckBox
        Me.LabelMaxY = New System.Windows.Forms.Label
        Me.LabelMinY = New System.Windows.Forms.Label
        Me.LabelY1 = New System.Windows.Forms.Label
        Me.LabelY2 = New System.Windows.Forms.Label
        Me.LabelMaxValue = New System.Windows.Forms.Label
        Me.LabelMinValue = New System.Windows.Forms.Label
        Me.LabelAverageValue = New System.Windows.Forms.Label
        Me.LabelEffectiveValue = New System.Windows.Forms.Label
        Me.LabelDataMaxY = New System.Windows.Forms.Label
        Me.LabelDataMinY = New System.Windows.Forms.Label
        Me.LabelDataY1 = New System.Windows.Forms.Label
        Me.LabelDataY2 = New System.Windows.Forms.Label
        Me.LabelDataMaxValue = New System.Windows.Forms.Label
        Me.LabelDataMinValue = New System.Windows.Forms.Label
        Me.LabelDataAverageValue = New System.Windows.Forms.Label
        Me.LabelDataEffectiveValue = New System.Windows.Forms.Label
        Me.LabelName = New System.Windows.Forms.Label
        Me.PictureBoxColor = New System.Windows.Forms.PictureBox
        Me.Panel = New System.Windows.Forms.Panel
        Me.LabelDataYDiff = New System.Windows.Forms.Label
        Me.LabelYDiff = New System.Windows.Forms.Label
        CType(Me.PictureBoxColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CheckBoxEnable
        '
        Me.CheckBoxEnable.AccessibleDescription = Nothing
        Me.CheckBoxEnable.AccessibleName = Nothing
        resources.ApplyResources(Me.CheckBoxEnable, "CheckBoxEnable")
        Me.CheckBoxEnable.AutoEllipsis = True
        Me.CheckBoxEnable.BackgroundImage = Nothing
        Me.CheckBoxEnable.Checked = True
        Me.CheckBoxEnable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxEnable.Font = Nothing
        Me.CheckBoxEnable.Name = "CheckBoxEnable"
        Me.CheckBoxEnable.UseVisualStyleBackColor = True
        '
        'LabelMaxY
        '
        Me.LabelMaxY.AccessibleDescription = Nothing
        Me.LabelMaxY.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelMaxY, "LabelMaxY")
        Me.LabelMaxY.Font = Nothing
        Me.LabelMaxY.Name = "LabelMaxY"
        '
        'LabelMinY
        '
        Me.LabelMinY.AccessibleDescription = Nothing
        Me.LabelMinY.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelMinY, "LabelMinY")
        Me.LabelMinY.Font = Nothing
        Me.LabelMinY.Name = "LabelMinY"
        '
        'LabelY1
        '
        Me.LabelY1.AccessibleDescription = Nothing
        Me.LabelY1.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelY1, "LabelY1")
        Me.LabelY1.Font = Nothing
        Me.LabelY1.Name = "LabelY1"
        '
        'LabelY2
        '
        Me.LabelY2.AccessibleDescription = Nothing
        Me.LabelY2.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelY2, "LabelY2")
        Me.LabelY2.Font = Nothing
        Me.LabelY2.Name = "LabelY2"
        '
        'LabelMaxValue
        '
        Me.LabelMaxValue.AccessibleDescription = Nothing
        Me.LabelMaxValue.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelMaxValue, "LabelMaxValue")
        Me.LabelMaxValue.AutoEllipsis = True
        Me.LabelMaxValue.Font = Nothing
        Me.LabelMaxValue.Name = "LabelMaxValue"
        '
        'LabelMinValue
        '
        Me.LabelMinValue.AccessibleDescription = Nothing
        Me.LabelMinValue.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelMinValue, "LabelMinValue")
        Me.LabelMinValue.AutoEllipsis = True
        Me.LabelMinValue.Font = Nothing
        Me.LabelMinValue.Name = "LabelMinValue"
        '
        'LabelAverageValue
        '
        Me.LabelAverageValue.AccessibleDescription = Nothing
        Me.LabelAverageValue.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelAverageValue, "LabelAverageValue")
        Me.LabelAverageValue.AutoEllipsis = True
        Me.LabelAverageValue.Font = Nothing
        Me.LabelAverageValue.Name = "LabelAverageValue"
        '
        'LabelEffectiveValue
        '
        Me.LabelEffectiveValue.AccessibleDescription = Nothing
        Me.LabelEffectiveValue.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelEffectiveValue, "LabelEffectiveValue")
        Me.LabelEffectiveValue.AutoEllipsis = True
        Me.LabelEffectiveValue.Font = Nothing
        Me.LabelEffectiveValue.Name = "LabelEffectiveValue"
        '
        'LabelDataMaxY
        '
        Me.LabelDataMaxY.AccessibleDescription = Nothing
        Me.LabelDataMaxY.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelDataMaxY, "LabelDataMaxY")
        Me.LabelDataMaxY.AutoEllipsis = True
        Me.LabelDataMaxY.Font = Nothing
        Me.LabelDataMaxY.Name = "LabelDataMaxY"
        '
        'LabelDataMinY
        '
        Me.LabelDataMinY.AccessibleDescription = Nothing
        Me.LabelDataMinY.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelDataMinY, "LabelDataMinY")
        Me.LabelDataMinY.AutoEllipsis = True
        Me.LabelDataMinY.Font = Nothing
        Me.LabelDataMinY.Name = "LabelDataMinY"
        '
        'LabelDataY1
        '
        Me.LabelDataY1.AccessibleDescription = Nothing
        Me.LabelDataY1.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelDataY1, "LabelDataY1")
        Me.LabelDataY1.AutoEllipsis = True
        Me.LabelDataY1.Font = Nothing
        Me.LabelDataY1.Name = "LabelDataY1"
        '
        'LabelDataY2
        '
        Me.LabelDataY2.AccessibleDescription = Nothing
        Me.LabelDataY2.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelDataY2, "LabelDataY2")
        Me.LabelDataY2.AutoEllipsis = True
        Me.LabelDataY2.Font = Nothing
        Me.LabelDataY2.Name = "LabelDataY2"
        '
        'LabelDataMaxValue
        '
        Me.LabelDataMaxValue.AccessibleDescription = Nothing
        Me.LabelDataMaxValue.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelDataMaxValue, "LabelDataMaxValue")
        Me.LabelDataMaxValue.AutoEllipsis = True
        Me.LabelDataMaxValue.Font = Nothing
        Me.LabelDataMaxValue.Name = "LabelDataMaxValue"
        '
        'LabelDataMinValue
        '
        Me.LabelDataMinValue.AccessibleDescription = Nothing
        Me.LabelDataMinValue.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelDataMinValue, "LabelDataMinValue")
        Me.LabelDataMinValue.AutoEllipsis = True
        Me.LabelDataMinValue.Font = Nothing
        Me.LabelDataMinValue.Name = "LabelDataMinValue"
        '
        'LabelDataAverageValue
        '
        Me.LabelDataAverageValue.AccessibleDescription = Nothing
        Me.LabelDataAverageValue.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelDataAverageValue, "LabelDataAverageValue")
        Me.LabelDataAverageValue.AutoEllipsis = True
        Me.LabelDataAverageValue.Font = Nothing
        Me.LabelDataAverageValue.Name = "LabelDataAverageValue"
        '
        'LabelDataEffectiveValue
        '
        Me.LabelDataEffectiveValue.AccessibleDescription = Nothing
        Me.LabelDataEffectiveValue.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelDataEffectiveValue, "LabelDataEffectiveValue")
        Me.LabelDataEffectiveValue.AutoEllipsis = True
        Me.LabelDataEffectiveValue.Font = Nothing
        Me.LabelDataEffectiveValue.Name = "LabelDataEffectiveValue"
        '
        'LabelName
        '
        Me.LabelName.AccessibleDescription = Nothing
        Me.LabelName.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelName, "LabelName")
        Me.LabelName.AutoEllipsis = True
        Me.LabelName.Font = Nothing
        Me.LabelName.Name = "LabelName"
        '
        'PictureBoxColor
        '
        Me.PictureBoxColor.AccessibleDescription = Nothing
        Me.PictureBoxColor.AccessibleName = Nothing
        resources.ApplyResources(Me.PictureBoxColor, "PictureBoxColor")
        Me.PictureBoxColor.BackColor = System.Drawing.Color.Red
        Me.PictureBoxColor.BackgroundImage = Nothing
        Me.PictureBoxColor.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBoxColor.Font = Nothing
        Me.PictureBoxColor.ImageLocation = Nothing
        Me.PictureBoxColor.Name = "PictureBoxColor"
        Me.PictureBoxColor.TabStop = False
        '
        'Panel
        '
        Me.Panel.AccessibleDescription = Nothing
        Me.Panel.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel, "Panel")
        Me.Panel.BackgroundImage = Nothing
        Me.Panel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel.Controls.Add(Me.LabelDataYDiff)
        Me.Panel.Controls.Add(Me.LabelYDiff)
        Me.Panel.Controls.Add(Me.PictureBoxColor)
        Me.Panel.Controls.Add(Me.LabelMaxY)
        Me.Panel.Controls.Add(Me.LabelDataEffectiveValue)
        Me.Panel.Controls.Add(Me.LabelDataMaxY)
        Me.Panel.Controls.Add(Me.LabelName)
        Me.Panel.Controls.Add(Me.LabelMinY)
        Me.Panel.Controls.Add(Me.LabelEffectiveValue)
        Me.Panel.Controls.Add(Me.LabelDataMinY)
        Me.Panel.Controls.Add(Me.LabelDataAverageValue)
        Me.Panel.Controls.Add(Me.LabelY1)
        Me.Panel.Controls.Add(Me.LabelAverageValue)
        Me.Panel.Controls.Add(Me.LabelDataY1)
        Me.Panel.Controls.Add(Me.LabelDataMinValue)
        Me.Panel.Controls.Add(Me.LabelY2)
        Me.Panel.Controls.Add(Me.LabelMinValue)
        Me.Panel.Controls.Add(Me.LabelDataY2)
        Me.Panel.Controls.Add(Me.LabelDataMaxValue)
        Me.Panel.Controls.Add(Me.LabelMaxValue)
        Me.Panel.Font = Nothing
        Me.Panel.Name = "Panel"
        '
        'LabelDataYDiff
        '
        Me.LabelDataYDiff.AccessibleDescription = Nothing
        Me.LabelDataYDiff.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelDataYDiff, "LabelDataYDiff")
        Me.LabelDataYDiff.AutoEllipsis = True
        Me.LabelDataYDiff.Font = Nothing
        Me.LabelDataYDiff.Name = "LabelDataYDiff"
        '
        'LabelYDiff
        '
        Me.LabelYDiff.AccessibleDescription = Nothing
        Me.LabelYDiff.AccessibleName = Nothing
        resources.ApplyResources(Me.LabelYDiff, "LabelYDiff")
        Me.LabelYDiff.Font = Nothing
        Me.LabelYDiff.Name = "LabelYDiff"
        '
        'DataControl
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.Panel)
        Me.Controls.Add(Me.CheckBoxEnable)
        Me.Font = Nothing
        Me.Name = "DataControl"
        CType(Me.PictureBoxColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel.ResumeLayout(False)
        Me.Panel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CheckBoxEnable As System.Windows.Forms.CheckBox
    Friend WithEvents LabelMaxY As System.Windows.Forms.Label
    Friend WithEvents LabelMinY As System.Windows.Forms.Label
    Friend WithEvents LabelY1 As System.Windows.Forms.Label
    Friend WithEvents LabelY2 As System.Windows.Forms.Label
    Friend WithEvents LabelMaxValue As System.Windows.Forms.Label
    Friend WithEvents LabelMinValue As System.Windows.Forms.Label
    Friend WithEvents LabelAverageValue As System.Windows.Forms.Label
    Friend WithEvents LabelEffectiveValue As System.Windows.Forms.Label
    Friend WithEvents LabelDataMaxY As System.Windows.Forms.Label
    Friend WithEvents LabelDataMinY As System.Windows.Forms.Label
    Friend WithEvents LabelDataY1 As System.Windows.Forms.Label
    Friend WithEvents LabelDataY2 As System.Windows.Forms.Label
    Friend WithEvents LabelDataMaxValue As System.Windows.Forms.Label
    Friend WithEvents LabelDataMinValue As System.Windows.Forms.Label
    Friend WithEvents LabelDataAverageValue As System.Windows.Forms.Label
    Friend WithEvents LabelDataEffectiveValue As System.Windows.Forms.Label
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents PictureBoxColor As System.Windows.Forms.PictureBox
    Friend WithEvents Panel As System.Windows.Forms.Panel
    Friend WithEvents LabelYDiff As System.Windows.Forms.Label
    Friend WithEvents LabelDataYDiff As System.Windows.Forms.Label

End Class
End Namespace
