' Makes the arrow control unfocusable: it is left out of Tab navigation and cannot be selected by
' clicking.
Imports System.Windows.Forms

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ArrowRight

    Public Sub New()

        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化を追加します。
        Me.TabStop = False
        Me.SetStyle(ControlStyles.Selectable, False)

    End Sub

End Class
