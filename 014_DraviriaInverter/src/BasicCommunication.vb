' Declares the abstract contract for an inverter communication channel and the numeric command ids
' it exchanges. Concrete subclasses supply connection, disconnection, response decoding, request
' building and cancellation, and all of these except the decode-response functions take a string
' invoke id. Transaction requests carry a command, an address and one to five data strings plus a
' callback, and each returns a string. Command ids fall into separate numeric blocks: the base
' Commands stay below 256, and the EzSQ, trace and safety families each start one above their
' offset constant.
Imports System.Runtime.InteropServices

''' <summary>
''' ComVisible(False) hides this class from COM clients even when the assembly exposes its public
''' types to COM.
''' </summary>
<ComVisible(False)> _
Public MustInherit Class BasicCommunication

#Region " Execute command Protocol "

#End Region

#Region "Const Values"
    '******Execute command Protocol*********
    Public Const EzSQCommandOffsets As Int16 = 256
    ''' <summary>
    ''' The trace block: InvTraceCommands runs from 513 (this offset + 1) to 518. Like the other
    ''' offsets, it keeps family ids clear of the base Commands, whose values stop at 21.
    ''' </summary>
    Public Const InvTraceCommandOffsets As Int16 = 512
    ''' <summary>
    ''' The safety block: EnumInvSafetyCommands.SafetyCmd is 769, which is this offset + 1.
    ''' </summary>
    Public Const InvSafetyCommandOffsets As Int16 = 768

#End Region

#Region "Enum Type"

    ''' <summary>
    ''' Command Satatus.
    ''' </summary>
    <ComVisible(False)> _
   Public Enum CommandStatus As Int16
        ''' <summary>
        ''' ng is the only negative status. non is 0, so a newly declared CommandStatus variable
        ''' starts as non.
        ''' </summary>
        ng = -1
        non = 0
        run = 1
        cancel = 2
        success = 3
    End Enum

    ''' <summary>
    ''' Command type id.
    ''' </summary>
    <ComVisible(False)> _
    Public Enum Commands As Int16
        '0 is not used.
        SetData = 1
        GetData = 2
        Reset = 3
        Eeprom = 4
        DrivingRun = 5
        GetRunStatus = 6
        GetInputStatus = 7
        GetOutputStatus = 8
        GetAlarmStatus = 9
        GetSoftLock = 10
        ''' <summary>
        ''' Its value 21 is one past SetEepromData and not next to GetSoftLock, so declaration order
        ''' differs from numeric order. A new base command would take 22 and has to stay below
        ''' EzSQCommandOffsets (256) to avoid the EzSQ block.
        ''' </summary>
        GetSoftLockSecond = 21
        GetTripPoint = 11
        GetFrequency = 12
        SetFrequency = 13
        GetTypeCode = 14
        GetRegionCode = 15
        GetPower = 16
        GetVolt = 17
        GetAddressData = 18
        'add 2005/06/02
        GetEepromData = 19
        SetEepromData = 20
    End Enum


    ''' <summary>
    ''' Command type id for Ez_Sq and Iptm
    ''' </summary>
    <ComVisible(False)> _
    Public Enum EzSQCommands As Int16
        ''' <summary>
        ''' Starts at EzSQCommandOffsets + 1 and rises by one per member up to 269.
        ''' </summary>
        SetConnect = 257
        GetMonitorData = 258
        DownLoadReady = 259
        DownLoadReq = 260
        DownLoadCancel = 261
        UpLoadReady = 262
        UpLoadReq = 263
        ProgramRunReq = 264
        BreakPointReq = 265
        EepromReq = 266
        GetValiable = 267
        SetPassword = 268
        'add 2006/02/10 Iw/Iq Support
        Get5TaskStatus = 269
    End Enum
    ''' <summary>
    ''' Inverter Run Types.
    ''' </summary>
    <ComVisible(False)> _
Public Enum RunTypes As Int16
        RunFW = 1
        RunRV = 2
        RunStop = 3
    End Enum
    ''' <summary>
    ''' Eeprom Data Types
    ''' </summary>
    <ComVisible(False)> _
Public Enum EepromDataTypes As Int16
        EepromAll = 1
        EepromData = 2
    End Enum

    ''' <summary>
    ''' Eeprom Request Types
    ''' </summary>
    <ComVisible(False)> _
Public Enum EepromReqTypes As Int16
        ''' <summary>
        ''' Unlike EepromDataTypes, this enum starts at 0, so EepromLoad is also the value of an
        ''' unassigned variable of this type.
        ''' </summary>
        EepromLoad = 0
        EepromSave = 1
        EepromClear = 2
    End Enum
    ''' <summary>
    ''' Break Pointer Request Types
    ''' </summary>
    <ComVisible(False)> _
Public Enum BreakPointReqTypes As Int16
        BreakPointSet = 1
        BreakPointCancel = 2
        BreakPointGet = 3
    End Enum
    ''' <summary>
    ''' Program Run Request type.
    ''' </summary>
    <ComVisible(False)> _
Public Enum ProgramRunReqTypes As Int16
        ''' <summary>
        ''' ProgramStop is 0, which is also what an unassigned ProgramRunReqTypes variable holds.
        ''' </summary>
        ProgramStop = 0
        ProgramRun = 1
        ProgramContinue = 2
        ProgramSingleStep = 3
        ProgramStepOver = 4
        ProgramStepOut = 5
        ProgramStopCheck = 6
    End Enum

    ''' <summary>
    ''' Set Passwaord Types
    ''' </summary>
    <ComVisible(False)> _
Public Enum SetPasswordTypes As Int16
        GetStatus = 0
        SetPassword = 1
        ReleasePassword = 2
    End Enum
    ''' <summary>
    ''' Password setting status types
    ''' </summary>
    <ComVisible(False)> _
