Namespace Wizard.Forms.PID
<Global.System.Runtime.InteropServices.ComVisible(False)> _
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FunctionTab3
    Inherits BaseEditControl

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FunctionTab3))
        Me.pnlEdit = New System.Windows.Forms.Panel
        Me.pnlPIDC = New System.Windows.Forms.Panel
        Me.lblPIDC = New System.Windows.Forms.Label
        Me.cmbPIDC = New Controls.TerminalDropDownList
        Me.pnlPID = New System.Windows.Forms.Panel
        Me.lblPID = New System.Windows.Forms.Label
        Me.cmbPID = New Controls.TerminalDropDownList
        Me.lblMsg1 = New System.Windows.Forms.Label
        Me.lblMsg2 = New System.Windows.Forms.Label
        Me.lblMsg4 = New System.Windows.Forms.Label
        Me.lblMsg3 = New System.Windows.Forms.Label
        Me.chkPIDC = New System.Windows.Forms.CheckBox
        Me.chkPID = New System.Windows.Forms.CheckBox
        Me.pnlView = New System.Windows.Forms.Panel
        Me.ctlTerminalP24 = New Controls.Terminal
        Me.ctlTerminalPLC = New Controls.Terminal
        Me.ctlTerminalL = New Controls.Terminal
        Me.ctlTerminal1 = New Controls.Terminal
        Me.ctlTerminal2 = New Controls.Terminal
        Me.ctlTerminal3 = New Controls.Terminal
        Me.ctlTerminal4 = New Controls.Terminal
        Me.ctlTerminal5 = New Controls.Terminal
        Me.ctlTerminal6 = New Controls.Terminal
        Me.ctlTerminal7 = New Controls.Terminal
        Me.ctlTerminalSN = New Controls.Terminal
        Me.lblView1 = New System.Windows.Forms.Label
        Me.pnlEdit.SuspendLayout()
        Me.pnlPIDC.SuspendLayout()
        Me.pnlPID.SuspendLayout()
        Me.pnlView.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlEdit
        '
        Me.pnlEdit.AccessibleDescription = Nothing
        Me.pnlEdit.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlEdit, "pnlEdit")
        Me.pnlEdit.BackColor = System.Drawing.Color.Gainsboro
        Me.pnlEdit.BackgroundImage = Nothing
        Me.pnlEdit.Controls.Add(Me.pnlPIDC)
        Me.pnlEdit.Controls.Add(Me.pnlPID)
        Me.pnlEdit.Controls.Add(Me.lblMsg1)
        Me.pnlEdit.Controls.Add(Me.lblMsg2)
        Me.pnlEdit.Controls.Add(Me.lblMsg4)
        Me.pnlEdit.Controls.Add(Me.lblMsg3)
        Me.pnlEdit.Controls.Add(Me.chkPIDC)
        Me.pnlEdit.Controls.Add(Me.chkPID)
        Me.pnlEdit.Font = Nothing
        Me.pnlEdit.Name = "pnlEdit"
        '
        'pnlPIDC
        '
        Me.pnlPIDC.AccessibleDescription = Nothing
        Me.pnlPIDC.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlPIDC, "pnlPIDC")
        Me.pnlPIDC.BackgroundImage = Nothing
        Me.pnlPIDC.Controls.Add(Me.lblPIDC)
        Me.pnlPIDC.Controls.Add(Me.cmbPIDC)
        Me.pnlPIDC.Font = Nothing
        Me.pnlPIDC.Name = "pnlPIDC"
        '
        'lblPIDC
        '
        Me.lblPIDC.AccessibleDescription = Nothing
        Me.lblPIDC.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPIDC, "lblPIDC")
        Me.lblPIDC.AutoEllipsis = True
        Me.lblPIDC.Font = Nothing
        Me.lblPIDC.Name = "lblPIDC"
        '
        'cmbPIDC
        '
        Me.cmbPIDC.AccessibleDescription = Nothing
        Me.cmbPIDC.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbPIDC, "cmbPIDC")
        Me.cmbPIDC.BackColor = System.Drawing.Color.Gold
        Me.cmbPIDC.BackgroundImage = Nothing
        Me.cmbPIDC.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbPIDC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPIDC.ErrorColor = System.Drawing.Color.Gold
        Me.cmbPIDC.Font = Nothing
        Me.cmbPIDC.FormattingEnabled = True
        Me.cmbPIDC.Name = "cmbPIDC"
        Me.cmbPIDC.NoList = Nothing
        Me.cmbPIDC.SelectedNo = -1
        '
        'pnlPID
        '
        Me.pnlPID.AccessibleDescription = Nothing
        Me.pnlPID.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlPID, "pnlPID")
        Me.pnlPID.BackgroundImage = Nothing
        Me.pnlPID.Controls.Add(Me.lblPID)
        Me.pnlPID.Controls.Add(Me.cmbPID)
        Me.pnlPID.Font = Nothing
        Me.pnlPID.Name = "pnlPID"
        '
        'lblPID
        '
        Me.lblPID.AccessibleDescription = Nothing
        Me.lblPID.AccessibleName = Nothing
        resources.ApplyResources(Me.lblPID, "lblPID")
        Me.lblPID.AutoEllipsis = True
        Me.lblPID.Font = Nothing
        Me.lblPID.Name = "lblPID"
        '
        'cmbPID
        '
        Me.cmbPID.AccessibleDescription = Nothing
        Me.cmbPID.AccessibleName = Nothing
        resources.ApplyResources(Me.cmbPID, "cmbPID")
        Me.cmbPID.BackColor = System.Drawing.Color.Gold
        Me.cmbPID.BackgroundImage = Nothing
        Me.cmbPID.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.cmbPID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPID.ErrorColor = System.Drawing.Color.Gold
        Me.cmbPID.Font = Nothing
        Me.cmbPID.FormattingEnabled = True
        Me.cmbPID.Name = "cmbPID"
        Me.cmbPID.NoList = Nothing
        Me.cmbPID.SelectedNo = -1
        '
        'lblMsg1
        '
        Me.lblMsg1.AccessibleDescription = Nothing
        Me.lblMsg1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg1, "lblMsg1")
        Me.lblMsg1.AutoEllipsis = True
        Me.lblMsg1.Font = Nothing
        Me.lblMsg1.Name = "lblMsg1"
        '
        'lblMsg2
        '
        Me.lblMsg2.AccessibleDescription = Nothing
        Me.lblMsg2.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg2, "lblMsg2")
        Me.lblMsg2.AutoEllipsis = True
        Me.lblMsg2.Font = Nothing
        Me.lblMsg2.Name = "lblMsg2"
        '
        'lblMsg4
        '
        Me.lblMsg4.AccessibleDescription = Nothing
        Me.lblMsg4.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg4, "lblMsg4")
        Me.lblMsg4.AutoEllipsis = True
        Me.lblMsg4.Font = Nothing
        Me.lblMsg4.Name = "lblMsg4"
        '
        'lblMsg3
        '
        Me.lblMsg3.AccessibleDescription = Nothing
        Me.lblMsg3.AccessibleName = Nothing
        resources.ApplyResources(Me.lblMsg3, "lblMsg3")
        Me.lblMsg3.AutoEllipsis = True
        Me.lblMsg3.Font = Nothing
        Me.lblMsg3.Name = "lblMsg3"
        '
        'chkPIDC
        '
        Me.chkPIDC.AccessibleDescription = Nothing
        Me.chkPIDC.AccessibleName = Nothing
        resources.ApplyResources(Me.chkPIDC, "chkPIDC")
        Me.chkPIDC.AutoEllipsis = True
        Me.chkPIDC.BackgroundImage = Nothing
        Me.chkPIDC.Font = Nothing
        Me.chkPIDC.Name = "chkPIDC"
        Me.chkPIDC.UseVisualStyleBackColor = True
        '
        'chkPID
        '
        Me.chkPID.AccessibleDescription = Nothing
        Me.chkPID.AccessibleName = Nothing
        resources.ApplyResources(Me.chkPID, "chkPID")
        Me.chkPID.AutoEllipsis = True
        Me.chkPID.BackgroundImage = Nothing
        Me.chkPID.Font = Nothing
        Me.chkPID.Name = "chkPID"
        Me.chkPID.UseVisualStyleBackColor = True
        '
        'pnlView
        '
        Me.pnlView.AccessibleDescription = Nothing
        Me.pnlView.AccessibleName = Nothing
        resources.ApplyResources(Me.pnlView, "pnlView")
        Me.pnlView.BackColor = System.Drawing.Color.White
        Me.pnlView.BackgroundImage = Nothing
        Me.pnlView.Controls.Add(Me.ctlTerminalP24)
        Me.pnlView.Controls.Add(Me.ctlTerminalPLC)
        Me.pnlView.Controls.Add(Me.ctlTerminalL)
        Me.pnlView.Controls.Add(Me.ctlTerminal1)
        Me.pnlView.Controls.Add(Me.ctlTerminal2)
        Me.pnlView.Controls.Add(Me.ctlTerminal3)
        Me.pnlView.Controls.Add(Me.ctlTerminal4)
        Me.pnlView.Controls.Add(Me.ctlTerminal5)
        Me.pnlView.Controls.Add(Me.ctlTerminal6)
        Me.pnlView.Controls.Add(Me.ctlTerminal7)
        Me.pnlView.Controls.Add(Me.ctlTerminalSN)
        Me.pnlView.Controls.Add(Me.lblView1)
        Me.pnlView.Font = Nothing
        Me.pnlView.Name = "pnlView"
        '
        'ctlTerminalP24
        '
        Me.ctlTerminalP24.AccessibleDescription = Nothing
        Me.ctlTerminalP24.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalP24, "ctlTerminalP24")
        Me.ctlTerminalP24.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalP24.BackgroundImage = Nothing
        Me.ctlTerminalP24.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalP24.Font = Nothing
        Me.ctlTerminalP24.Name = "ctlTerminalP24"
        Me.ctlTerminalP24.NoText = "P24"
        Me.ctlTerminalP24.TabStop = False
        '
        'ctlTerminalPLC
        '
        Me.ctlTerminalPLC.AccessibleDescription = Nothing
        Me.ctlTerminalPLC.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalPLC, "ctlTerminalPLC")
        Me.ctlTerminalPLC.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalPLC.BackgroundImage = Nothing
        Me.ctlTerminalPLC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalPLC.Font = Nothing
        Me.ctlTerminalPLC.Name = "ctlTerminalPLC"
        Me.ctlTerminalPLC.NoText = "PLC"
        Me.ctlTerminalPLC.TabStop = False
        '
        'ctlTerminalL
        '
        Me.ctlTerminalL.AccessibleDescription = Nothing
        Me.ctlTerminalL.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalL, "ctlTerminalL")
        Me.ctlTerminalL.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalL.BackgroundImage = Nothing
        Me.ctlTerminalL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalL.Font = Nothing
        Me.ctlTerminalL.Name = "ctlTerminalL"
        Me.ctlTerminalL.NoText = "L"
        Me.ctlTerminalL.TabStop = False
        '
        'ctlTerminal1
        '
        Me.ctlTerminal1.AccessibleDescription = Nothing
        Me.ctlTerminal1.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminal1, "ctlTerminal1")
        Me.ctlTerminal1.BackgroundImage = Nothing
        Me.ctlTerminal1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminal1.Font = Nothing
        Me.ctlTerminal1.Name = "ctlTerminal1"
        Me.ctlTerminal1.NoText = "1"
        Me.ctlTerminal1.TabStop = False
        '
        'ctlTerminal2
        '
        Me.ctlTerminal2.AccessibleDescription = Nothing
        Me.ctlTerminal2.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminal2, "ctlTerminal2")
        Me.ctlTerminal2.BackgroundImage = Nothing
        Me.ctlTerminal2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminal2.Font = Nothing
        Me.ctlTerminal2.Name = "ctlTerminal2"
        Me.ctlTerminal2.NoText = "2"
        Me.ctlTerminal2.TabStop = False
        '
        'ctlTerminal3
        '
        Me.ctlTerminal3.AccessibleDescription = Nothing
        Me.ctlTerminal3.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminal3, "ctlTerminal3")
        Me.ctlTerminal3.BackgroundImage = Nothing
        Me.ctlTerminal3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminal3.Font = Nothing
        Me.ctlTerminal3.Name = "ctlTerminal3"
        Me.ctlTerminal3.NoText = "3"
        Me.ctlTerminal3.TabStop = False
        '
        'ctlTerminal4
        '
        Me.ctlTerminal4.AccessibleDescription = Nothing
        Me.ctlTerminal4.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminal4, "ctlTerminal4")
        Me.ctlTerminal4.BackgroundImage = Nothing
        Me.ctlTerminal4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminal4.Font = Nothing
        Me.ctlTerminal4.Name = "ctlTerminal4"
        Me.ctlTerminal4.NoText = "4"
        Me.ctlTerminal4.TabStop = False
        '
        'ctlTerminal5
        '
        Me.ctlTerminal5.AccessibleDescription = Nothing
        Me.ctlTerminal5.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminal5, "ctlTerminal5")
        Me.ctlTerminal5.BackgroundImage = Nothing
        Me.ctlTerminal5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminal5.Font = Nothing
        Me.ctlTerminal5.Name = "ctlTerminal5"
        Me.ctlTerminal5.NoText = "5"
        Me.ctlTerminal5.TabStop = False
        '
        'ctlTerminal6
        '
        Me.ctlTerminal6.AccessibleDescription = Nothing
        Me.ctlTerminal6.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminal6, "ctlTerminal6")
        Me.ctlTerminal6.BackgroundImage = Nothing
        Me.ctlTerminal6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminal6.Font = Nothing
        Me.ctlTerminal6.Name = "ctlTerminal6"
        Me.ctlTerminal6.NoText = "6"
        Me.ctlTerminal6.TabStop = False
        '
        'ctlTerminal7
        '
        Me.ctlTerminal7.AccessibleDescription = Nothing
        Me.ctlTerminal7.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminal7, "ctlTerminal7")
        Me.ctlTerminal7.BackgroundImage = Nothing
        Me.ctlTerminal7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminal7.Font = Nothing
        Me.ctlTerminal7.Name = "ctlTerminal7"
        Me.ctlTerminal7.NoText = "7"
        Me.ctlTerminal7.TabStop = False
        '
        'ctlTerminalSN
        '
        Me.ctlTerminalSN.AccessibleDescription = Nothing
        Me.ctlTerminalSN.AccessibleName = Nothing
        resources.ApplyResources(Me.ctlTerminalSN, "ctlTerminalSN")
        Me.ctlTerminalSN.BackColor = System.Drawing.Color.LightGray
        Me.ctlTerminalSN.BackgroundImage = Nothing
        Me.ctlTerminalSN.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ctlTerminalSN.Font = Nothing
        Me.ctlTerminalSN.Name = "ctlTerminalSN"
        Me.ctlTerminalSN.NoText = "SN"
        Me.ctlTerminalSN.TabStop = False
        '
        'lblView1
        '
        Me.lblView1.AccessibleDescription = Nothing
        Me.lblView1.AccessibleName = Nothing
        resources.ApplyResources(Me.lblView1, "lblView1")
        Me.lblView1.AutoEllipsis = True
        Me.lblView1.Font = Nothing
        Me.lblView1.Name = "lblView1"
        '
        'FunctionTab3
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackgroundImage = Nothing
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.pnlEdit)
        Me.Font = Nothing
        Me.Name = "FunctionTab3"
        Me.pnlEdit.ResumeLayout(False)
        Me.pnlPIDC.ResumeLayout(False)
        Me.pnlPIDC.PerformLayout()
        Me.pnlPID.ResumeLayout(False)
        Me.pnlPID.PerformLayout()
        Me.pnlView.ResumeLayout(False)
        Me.pnlView.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents cmbPIDC As Controls.TerminalDropDownList
    Friend WithEvents cmbPID As Controls.TerminalDropDownList
    Friend WithEvents lblMsg1 As System.Windows.Forms.Label
    Friend WithEvents chkPIDC As System.Windows.Forms.CheckBox
    Friend WithEvents lblMsg2 As System.Windows.Forms.Label
    Friend WithEvents lblMsg3 As System.Windows.Forms.Label
    Friend WithEvents chkPID As System.Windows.Forms.CheckBox
    Friend WithEvents lblPIDC As System.Windows.Forms.Label
    Friend WithEvents lblPID As System.Windows.Forms.Label
    Friend WithEvents pnlView As System.Windows.Forms.Panel
    Friend WithEvents lblView1 As System.Windows.Forms.Label
    Friend WithEvents ctlTerminalSN As Controls.Terminal
    Friend WithEvents ctlTerminalPLC As Controls.Terminal
    Friend WithEvents ctlTerminalL As Controls.Terminal
    Friend WithEvents ctlTerminal1 As Controls.Terminal
    Friend WithEvents ctlTerminal2 As Controls.Terminal
    Friend WithEvents ctlTerminal3 As Controls.Terminal
    Friend WithEvents ctlTerminal4 As Controls.Terminal
    Friend WithEvents ctlTerminal5 As Controls.Terminal
    Friend WithEvents ctlTerminal6 As Controls.Terminal
    Friend WithEvents ctlTerminal7 As Controls.Terminal
    Friend WithEvents ctlTerminalP24 As Controls.Terminal
    Friend WithEvents pnlPIDC As System.Windows.Forms.Panel
    Friend WithEvents pnlPID As System.Windows.Forms.Panel
    Friend WithEvents lblMsg4 As System.Windows.Forms.Label
End Class
End Namespace
