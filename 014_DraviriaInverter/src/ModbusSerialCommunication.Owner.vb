''' <summary>The DTM the serial frames are built for (its device definition gives registers and sizes).</summary>
Partial Public Class ModbusSerialCommunication
    Private mFdtInterfaceImpl As FdtInterfaceImpl
End Class
