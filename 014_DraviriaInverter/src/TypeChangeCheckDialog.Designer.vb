<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TypeChangeCheckDialog
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TypeChangeCheckDialog))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox()
        Me.PCPictureBox = New System.Windows.Forms.PictureBox()
        Me.InvPictureBox = New System.Windows.Forms.PictureBox()
        Me.PCLbl = New System.Windows.Forms.Label()
        Me.InvLbl = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PCPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.InvPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.AccessibleDescription = Nothing
        Me.TableLayoutPanel1.AccessibleName = Nothing
        resources.ApplyResources(Me.TableLayoutPanel1, "TableLayoutPanel1")
        Me.TableLayoutPanel1.BackgroundImage = Nothing
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Font = Nothing
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        '
        'OK_Button
        '
        Me.OK_Button.AccessibleDescription = Nothing
        Me.OK_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.AutoEllipsis = True
        Me.OK_Button.BackgroundImage = Nothing
        Me.OK_Button.Font = Nothing
        Me.OK_Button.Name = "OK_Button"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.AccessibleDescription = Nothing
        Me.Cancel_Button.AccessibleName = Nothing
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.AutoEllipsis = True
        Me.Cancel_Button.BackgroundImage = Nothing
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Font = Nothing
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.AccessibleDescription = Nothing
        Me.LogoPictureBox.AccessibleName = Nothing
        resources.ApplyResources(Me.LogoPictureBox, "LogoPictureBox")
        Me.LogoPictureBox.BackgroundImage = Nothing
        Me.LogoPictureBox.Font = Nothing
        Me.LogoPictureBox.ImageLocation = Nothing
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.TabStop = False
        '
        'PCPictureBox
        '
        Me.PCPictureBox.AccessibleDescription = Nothing
        Me.PCPictureBox.AccessibleName = Nothing
        resources.ApplyResources(Me.PCPictureBox, "PCPictureBox")
        Me.PCPictureBox.BackgroundImage = Nothing
        Me.PCPictureBox.Font = Nothing
        Me.PCPictureBox.ImageLocation = Nothing
        Me.PCPictureBox.Name = "PCPictureBox"
        Me.PCPictureBox.TabStop = False
        '
        'InvPictureBox
        '
        Me.InvPictureBox.AccessibleDescription = Nothing
        Me.InvPictureBox.AccessibleName = Nothing
        resources.ApplyResources(Me.InvPictureBox, "InvPictureBox")
        Me.InvPictureBox.BackgroundImage = Nothing
        Me.InvPictureBox.Font = Nothing
        Me.InvPictureBox.ImageLocation = Nothing
        Me.InvPictureBox.Name = "InvPictureBox"
        Me.InvPictureBox.TabStop = False
        '
        'PCLbl
        '
        Me.PCLbl.AccessibleDescription = Nothing
        Me.PCLbl.AccessibleName = Nothing
        resources.ApplyResources(Me.PCLbl, "PCLbl")
        Me.PCLbl.Font = Nothing
        Me.PCLbl.Name = "PCLbl"
        '
        'InvLbl
        '
        Me.InvLbl.AccessibleDescription = Nothing
        Me.InvLbl.AccessibleName = Nothing
        resources.ApplyResources(Me.InvLbl, "InvLbl")
        Me.InvLbl.Font = Nothing
        Me.InvLbl.Name = "InvLbl"
        '
        'Label1
        '
        Me.Label1.AccessibleDescription = Nothing
        Me.Label1.AccessibleName = Nothing
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Font = Nothing
        Me.Label1.MaximumSize = New System.Drawing.Size(340, 0)
        Me.Label1.Name = "Label1"
        '
        'TypeChangeCheckDialog
        '
        Me.AcceptButton = Me.OK_Button
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackgroundImage = Nothing
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.InvLbl)
        Me.Controls.Add(Me.PCLbl)
        Me.Controls.Add(Me.InvPictureBox)
        Me.Controls.Add(Me.PCPictureBox)
        Me.Controls.Add(Me.LogoPictureBox)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = Nothing
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TypeChangeCheckDialog"
        Me.TopMost = True
        Me.TableLayoutPanel1.ResumeLayout(False)
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PCPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.InvPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents PCPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents InvPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents PCLbl As System.Windows.Forms.Label
    Friend WithEvents InvLbl As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
