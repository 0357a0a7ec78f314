Namespace Wizard.Forms
    ' The setting values of the drive parameters that the DriveInstruct page writes: the frequency
    ' source (A001), the run command source (A002) and the input terminal functions (C001 to C007).
    ' They are the values the device definitions (.isf ValueStrings) give these parameters.

    Public Enum EnumA001
        Volume = 0
        Analog_Input = 1
        [Operator] = 2
        Parameter = 2
        Modbus = 3
        [Option] = 4
        Pulse = 6
        EX_SQ = 7
        Calculated = 10
    End Enum

    Public Enum EnumA002
        Terminal = 1
        Selected = 2
    End Enum

    Public Enum EnumC001
        FW = 0
        RV = 1
        STA = 20
        STP = 21
        FR = 22
        no = 255
    End Enum
    Public Enum EnumC002
        FW = EnumC001.FW
        RV = EnumC001.RV
        STA = EnumC001.STA
        STP = EnumC001.STP
        FR = EnumC001.FR
        no = EnumC001.no
    End Enum
    Public Enum EnumC003
        FW = EnumC001.FW
        RV = EnumC001.RV
        STA = EnumC001.STA
        STP = EnumC001.STP
        FR = EnumC001.FR
        no = EnumC001.no
    End Enum
    Public Enum EnumC004
        FW = EnumC001.FW
        RV = EnumC001.RV
        STA = EnumC001.STA
        STP = EnumC001.STP
        FR = EnumC001.FR
        no = EnumC001.no
    End Enum
    Public Enum EnumC005
        FW = EnumC001.FW
        RV = EnumC001.RV
        STA = EnumC001.STA
        STP = EnumC001.STP
        FR = EnumC001.FR
        no = EnumC001.no
    End Enum
    Public Enum EnumC006
        FW = EnumC001.FW
        RV = EnumC001.RV
        STA = EnumC001.STA
        STP = EnumC001.STP
        FR = EnumC001.FR
        no = EnumC001.no
    End Enum
    Public Enum EnumC007
        FW = EnumC001.FW
        RV = EnumC001.RV
        STA = EnumC001.STA
        STP = EnumC001.STP
        FR = EnumC001.FR
        no = EnumC001.no
    End Enum
End Namespace
