Namespace Wizard.Controls
Partial Class TerminalDropDownList
    Inherits System.Windows.Forms.ComboBox

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'TerminalDropDownList
        '
        Me.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
