Namespace Wizard.Forms

    Partial Public Class BaseWizard
        Inherits BaseForm

        'Form は Dispose をオーバーライドして、コンポーネント一覧をクリーンアップします。
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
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
        'コード エディタを使って変更しないでください。
        Private Sub InitializeComponent()
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BaseWizard))
            Me.spcWizard = New System.Windows.Forms.SplitContainer
            Me.btnCancel = New System.Windows.Forms.Button
            Me.btnNext = New System.Windows.Forms.Button
            Me.btnBack = New System.Windows.Forms.Button
            Me.btnComplete = New System.Windows.Forms.Button
            Me.pnlButtons = New System.Windows.Forms.Panel
            Me.spcWizard.SuspendLayout()
            Me.pnlButtons.SuspendLayout()
            Me.SuspendLayout()
            '
            'spcWizard
            '
            Me.spcWizard.AccessibleDescription = Nothing
            Me.spcWizard.AccessibleName = Nothing
            resources.ApplyResources(Me.spcWizard, "spcWizard")
            Me.spcWizard.BackgroundImage = Nothing
            Me.spcWizard.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
            Me.spcWizard.Font = Nothing
            Me.spcWizard.Name = "spcWizard"
            '
            'spcWizard.Panel1
            '
            Me.spcWizard.Panel1.AccessibleDescription = Nothing
            Me.spcWizard.Panel1.AccessibleName = Nothing
            resources.ApplyResources(Me.spcWizard.Panel1, "spcWizard.Panel1")
            Me.spcWizard.Panel1.BackColor = System.Drawing.Color.White
            Me.spcWizard.Panel1.BackgroundImage = Nothing
            Me.spcWizard.Panel1.Font = Nothing
            '
            'spcWizard.Panel2
            '
            Me.spcWizard.Panel2.AccessibleDescription = Nothing
            Me.spcWizard.Panel2.AccessibleName = Nothing
            resources.ApplyResources(Me.spcWizard.Panel2, "spcWizard.Panel2")
            Me.spcWizard.Panel2.BackColor = System.Drawing.SystemColors.Control
            Me.spcWizard.Panel2.BackgroundImage = Nothing
            Me.spcWizard.Panel2.Font = Nothing
            '
            'btnCancel
            '
            Me.btnCancel.AccessibleDescription = Nothing
            Me.btnCancel.AccessibleName = Nothing
            resources.ApplyResources(Me.btnCancel, "btnCancel")
            Me.btnCancel.AutoEllipsis = True
            Me.btnCancel.BackgroundImage = Nothing
            Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.btnCancel.Font = Nothing
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.UseVisualStyleBackColor = True
            '
            'btnNext
            '
            Me.btnNext.AccessibleDescription = Nothing
            Me.btnNext.AccessibleName = Nothing
            resources.ApplyResources(Me.btnNext, "btnNext")
            Me.btnNext.AutoEllipsis = True
            Me.btnNext.BackgroundImage = Nothing
            Me.btnNext.Font = Nothing
            Me.btnNext.Name = "btnNext"
            Me.btnNext.UseVisualStyleBackColor = True
            '
            'btnBack
            '
            Me.btnBack.AccessibleDescription = Nothing
            Me.btnBack.AccessibleName = Nothing
            resources.ApplyResources(Me.btnBack, "btnBack")
            Me.btnBack.AutoEllipsis = True
            Me.btnBack.BackgroundImage = Nothing
            Me.btnBack.Font = Nothing
            Me.btnBack.Name = "btnBack"
            Me.btnBack.UseVisualStyleBackColor = True
            '
            'btnComplete
            '
            Me.btnComplete.AccessibleDescription = Nothing
            Me.btnComplete.AccessibleName = Nothing
            resources.ApplyResources(Me.btnComplete, "btnComplete")
            Me.btnComplete.AutoEllipsis = True
            Me.btnComplete.BackgroundImage = Nothing
            Me.btnComplete.Font = Nothing
            Me.btnComplete.Name = "btnComplete"
            Me.btnComplete.UseVisualStyleBackColor = True
            '
            'pnlButtons
            '
            Me.pnlButtons.AccessibleDescription = Nothing
            Me.pnlButtons.AccessibleName = Nothing
            resources.ApplyResources(Me.pnlButtons, "pnlButtons")
            Me.pnlButtons.BackgroundImage = Nothing
            Me.pnlButtons.Controls.Add(Me.btnComplete)
            Me.pnlButtons.Controls.Add(Me.btnBack)
            Me.pnlButtons.Controls.Add(Me.btnCancel)
            Me.pnlButtons.Controls.Add(Me.btnNext)
            Me.pnlButtons.Font = Nothing
            Me.pnlButtons.Name = "pnlButtons"
            '
            'BaseWizard
            '
            Me.AccessibleDescription = Nothing
            Me.AccessibleName = Nothing
            resources.ApplyResources(Me, "$this")
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
            Me.BackgroundImage = Nothing
            Me.Controls.Add(Me.spcWizard)
            Me.Controls.Add(Me.pnlButtons)
            Me.Font = Nothing
            Me.Icon = Nothing
            Me.Name = "BaseWizard"
            Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
            Me.spcWizard.ResumeLayout(False)
            Me.pnlButtons.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub
        Friend WithEvents spcWizard As System.Windows.Forms.SplitContainer
        Friend WithEvents btnComplete As System.Windows.Forms.Button
        Friend WithEvents pnlButtons As System.Windows.Forms.Panel
        Friend WithEvents btnCancel As System.Windows.Forms.Button
        Friend WithEvents btnNext As System.Windows.Forms.Button
        Friend WithEvents btnBack As System.Windows.Forms.Button

    End Class
End Namespace
