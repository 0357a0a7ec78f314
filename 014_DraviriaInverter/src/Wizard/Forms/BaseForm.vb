' Declares the common base form, whose only constructor runs InitializeComponent so derived forms
' get the designer-built controls.
Namespace Wizard.Forms
    '**********************************************************************
    ' FormBase
    '**********************************************************************
    <System.Runtime.InteropServices.ComVisible(False)> _
    Partial Public Class BaseForm

        Public Sub New()
            MyBase.New()

            'この呼び出しは、Windows フォーム デザイナーで必要です。
            InitializeComponent()

        End Sub

    End Class

End Namespace
