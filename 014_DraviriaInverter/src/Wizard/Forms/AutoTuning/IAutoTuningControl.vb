' Contract for one auto tuning wizard page: a title plus navigation, apply and cancel calls, each
' reporting success as a Boolean.
Imports System.Runtime.InteropServices

Namespace Wizard.Forms.AutoTuning

    <ComVisible(False)> _
    Public Interface IAutoTuningControl

        ReadOnly Property Title() As String
        Function Apply() As Boolean
        Function BackPage() As Boolean
        Function NextPage() As Boolean
        Function Cancel() As Boolean

    End Interface

End Namespace
