Namespace Trace.Forms
Partial Class MainForm
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents TextBoxTitle As System.Windows.Forms.TextBox
    Friend WithEvents WaveformPlot1 As NationalInstruments.UI.WaveformPlot
    Friend WithEvents YAxis1 As NationalInstruments.UI.YAxis
    Friend WithEvents HScrollBarGraph As System.Windows.Forms.HScrollBar
    Friend WithEvents Graph As NationalInstruments.UI.WindowsForms.WaveformGraph
    Friend WithEvents ComboBoxZoomAxisY As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxZoomAxisX As System.Windows.Forms.ComboBox
    Friend WithEvents LabelPercent As System.Windows.Forms.Label
    Friend WithEvents LabelMode As System.Windows.Forms.Label
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents LabelShowPos As System.Windows.Forms.Label
    Friend WithEvents LabelMaxY As System.Windows.Forms.Label
    Friend WithEvents LabelTimeRight As System.Windows.Forms.Label
    Friend WithEvents LabelTimeLeft As System.Windows.Forms.Label
    Friend WithEvents LabelMinY As System.Windows.Forms.Label
    Friend WithEvents LabelAxisY As System.Windows.Forms.Label
    Friend WithEvents LabelAxisX As System.Windows.Forms.Label
    Friend WithEvents LabelTrigger As System.Windows.Forms.Label
    Friend WithEvents LabelVCur2 As System.Windows.Forms.Label
    Friend WithEvents LabelVCur1 As System.Windows.Forms.Label
    Friend WithEvents LabelHCur2 As System.Windows.Forms.Label
    Friend WithEvents LabelHCur1 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxTrigger As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxVCur2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxVCur1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxHCur2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxHCur1 As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonReadData As System.Windows.Forms.Button
    Friend WithEvents ButtonReadSetting As System.Windows.Forms.Button
    Friend WithEvents ButtonSetting As System.Windows.Forms.Button
    Friend WithEvents ButtonShowDefault As System.Windows.Forms.Button
    Friend WithEvents ButtonPrint As System.Windows.Forms.Button
    Friend WithEvents ButtonSaveFile As System.Windows.Forms.Button
    Friend WithEvents ButtonLoadFile As System.Windows.Forms.Button
    Friend WithEvents ButtonStart As System.Windows.Forms.Button
    Friend WithEvents FlowLayoutPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents HCursor1 As NationalInstruments.UI.XYCursor
    Friend WithEvents HCursor2 As NationalInstruments.UI.XYCursor
    Friend WithEvents VCursor1 As NationalInstruments.UI.XYCursor
    Friend WithEvents VCursor2 As NationalInstruments.UI.XYCursor
    Friend WithEvents PrintDocument As System.Drawing.Printing.PrintDocument
    Friend WithEvents UpDownPosAxisY As System.Windows.Forms.NumericUpDown
    Friend WithEvents TimerGetData As System.Windows.Forms.Timer
    Friend WithEvents LabelHCur1Pos As System.Windows.Forms.Label
    Friend WithEvents LabelHCur2Pos As System.Windows.Forms.Label
    Friend WithEvents LabelVCur1Pos As System.Windows.Forms.Label
    Friend WithEvents LabelVCur2Pos As System.Windows.Forms.Label
    Friend WithEvents TimerOnlineStatus As System.Windows.Forms.Timer
    Friend WithEvents GroupBoxGraph As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxSettingX As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxSettingY As System.Windows.Forms.GroupBox
    Friend WithEvents LabelSamplingCycle As System.Windows.Forms.Label
    Friend WithEvents LabelDummyForScrollBar As System.Windows.Forms.Label

End Class
End Namespace
