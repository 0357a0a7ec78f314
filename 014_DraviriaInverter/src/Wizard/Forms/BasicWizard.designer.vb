Namespace Wizard.Forms
Partial Class BasicWizard
    Inherits Draviria.Inverter.Wizard.Forms.BaseWizard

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
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BasicWizard))
        Me.stepItem1 = New Draviria.Inverter.Wizard.Forms.StepItem
        Me.stepItem2 = New Draviria.Inverter.Wizard.Forms.StepItem
        Me.stepItem3 = New Draviria.Inverter.Wizard.Forms.StepItem
        Me.stepItem4 = New Draviria.Inverter.Wizard.Forms.StepItem
        Me.stepItem5 = New Draviria.Inverter.Wizard.Forms.StepItem
        Me.ArrowRight1 = New Draviria.Inverter.ArrowRight
        Me.ArrowRight2 = New Draviria.Inverter.ArrowRight
        Me.ArrowRight3 = New Draviria.Inverter.ArrowRight
        Me.ArrowRight4 = New Draviria.Inverter.ArrowRight
        Me.SuspendLayout()
        '
        'stepItem1
        '
        Me.stepItem1.AccessibleDescription = Nothing
        Me.stepItem1.AccessibleName = Nothing
        resources.ApplyResources(Me.stepItem1, "stepItem1")
        Me.stepItem1.BackgroundImage = Nothing
        Me.stepItem1.Font = Nothing
        Me.stepItem1.IsActive = False
        Me.stepItem1.Name = "stepItem1"
        Me.stepItem1.TabStop = False
        '
        'stepItem2
        '
        Me.stepItem2.AccessibleDescription = Nothing
        Me.stepItem2.AccessibleName = Nothing
        resources.ApplyResources(Me.stepItem2, "stepItem2")
        Me.stepItem2.BackgroundImage = Nothing
        Me.stepItem2.Font = Nothing
        Me.stepItem2.IsActive = False
        Me.stepItem2.Name = "stepItem2"
        Me.stepItem2.TabStop = False
        '
        'stepItem3
        '
        Me.stepItem3.AccessibleDescription = Nothing
        Me.stepItem3.AccessibleName = Nothing
        resources.ApplyResources(Me.stepItem3, "stepItem3")
        Me.stepItem3.BackgroundImage = Nothing
        Me.stepItem3.Font = Nothing
        Me.stepItem3.IsActive = False
        Me.stepItem3.Name = "stepItem3"
        Me.stepItem3.TabStop = False
        '
        'stepItem4
        '
        Me.stepItem4.AccessibleDescription = Nothing
        Me.stepItem4.AccessibleName = Nothing
        resources.ApplyResources(Me.stepItem4, "stepItem4")
        Me.stepItem4.BackgroundImage = Nothing
        Me.stepItem4.Font = Nothing
        Me.stepItem4.IsActive = False
        Me.stepItem4.Name = "stepItem4"
        Me.stepItem4.TabStop = False
        '
        'stepItem5
        '
        Me.stepItem5.AccessibleDescription = Nothing
        Me.stepItem5.AccessibleName = Nothing
        resources.ApplyResources(Me.stepItem5, "stepItem5")
        Me.stepItem5.BackgroundImage = Nothing
        Me.stepItem5.Font = Nothing
        Me.stepItem5.IsActive = False
        Me.stepItem5.Name = "stepItem5"
        Me.stepItem5.TabStop = False
        '
        'ArrowRight1
        '
        Me.ArrowRight1.AccessibleDescription = Nothing
        Me.ArrowRight1.AccessibleName = Nothing
        resources.ApplyResources(Me.ArrowRight1, "ArrowRight1")
        Me.ArrowRight1.BackColor = System.Drawing.Color.Transparent
        Me.ArrowRight1.BackgroundImage = Nothing
        Me.ArrowRight1.Font = Nothing
        Me.ArrowRight1.Name = "ArrowRight1"
        Me.ArrowRight1.TabStop = False
        '
        'ArrowRight2
        '
        Me.ArrowRight2.AccessibleDescription = Nothing
        Me.ArrowRight2.AccessibleName = Nothing
        resources.ApplyResources(Me.ArrowRight2, "ArrowRight2")
        Me.ArrowRight2.BackColor = System.Drawing.Color.Transparent
        Me.ArrowRight2.BackgroundImage = Nothing
        Me.ArrowRight2.Font = Nothing
        Me.ArrowRight2.Name = "ArrowRight2"
        Me.ArrowRight2.TabStop = False
        '
        'ArrowRight3
        '
        Me.ArrowRight3.AccessibleDescription = Nothing
        Me.ArrowRight3.AccessibleName = Nothing
        resources.ApplyResources(Me.ArrowRight3, "ArrowRight3")
        Me.ArrowRight3.BackColor = System.Drawing.Color.Transparent
        Me.ArrowRight3.BackgroundImage = Nothing
        Me.ArrowRight3.Font = Nothing
        Me.ArrowRight3.Name = "ArrowRight3"
        Me.ArrowRight3.TabStop = False
        '
        'ArrowRight4
        '
        Me.ArrowRight4.AccessibleDescription = Nothing
        Me.ArrowRight4.AccessibleName = Nothing
        resources.ApplyResources(Me.ArrowRight4, "ArrowRight4")
        Me.ArrowRight4.BackColor = System.Drawing.Color.Transparent
        Me.ArrowRight4.BackgroundImage = Nothing
        Me.ArrowRight4.Font = Nothing
        Me.ArrowRight4.Name = "ArrowRight4"
        Me.ArrowRight4.TabStop = False
        '
        'spcWizard.Panel1
        '
        Me.spcWizard.Panel1.Controls.Add(Me.ArrowRight4)
        Me.spcWizard.Panel1.Controls.Add(Me.ArrowRight3)
        Me.spcWizard.Panel1.Controls.Add(Me.ArrowRight2)
        Me.spcWizard.Panel1.Controls.Add(Me.ArrowRight1)
        Me.spcWizard.Panel1.Controls.Add(Me.stepItem5)
        Me.spcWizard.Panel1.Controls.Add(Me.stepItem4)
        Me.spcWizard.Panel1.Controls.Add(Me.stepItem3)
        Me.spcWizard.Panel1.Controls.Add(Me.stepItem2)
        Me.spcWizard.Panel1.Controls.Add(Me.stepItem1)
        '
        'BasicWizard
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.Font = Nothing
        Me.Icon = Nothing
        Me.Name = "BasicWizard"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents stepItem5 As Draviria.Inverter.Wizard.Forms.StepItem
    Friend WithEvents stepItem4 As Draviria.Inverter.Wizard.Forms.StepItem
    Friend WithEvents stepItem3 As Draviria.Inverter.Wizard.Forms.StepItem
    Friend WithEvents stepItem2 As Draviria.Inverter.Wizard.Forms.StepItem
    Friend WithEvents stepItem1 As Draviria.Inverter.Wizard.Forms.StepItem
    Friend WithEvents ArrowRight3 As Draviria.Inverter.ArrowRight
    Friend WithEvents ArrowRight2 As Draviria.Inverter.ArrowRight
    Friend WithEvents ArrowRight1 As Draviria.Inverter.ArrowRight
    Friend WithEvents ArrowRight4 As Draviria.Inverter.ArrowRight

End Class

End Namespace
