Namespace Trace.Data
    Public Enum SettingType
        TraceMode
        ModeSetting
        DataSetting
        SignalSetting
        SamplingSetting
        TriggerSetting
        GraphSetting
    End Enum

    ''' <summary>
    ''' [Single] is bracketed because Single is a keyword. Notdefined = -1 puts the first
    ''' real mode at 0.
    ''' </summary>
    Public Enum Modes
        Notdefined = -1
        [Single]
        Auto
        Roll
    End Enum

    ''' <summary>
    ''' Notdefined = -1 marks an unset target, so Parameter is 0.
    ''' </summary>
    Public Enum DataTarget
        Notdefined = -1
        Parameter
        Address
    End Enum

    Public Enum IOType
        Input
        Output
    End Enum

    Public Enum ChannelTypes
        Analog
        Digital
    End Enum

    Public Enum TriggerSrcType
        Analog
        Digital
        Trip
    End Enum

End Namespace
