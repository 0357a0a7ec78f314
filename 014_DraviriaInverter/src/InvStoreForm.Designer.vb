<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class InvStoreForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(InvStoreForm))
        Me.ProgressBarStoring = New System.Windows.Forms.ProgressBar
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.LabelStoring = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'ProgressBarStoring
        '
        resources.ApplyResources(Me.ProgressBarStoring, "ProgressBarStoring")
        Me.ProgressBarStoring.Name = "ProgressBarStoring"
        Me.ProgressBarStoring.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        '
        'ButtonOK
        '
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'LabelStoring
        '
        Me.LabelStoring.AutoEllipsis = True
        resources.ApplyResources(Me.LabelStoring, "LabelStoring")
        Me.LabelStoring.Name = "LabelStoring"
        '
        'InvStoreForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LabelStoring)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.ProgressBarStoring)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "InvStoreForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ProgressBarStoring As System.Windows.Forms.ProgressBar
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents LabelStoring As System.Windows.Forms.Label
End Class
