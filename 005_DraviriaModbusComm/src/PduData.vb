''' <summary>
''' A Modbus request PDU being built: function code, then big-endian fields. ObjectCount is the
''' number of coils, registers or data bytes the reply is to carry.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class PduData
    Private mData As New List(Of Byte)
    Private mObjectCount As Integer

    Friend Property ObjectCount() As Integer
        Get
            Return mObjectCount
        End Get
        Set(ByVal value As Integer)
            mObjectCount = value
        End Set
    End Property

    Public Shared Operator +(ByVal pdu As PduData, ByVal value As Byte) As PduData
        pdu.mData.Add(value)
        Return pdu
    End Operator

    Public Shared Operator +(ByVal pdu As PduData, ByVal value As UInt16) As PduData
        pdu.mData.Add(CByte(value >> 8))
        pdu.mData.Add(CByte(value And &HFFUS))
        Return pdu
    End Operator

    ''' <summary>A single coil: "1" is sent as FF00, "0" as 0000.</summary>
    Public Shared Operator +(ByVal pdu As PduData, ByVal coil As Char) As PduData
        Return pdu + If(coil = "0"c, 0US, &HFF00US)
    End Operator

    ''' <summary>Coils "1"/"0", packed low bit first into (n+7)\8 bytes, the byte count the request gives.</summary>
    Public Shared Operator +(ByVal pdu As PduData, ByVal coils As Char()) As PduData
        Dim packed((coils.Length + 7) \ 8 - 1) As Byte
        For i As Integer = 0 To coils.Length - 1
            If coils(i) <> "0"c Then
                packed(i \ 8) = packed(i \ 8) Or CByte(1 << (i Mod 8))
            End If
        Next
        pdu.mData.AddRange(packed)
        Return pdu
    End Operator

    ''' <summary>Hex digits, two per byte: "0A1F" adds 0A, 1F.</summary>
    Public Shared Operator +(ByVal pdu As PduData, ByVal hex As String) As PduData
        For i As Integer = 0 To hex.Length \ 2 - 1
            pdu.mData.Add(Convert.ToByte(hex.Substring(i * 2, 2), 16))
        Next
        Return pdu
    End Operator

    ''' <summary>True when data(offset..offset+length-1) equals the same bytes of this PDU.</summary>
    Friend Function Compare(ByVal data As Byte(), ByVal offset As Integer, ByVal length As Integer) As Boolean
        If data.Length < offset + length OrElse mData.Count < offset + length Then
            Return False
        End If
        For i As Integer = offset To offset + length - 1
            If data(i) <> mData(i) Then
                Return False
            End If
        Next
        Return True
    End Function

    Friend Function ToArray() As Byte()
        Return mData.ToArray()
    End Function
End Class
