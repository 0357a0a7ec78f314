''' <summary>
''' Shows a progress dialog while a worker thread asks the online DTM tagged "Main" to run command
''' 4, then reports the outcome to the FDT container and to the user. The constructor creates the
''' window handle and starts the worker. The worker raises Stored from its Finally block, and
''' Completed marshals that result to the UI thread to update the label, stop the marquee and enable
''' OK. storedResult keeps the outcome after the dialog closes.
''' </summary>
<Global.System.Runtime.InteropServices.ComVisible(False)> _
Public Class InvStoreForm

    Private WithEvents mFdtInterfaceImpl As FdtInterfaceImpl = Nothing
    Private mInvokeId As String = String.Empty

    ''' <summary>
    ''' Set only in Completed, so it stays False until the worker has finished.
    ''' </summary>
    Public storedResult As Boolean = False

    Private Delegate Sub InvMemoryStored(ByVal success As Boolean)
    Private Event Stored(ByVal success As Boolean)

    Public Sub New(ByVal main As FdtInterfaceImpl, ByVal invokeId As String)

        mFdtInterfaceImpl = main
        mInvokeId = invokeId

        Me.InitializeComponent()

        Me.Text = My.Resources.Strings.FuncMenuInvSave
        Me.LabelStoring.Text = My.Resources.Strings.InvMemoryStoring
        ' OK stays disabled until Completed runs, so the dialog cannot be dismissed by it
        ' mid-store.
        Me.ButtonOK.Enabled = False

        Me.ProgressBarStoring.MarqueeAnimationSpeed = 100

        ' The window handle must exist before the worker can raise Stored.
        Dim formHandle As IntPtr = Me.Handle
        ' The store runs off the UI thread so the marquee keeps animating.
        Dim Thread_Storing As New Threading.Thread(AddressOf Me.MemoryStoreInverter)
        Thread_Storing.CurrentUICulture = My.Application.UICulture
        Thread_Storing.Start()

    End Sub

    Private Sub Completed(ByVal success As Boolean) Handles Me.Stored

        ' Stored is raised on the worker thread, so the method re-invokes itself on the UI thread
        ' before touching controls.
        If Me.InvokeRequired = True Then
            Me.Invoke(New InvMemoryStored(AddressOf Completed), success)
        Else
            Me.ButtonOK.Enabled = True

            If success = True Then
                Me.LabelStoring.Text = My.Resources.Strings.InvMemoryStored
            Else
                Me.LabelStoring.Text = My.Resources.Strings.InvMemoryStoredFailed
            End If

            Me.ProgressBarStoring.MarqueeAnimationSpeed = 0
            Me.ProgressBarStoring.Style = ProgressBarStyle.Blocks
            ' Filling a Blocks-style bar to Maximum shows a finished state for both outcomes.
            Me.ProgressBarStoring.Value = Me.ProgressBarStoring.Maximum

            storedResult = success
        End If

    End Sub

    ' ----------------------------------------------------------------------------
    '   Store Inverter
    ' ----------------------------------------------------------------------------
    Private Sub MemoryStoreInverter()
        Dim success As Boolean = False

        Try
            Dim dtm As DtmCommunication = Nothing
            ' If several entries carry the "Main" tag, the last one enumerated is used.
            For Each temp As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
                If (temp.Tag = "Main") Then
                    dtm = temp
                End If
            Next
            If mFdtInterfaceImpl.FdtContainer Is Nothing OrElse _
               (Not TypeOf mFdtInterfaceImpl.FdtContainer Is Jigfdt.Fdt100.IDtmEvents) Then
                ' Leaving here still runs Finally, so Stored(False) is raised and the dialog
                ' unlocks.
                Exit Sub
            End If

            Dim events As Jigfdt.Fdt100.IDtmEvents = mFdtInterfaceImpl.FdtContainer

            success = dtm.CommandRun(4)

            ' The host is told the call completed; the CommandRun result reaches only the dialog,
            ' through success.
            events.OnInvokedFunctionFinished(mInvokeId, True)

        Catch ex As Exception
            ' Errors from the failure notification are swallowed so Finally can still raise
            ' Stored.
            Try
                Dim host As Jigfdt.Fdt100.IDtmEvents = TryCast(mFdtInterfaceImpl.FdtContainer, Jigfdt.Fdt100.IDtmEvents)
                If host IsNot Nothing Then
                    host.OnInvokedFunctionFinished(mInvokeId, False)
                End If
            Catch
            End Try

        Finally
            ' Raised on every path, including the early exit and exceptions.
            RaiseEvent Stored(success)
        End Try

    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        Me.Close()
    End Sub

End Class
