Namespace Wizard.Forms.PID
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PidWizard
    Inherits BaseWizard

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
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PidWizard))
		Me.stepItem1 = New Draviria.Inverter.Wizard.Forms.StepItem
		Me.stepItem2 = New Draviria.Inverter.Wizard.Forms.StepItem
		Me.stepItem3 = New Draviria.Inverter.Wizard.Forms.StepItem
		Me.stepItem4 = New Draviria.Inverter.Wizard.Forms.StepItem
		Me.ctlRight1 = New Draviria.Inverter.ArrowRight
		Me.ctlRight2 = New Draviria.Inverter.ArrowRight
		Me.ctlRight3 = New Draviria.Inverter.ArrowRight
		Me.spcWizard.Panel1.SuspendLayout()
		Me.spcWizard.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnCancel
		'
		Me.btnCancel.AccessibleDescription = Nothing
		Me.btnCancel.AccessibleName = Nothing
		resources.ApplyResources(Me.btnCancel, "btnCancel")
		Me.btnCancel.BackgroundImage = Nothing
		Me.btnCancel.Font = Nothing
		'
		'btnNext
		'
		Me.btnNext.AccessibleDescription = Nothing
		Me.btnNext.AccessibleName = Nothing
		resources.ApplyResources(Me.btnNext, "btnNext")
		Me.btnNext.BackgroundImage = Nothing
		Me.btnNext.Font = Nothing
		'
		'btnBack
		'
		Me.btnBack.AccessibleDescription = Nothing
		Me.btnBack.AccessibleName = Nothing
		resources.ApplyResources(Me.btnBack, "btnBack")
		Me.btnBack.BackgroundImage = Nothing
		Me.btnBack.Font = Nothing
		'
		'btnComplete
		'
		Me.btnComplete.AccessibleDescription = Nothing
		Me.btnComplete.AccessibleName = Nothing
		resources.ApplyResources(Me.btnComplete, "btnComplete")
		Me.btnComplete.BackgroundImage = Nothing
		Me.btnComplete.Font = Nothing
		'
		'spcWizard
		'
		Me.spcWizard.AccessibleDescription = Nothing
		Me.spcWizard.AccessibleName = Nothing
		resources.ApplyResources(Me.spcWizard, "spcWizard")
		Me.spcWizard.BackgroundImage = Nothing
		Me.spcWizard.Font = Nothing
		'
		'spcWizard.Panel1
		'
		Me.spcWizard.Panel1.AccessibleDescription = Nothing
		Me.spcWizard.Panel1.AccessibleName = Nothing
		resources.ApplyResources(Me.spcWizard.Panel1, "spcWizard.Panel1")
		Me.spcWizard.Panel1.BackgroundImage = Nothing
		Me.spcWizard.Panel1.Controls.Add(Me.ctlRight3)
		Me.spcWizard.Panel1.Controls.Add(Me.ctlRight2)
		Me.spcWizard.Panel1.Controls.Add(Me.ctlRight1)
		Me.spcWizard.Panel1.Controls.Add(Me.stepItem4)
		Me.spcWizard.Panel1.Controls.Add(Me.stepItem3)
		Me.spcWizard.Panel1.Controls.Add(Me.stepItem2)
		Me.spcWizard.Panel1.Controls.Add(Me.stepItem1)
		Me.spcWizard.Panel1.Font = Nothing
		'
		'spcWizard.Panel2
		'
		Me.spcWizard.Panel2.AccessibleDescription = Nothing
		Me.spcWizard.Panel2.AccessibleName = Nothing
		resources.ApplyResources(Me.spcWizard.Panel2, "spcWizard.Panel2")
		Me.spcWizard.Panel2.BackgroundImage = Nothing
		Me.spcWizard.Panel2.Font = Nothing
		Me.spcWizard.TabStop = False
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
		'ctlRight1
		'
		Me.ctlRight1.AccessibleDescription = Nothing
		Me.ctlRight1.AccessibleName = Nothing
		resources.ApplyResources(Me.ctlRight1, "ctlRight1")
		Me.ctlRight1.BackColor = System.Drawing.Color.Transparent
		Me.ctlRight1.BackgroundImage = Nothing
		Me.ctlRight1.Font = Nothing
		Me.ctlRight1.Name = "ctlRight1"
		Me.ctlRight1.TabStop = False
		'
		'ctlRight2
		'
		Me.ctlRight2.AccessibleDescription = Nothing
		Me.ctlRight2.AccessibleName = Nothing
		resources.ApplyResources(Me.ctlRight2, "ctlRight2")
		Me.ctlRight2.BackColor = System.Drawing.Color.Transparent
		Me.ctlRight2.BackgroundImage = Nothing
		Me.ctlRight2.Font = Nothing
		Me.ctlRight2.Name = "ctlRight2"
		Me.ctlRight2.TabStop = False
		'
		'ctlRight3
		'
		Me.ctlRight3.AccessibleDescription = Nothing
		Me.ctlRight3.AccessibleName = Nothing
		resources.ApplyResources(Me.ctlRight3, "ctlRight3")
		Me.ctlRight3.BackColor = System.Drawing.Color.Transparent
		Me.ctlRight3.BackgroundImage = Nothing
		Me.ctlRight3.Font = Nothing
		Me.ctlRight3.Name = "ctlRight3"
		Me.ctlRight3.TabStop = False
		'
		'PidWizard
		'
		Me.AccessibleDescription = Nothing
		Me.AccessibleName = Nothing
		resources.ApplyResources(Me, "$this")
		Me.BackgroundImage = Nothing
		Me.Font = Nothing
		Me.Icon = Nothing
		Me.Name = "PidWizard"
		Me.spcWizard.Panel1.ResumeLayout(False)
		Me.spcWizard.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents stepItem4 As Draviria.Inverter.Wizard.Forms.StepItem
	Friend WithEvents stepItem3 As Draviria.Inverter.Wizard.Forms.StepItem
	Friend WithEvents stepItem2 As Draviria.Inverter.Wizard.Forms.StepItem
	Friend WithEvents stepItem1 As Draviria.Inverter.Wizard.Forms.StepItem
	Friend WithEvents ctlRight1 As Draviria.Inverter.ArrowRight
	Friend WithEvents ctlRight3 As Draviria.Inverter.ArrowRight
	Friend WithEvents ctlRight2 As Draviria.Inverter.ArrowRight
End Class
End Namespace
