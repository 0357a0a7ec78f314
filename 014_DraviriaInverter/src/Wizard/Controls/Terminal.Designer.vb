Namespace Wizard.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<System.Runtime.InteropServices.ComVisible(False)> _
Partial Class Terminal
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
        Me.lblNo = New System.Windows.Forms.Label()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'lblNo
        '
        Me.lblNo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblNo.Location = New System.Drawing.Point(0, 0)
        Me.lblNo.Name = "lblNo"
        Me.lblNo.Size = New System.Drawing.Size(46, 19)
        Me.lblNo.TabIndex = 0
        Me.lblNo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblValue
        '
        Me.lblValue.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblValue.Location = New System.Drawing.Point(0, 21)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(46, 19)
        Me.lblValue.TabIndex = 1
        Me.lblValue.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Terminal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.lblNo)
        Me.Name = "Terminal"
        Me.Size = New System.Drawing.Size(46, 40)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblNo As System.Windows.Forms.Label
    Friend WithEvents lblValue As System.Windows.Forms.Label

End Class
End Namespace
