''' <summary>
''' The DTM the Modbus TCP frames are built for, and the command codes TransactionExecute selects
''' on. The codes are those DtmCommunication sends: BasicCommunication.Commands (1 to 21),
''' EzSQCommands (257 to 269) and InvTraceCommands (513 to 518); the others are refused.
''' </summary>
Partial Public Class ModbusTCPCommunication
    Private mFdtInterfaceImpl As FdtInterfaceImpl

    Friend Enum Commands As Short
        Unknown = 0
        SetData = 1
        GetData = 2
        SetCoilRevStart = 3
        SetCoilRevStop = 4
        SetCoilRunFwd = 5
        GetSPValue = 6
        GetSPFrequency = 7
        GetSPUpperLimitFrequency = 8
        GetSPLowerLimitFrequency = 9
        GetSoftLock = 10
        DataId = 11
        GetFrequency = 12
        SetFrequency = 13
        GetCtrlOrderSelected = 14
        GetAreaOrderSelected = 15
        GetInputPowerSelected = 16
        GetInputVoltageSelected = 17
        SetSPValue = 18
        GetReferenceVolt = 21
        EzsqDataBlockID = 257
        EzsqDLoadReady = 259
        EzsqDLoadReq = 260
        EzsqULoadReady = 261
        EzsqUpLoadReady = 262
        EzsqULoadReq = 263
        EzsqEeprom = 264
        EzsqInitData = 265
        EzsqEepromReq = 266
        EzsqAllClear = 267
        EzsqSetPassword = 268
        PrivateCmdTraceGetiTrcA = 513
        PrivateCmdTraceGetiTrcB = 514
        PrivateCmdTraceStartiTrcA = 515
        PrivateCmdTraceStartiTrcB = 516
        PrivateCmdTraceStopiTrc = 517
        PrivateCmdTraceReadiTrcSt = 518
    End Enum
End Class
