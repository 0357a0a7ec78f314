Namespace Trace
    ''' <summary>The states of the trace screen named by the start/stop button (MainForm.ChangeState).</summary>
    Friend Enum DtmState
        Online = 1              ' idle, connected (STATE_IDLE)
        TraceProcForStart = 16  ' trace started, waiting for the trigger (STATE_TRACEPROC_WAIT_TRIGGER)
    End Enum
End Namespace
