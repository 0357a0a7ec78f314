' Opens the control-setting dialog that matches the protocol ID of the given FDT interface.
' StartCtrlSetting compares that ID, ignoring case, with one fixed GUID string and returns False
' for any other ID. StartCtrlSettingOPE shows the form modally with the interface attached and
' returns True only on OK. Any exception is shown in an error box built from a resource string.
Imports Draviria.Inverter.ControlSetting

Namespace ControlSetting
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class CtrlSettingProcManager

    Public Shared Function StartCtrlSetting(ByVal oInterface As FdtInterfaceImpl) As Boolean
        Dim bRet As Boolean = False
        Dim sProtcolId As String = oInterface.ProtocolId

        Dim strOPE As String = "45680831-E2ED-4f7e-AC84-67C093307127"

        If (oInterface.ProtocolId.Equals(strOPE, StringComparison.CurrentCultureIgnoreCase)) Then
            bRet = StartCtrlSettingOPE(oInterface)
        End If

        Return bRet
    End Function

    Public Shared Function StartCtrlSettingOPE(ByVal oInterface As FdtInterfaceImpl) As Boolean
        Dim bRet As Boolean

        Try
            Using oDlg = New Forms.CtrlSettingOpe.CtrlSettingOpeForm()
                oDlg.FdtInterface = oInterface
                bRet = (oDlg.ShowDialog = System.Windows.Forms.DialogResult.OK)
            End Using
        Catch ex As Exception
            ' The resource holds "caption;message" with literal \n markers; the message receives
            ' the exception text through its {0} placeholder.
            Dim CaptionAndMessage As String = My.Resources.Strings.WizardExceptionMessage.Replace("\n", Environment.NewLine)
            Dim caption As String = CaptionAndMessage.Split(";"c)(0)
            Dim msg As String = CaptionAndMessage.Split(";"c)(1)
            System.Windows.Forms.MessageBox.Show(String.Format(msg, ex.Message), caption, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bRet
    End Function

End Class
End Namespace
