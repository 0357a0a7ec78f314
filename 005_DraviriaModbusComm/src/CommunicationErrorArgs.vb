''' <summary>
''' The communication errors of a channel; MakeCommErrResponse writes the member name into the
''' CommunicationError element.
''' </summary>
Friend Enum CommunicationErrorArgs
    BusyError
    CommunicationDisconnected
    CommunicationError
    CommunicationFailed
    ConnectionLost
    DeviceBusy
    DeviceCommunicationError
    DeviceDisconnected
    DeviceTimeout
    HardwareSpecificError
    InvalidResponse
    InvalidTarget
    NoResponse
    ReceiveFrameInvalid
    ResourceBusy
    TimeOutError
    UnsupportedMessageReceivedFromDevice
End Enum
