Namespace Wizard.Forms
    Partial Public Class DriveInstruct
        Inherits Draviria.Inverter.Wizard.Forms.BaseEditControl

        Friend WithEvents tabDriveInstruct As System.Windows.Forms.TabControl
        Friend WithEvents tabPageFrequency As System.Windows.Forms.TabPage
        Friend WithEvents tabPageSig As System.Windows.Forms.TabPage
        Friend WithEvents tabPageOperation As System.Windows.Forms.TabPage
        Friend WithEvents pnlEditFrequency As System.Windows.Forms.Panel
        Friend WithEvents pnlViewFrequency As System.Windows.Forms.Panel
        Friend WithEvents grpFrequency As System.Windows.Forms.GroupBox
        Friend WithEvents rdbFreqUse As System.Windows.Forms.RadioButton
        Friend WithEvents rdbFreqFWRV As System.Windows.Forms.RadioButton
        Friend WithEvents rdbFreqOther As System.Windows.Forms.RadioButton
        Friend WithEvents lblFreqUse As System.Windows.Forms.Label
        Friend WithEvents lblFreqFWRV As System.Windows.Forms.Label
        Friend WithEvents lblFreqOther As System.Windows.Forms.Label
        Friend WithEvents lblFreqA002Name As System.Windows.Forms.Label
        Friend WithEvents lblFreqA001Name As System.Windows.Forms.Label
        Friend WithEvents pcmbFreqA001 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Friend WithEvents pcmbFreqA002 As Draviria.Inverter.Wizard.Controls.ParamDropDownList
        Friend WithEvents pnlEditSig As System.Windows.Forms.Panel
        Friend WithEvents pnlViewSig As System.Windows.Forms.Panel
        Friend WithEvents lblSigText As System.Windows.Forms.Label
        Friend WithEvents grpSig As System.Windows.Forms.GroupBox
        Friend WithEvents rdbSigFwRv As System.Windows.Forms.RadioButton
        Friend WithEvents rdbSigThree As System.Windows.Forms.RadioButton
        Friend WithEvents lblSigFwOn As System.Windows.Forms.Label
        Friend WithEvents lblSigRvOn As System.Windows.Forms.Label
        Friend WithEvents lblSigFwRvOn As System.Windows.Forms.Label
        Friend WithEvents lblSigFWName As System.Windows.Forms.Label
        Friend WithEvents lblSigRVName As System.Windows.Forms.Label
        Friend WithEvents lblSigStaOn1 As System.Windows.Forms.Label
        Friend WithEvents lblSigStaOn2 As System.Windows.Forms.Label
        Friend WithEvents lblSigStpOn As System.Windows.Forms.Label
        Friend WithEvents lblSigSTAName As System.Windows.Forms.Label
        Friend WithEvents lblSigSTPName As System.Windows.Forms.Label
        Friend WithEvents lblSigFRName As System.Windows.Forms.Label
        Friend WithEvents lblSigViewTitle As System.Windows.Forms.Label
        Friend WithEvents pnlEditOperation As System.Windows.Forms.Panel
        Friend WithEvents pnlViewOperation As System.Windows.Forms.Panel
        Friend WithEvents lblOpeText1 As System.Windows.Forms.Label
        Friend WithEvents lblOpeText2 As System.Windows.Forms.Label
        Friend WithEvents lblOpeA141Name As System.Windows.Forms.Label
        Friend WithEvents lblOpeA142Name As System.Windows.Forms.Label
        Friend WithEvents lblOpeA143Name As System.Windows.Forms.Label
        Friend WithEvents lblOpeDescription As System.Windows.Forms.Label
        Friend WithEvents tcmbSigFR As Draviria.Inverter.Wizard.Controls.TerminalDropDownList
        Friend WithEvents tcmbSigSTP As Draviria.Inverter.Wizard.Controls.TerminalDropDownList
        Friend WithEvents tcmbSigSTA As Draviria.Inverter.Wizard.Controls.TerminalDropDownList
        Friend WithEvents tcmbSigRV As Draviria.Inverter.Wizard.Controls.TerminalDropDownList
        Friend WithEvents trmSigViewSN As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigView6 As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigView7 As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigView1 As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigView2 As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigView3 As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigView4 As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigView5 As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigViewAM As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigViewL2 As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigViewOI As Draviria.Inverter.Wizard.Controls.Terminal
        Friend WithEvents trmSigViewO As Draviria.Inverter.Wizard.Controls.Terminal
    End Class
End Namespace
