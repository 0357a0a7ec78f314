<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ArrowRight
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ArrowRight))
        Me.picArrow1 = New System.Windows.Forms.PictureBox()
        CType(Me.picArrow1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'picArrow1
        '
        Me.picArrow1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picArrow1.Image = CType(resources.GetObject("picArrow1.Image"), System.Drawing.Image)
        Me.picArrow1.Location = New System.Drawing.Point(0, 0)
        Me.picArrow1.Margin = New System.Windows.Forms.Padding(0)
        Me.picArrow1.Name = "picArrow1"
        Me.picArrow1.Size = New System.Drawing.Size(24, 24)
        Me.picArrow1.TabIndex = 2
        Me.picArrow1.TabStop = False
        '
        'ArrowRight
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.picArrow1)
        Me.Margin = New System.Windows.Forms.Padding(0)
        Me.Name = "ArrowRight"
        Me.Size = New System.Drawing.Size(24, 24)
        CType(Me.picArrow1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents picArrow1 As System.Windows.Forms.PictureBox

End Class
