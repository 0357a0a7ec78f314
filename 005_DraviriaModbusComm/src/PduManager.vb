''' <summary>
''' Builds the request PDUs of the Modbus TCP channel and of the trace. Addresses come 1-based as
''' the XML gives them and are sent 0-based. Each returns False when a value cannot be sent.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend NotInheritable Class PduManager
    Private Sub New()
    End Sub

    Friend Shared Function MakePduReq_ReadCoils(ByVal pdu As PduData, ByVal startAddress As UInt16, ByVal quantity As UInt16) As Boolean
        If startAddress = 0 OrElse quantity = 0 Then Return False
        pdu = pdu + CByte(&H1) + CUShort(startAddress - 1) + quantity
        pdu.ObjectCount = quantity
        Return True
    End Function

    Friend Shared Function MakePduReq_ReadHoldingRegister(ByVal pdu As PduData, ByVal startAddress As UInt16, ByVal quantity As UInt16) As Boolean
        If startAddress = 0 OrElse quantity = 0 Then Return False
        pdu = pdu + CByte(&H3) + CUShort(startAddress - 1) + quantity
        pdu.ObjectCount = quantity
        Return True
    End Function

    Friend Shared Function MakePduReq_WriteSingleCoil(ByVal pdu As PduData, ByVal outputAddress As UInt16, ByVal value As UInt16) As Boolean
        If outputAddress = 0 Then Return False
        pdu = pdu + CByte(&H5) + CUShort(outputAddress - 1) + If(value = 0, "0"c, "1"c)
        Return True
    End Function

    Friend Shared Function MakePduReq_WriteSingleRegister(ByVal pdu As PduData, ByVal outputAddress As UInt16, ByVal value As UInt16) As Boolean
        If outputAddress = 0 Then Return False
        pdu = pdu + CByte(&H6) + CUShort(outputAddress - 1) + value
        Return True
    End Function

    Friend Shared Function MakePduReq_Diagnostics(ByVal pdu As PduData, ByVal subFunction As UInt16, ByVal data As String) As Boolean
        If data.Length Mod 2 <> 0 Then Return False
        pdu = pdu + CByte(&H8) + subFunction + data
        pdu.ObjectCount = data.Length \ 2
        Return True
    End Function

    ''' <summary>coilValues is a string of "0"/"1", one per coil.</summary>
    Friend Shared Function MakePduReq_WriteMultipleCoils(ByVal pdu As PduData, ByVal outputAddress As UInt16, ByVal coilValues As String) As Boolean
        If outputAddress = 0 OrElse coilValues.Length = 0 Then Return False
        pdu = pdu + CByte(&HF) + CUShort(outputAddress - 1) + CUShort(coilValues.Length) + CByte((coilValues.Length + 7) \ 8) + coilValues.ToCharArray()
        Return True
    End Function

    ''' <summary>registerValues holds four hex digits per register.</summary>
    Friend Shared Function MakePduReq_WriteMultipleRegisters(ByVal pdu As PduData, ByVal outputAddress As UInt16, ByVal registerValues As String) As Boolean
        If outputAddress = 0 OrElse registerValues.Length = 0 OrElse registerValues.Length Mod 4 <> 0 Then Return False
        pdu = pdu + CByte(&H10) + CUShort(outputAddress - 1) + CUShort(registerValues.Length \ 4) + CByte(registerValues.Length \ 2) + registerValues
        Return True
    End Function

    Friend Shared Function MakePduReq_EIT_ReadDeviceIdentification(ByVal pdu As PduData, ByVal readDeviceIdCode As Byte, ByVal objectId As Byte) As Boolean
        pdu = pdu + CByte(&H2B) + CByte(&HE) + readDeviceIdCode + objectId
        Return True
    End Function

    ''' <summary>Announces a program download of frameCount frames (function 0x64).</summary>
    Friend Shared Function MakePduReq_EzsqDownLoadReadyReq(ByVal pdu As PduData, ByVal requestCode As UInt16, ByVal frameCount As UInt32) As Boolean
        pdu = pdu + CByte(&H64) + requestCode + CUShort(frameCount >> 16) + CUShort(frameCount And &HFFFFUI)
        Return True
    End Function

    ''' <summary>One frame of program data, hex digits (function 0x41).</summary>
    Friend Shared Function MakePduReq_EzsqDownLoadRequestReq(ByVal pdu As PduData, ByVal programData As String) As Boolean
        If programData.Length Mod 2 <> 0 Then Return False
        pdu = pdu + CByte(&H41) + programData
        Return True
    End Function

    Friend Shared Function MakePduReq_EzsqUpLoadReadyReq(ByVal pdu As PduData, ByVal requestCode As UInt16) As Boolean
        pdu = pdu + CByte(&H42) + requestCode
        Return True
    End Function

    Friend Shared Function MakePduReq_EzsqUpLoadRequestReq(ByVal pdu As PduData, ByVal requestCode As UInt16) As Boolean
        pdu = pdu + CByte(&H43) + requestCode
        Return True
    End Function

    Friend Shared Function MakePduReq_EzsqEepromRequestReq(ByVal pdu As PduData, ByVal requestCode As UInt16, ByVal requestParam As UInt16) As Boolean
        pdu = pdu + CByte(&H46) + requestCode + requestParam
        Return True
    End Function

    ''' <summary>Password control 0 to 2 and a password of at most 8 bytes in hex (function 0x67).</summary>
    Friend Shared Function MakePduReq_EzsqPasswordSettingReq(ByVal pdu As PduData, ByVal pwCtrlCode As Byte, ByVal password As String) As Boolean
        If pwCtrlCode > 2 OrElse password.Length > 16 OrElse password.Length Mod 2 <> 0 Then Return False
        pdu = pdu + CByte(&H67) + pwCtrlCode + CByte(password.Length \ 2) + password
        Return True
    End Function

    ''' <summary>Asks for trace data (function 0x69); the reply is 69, length, reserve, flags, data.</summary>
    Friend Shared Function MakePduReq_TraceGetTraceData(ByVal pdu As PduData, ByVal mode As Byte, ByVal readLength As UInt16, ByVal reserve As Byte) As Boolean
        pdu = pdu + CByte(&H69) + mode + readLength + reserve
        Return True
    End Function

    ''' <summary>Deletes length bytes of trace data read before (function 0x6A); the reply is 6A 00.</summary>
    Friend Shared Function MakePduReq_TraceDeleteTraceData(ByVal pdu As PduData, ByVal readLength As UInt16) As Boolean
        pdu = pdu + CByte(&H6A) + readLength
        Return True
    End Function
End Class
