Namespace Wizard.Forms.AutoTuning
    Partial Class AutoTuningWizard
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
        Private components As System.ComponentModel.IContainer = Nothing

        'NOTE: The following procedure is required by the Windows Form Designer
        'It can be modified using the Windows Form Designer.  
        'Do not modify it using the code editor.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AutoTuningWizard))
            Me.lblTitle = New System.Windows.Forms.Label
            Me.SuspendLayout()
            '
            'lblTitle
            '
            resources.ApplyResources(Me.lblTitle, "lblTitle")
            Me.lblTitle.Name = "lblTitle"
            '
            'AutoTuningWizard
            '
            resources.ApplyResources(Me, "$this")
            Me.Name = "AutoTuningWizard"
            Me.ResumeLayout(False)
            '
            'spcWizard.Panel1
            '
            Me.spcWizard.Panel1.AccessibleDescription = Nothing
            Me.spcWizard.Panel1.AccessibleName = Nothing
            resources.ApplyResources(Me.spcWizard.Panel1, "spcWizard.Panel1")
            Me.spcWizard.Panel1.BackgroundImage = Nothing
            Me.spcWizard.Panel1.Controls.Add(Me.lblTitle)
            Me.spcWizard.Panel1.Font = Nothing
        End Sub
        Friend WithEvents lblTitle As System.Windows.Forms.Label
    End Class
End Namespace
