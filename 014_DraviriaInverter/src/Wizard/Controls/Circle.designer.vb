Namespace Wizard.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(),  _
 Global.System.Runtime.InteropServices.ComVisible(False)> _
Partial Public Class Circle
    Inherits TransparencyControl

    'Control はコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。  
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        lblText = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblText
        '
        lblText.BackColor = System.Drawing.Color.Transparent
        lblText.Dock = System.Windows.Forms.DockStyle.Fill
        lblText.Location = New System.Drawing.Point(0, 0)
        lblText.Name = "lblText"
        lblText.Padding = New System.Windows.Forms.Padding(3, 0, 0, 0)
        lblText.Size = New System.Drawing.Size(150, 150)
        lblText.TabIndex = 0
        lblText.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Circle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(lblText)
        Me.Name = "Circle"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblText As System.Windows.Forms.Label

End Class
End Namespace