Public Enum PasswordStatusTypes As Int16
        Non = 0
        Setting = 1
    End Enum

    Public Enum InvTraceCommands As Int16
        GetiTrcA = 513
        GetiTrcB = 514
        StartiTrcA = 515
        StartiTrcB = 516
        StopiTrc = 517
        ReadiTrcSt = 518
    End Enum

    Public Enum EnumInvSafetyCommands As Int16
        SafetyCmd = 769
    End Enum

    ''' <summary>
    ''' Stored as a Byte, so every value must fit in 0 to 255. trace takes &amp;HFF, the top of that
    ''' range, instead of following safety at 4.
    ''' </summary>
    Public Enum EnumPrivateDataType As Byte
        modbus = &H1
        ezsq = &H2
        safety = &H3
        trace = &HFF
    End Enum

#End Region

#Region "Property"

    Public MustOverride Property Tag() As String

    Public MustOverride Property Address() As String
    ''' <summary>
    ''' Read/Write communication Reference.
    ''' </summary>
    Public MustOverride Property CommunicationReference() As String

    ''' <summary>
    ''' protocol identifier.
    ''' </summary>
    Public MustOverride ReadOnly Property ProtocolId() As String

    Public MustOverride Property Online() As Boolean

    Public MustOverride ReadOnly Property TransmittingInvokeId() As String

    Public MustOverride ReadOnly Property DownUPDataSize() As Int16

    Public MustOverride ReadOnly Property StatusInterval() As Int16

    ''' <summary>
    ''' Because it is both Friend and MustOverride, only a class in this assembly can override it,
    ''' so concrete subclasses can only be declared here. Through the base type, the value can be
    ''' set but never read.
    ''' </summary>
    Friend MustOverride WriteOnly Property SchemaPath() As String

#End Region

#Region "Protocol"
#Region "Connection Protocol"
    ''' <summary>
    ''' Only a Boolean comes back. The callback interface, invoke id and system tag are all handed
    ''' to the implementation.
    ''' </summary>
    Public MustOverride Function Connect(ByVal callBack As Jigfdt.Fdt100.IFdtCommunicationEvents, _
                                         ByVal invokeId As String, _
                                         ByVal systemtag As String) As Boolean

    Public MustOverride Function Disconnect(ByVal invokeId As String) As Boolean

    ''' <summary>
    ''' Connection response.
    ''' </summary>
    Public MustOverride Function DecodeConnectResponce(ByVal response As String, ByRef comError As CommunicationResult) As Boolean

    ''' <summary>
    ''' Like DecodeConnectResponce, it reports success as the return value and fills comError
    ''' through ByRef with the detailed result.
    ''' </summary>
    Public MustOverride Function DecodeDisconnectResponce(ByVal response As String, ByRef comError As CommunicationResult) As Boolean

#End Region
#Region "Transaction Protocol"

    ''' <summary>
    ''' This is a Sub, so the decoded result cannot come back as a return value. The invoke id tells
    ''' the implementation which request the response answers.
    ''' </summary>
    Public MustOverride Sub DecodeTransactionResponce(ByVal invokeId As String, ByVal response As String)

    ''' <summary>
    ''' Make Inv communication command string.
    ''' </summary>
    Public MustOverride Function TransactionRequest(ByVal invokeId As String, _
                                                     ByVal cmdText As String, _
                                                     ByVal adrsText As String, _
                                                     ByVal dataText As String, _
                                                     ByVal callBack As DtmCommunication.callbackFunction) As String

    ''' <summary>
    ''' Make Inv communication command string.
    ''' </summary>
    Public MustOverride Function TransactionRequest(ByVal invokeId As String, _
                                                     ByVal cmdText As String, _
                                                     ByVal adrsText As String, _
                                                     ByVal dataText As String, _
                                                     ByVal dataText2 As String, _
                                                     ByVal callBack As DtmCommunication.callbackFunction) As String

    ''' <summary>
    ''' Make Inv communication command string.
    ''' </summary>
    Public MustOverride Function TransactionRequest(ByVal invokeId As String, _
                                                     ByVal cmdText As String, _
                                                     ByVal adrsText As String, _
                                                     ByVal dataText As String, _
                                                     ByVal dataText2 As String, _
                                                     ByVal dataText3 As String, _
                                                     ByVal callBack As DtmCommunication.callbackFunction) As String

    ''' <summary>
    ''' Make Inv communication command string.
    ''' </summary>
    Public MustOverride Function TransactionRequest(ByVal invokeId As String, _
                                                     ByVal cmdText As String, _
                                                     ByVal adrsText As String, _
                                                     ByVal dataText As String, _
                                                     ByVal dataText2 As String, _
                                                     ByVal dataText3 As String, _
                                                     ByVal dataText4 As String, _
                                                     ByVal callBack As DtmCommunication.callbackFunction) As String

    ''' <summary>
    ''' Make Inv communication command string.
    ''' </summary>
    Public MustOverride Function TransactionRequest(ByVal invokeId As String, _
                                                     ByVal cmdText As String, _
                                                     ByVal adrsText As String, _
                                                     ByVal dataText As String, _
                                                     ByVal dataText2 As String, _
                                                     ByVal dataText3 As String, _
                                                     ByVal dataText4 As String, _
                                                     ByVal dataText5 As String, _
                                                     ByVal callBack As DtmCommunication.callbackFunction) As String


    ''' <summary>
    ''' Cancels by invoke id, the same kind of key passed to TransactionRequest, and reports the
    ''' outcome as a Boolean.
    ''' </summary>
    Public MustOverride Function TransactionCancel(ByVal invokeId As String) As Boolean

#End Region

#End Region

End Class
