''' <summary>
''' Byte helpers for decoding: unsigned 16- and 32-bit reads at an offset with a byte-order flag,
''' and hex formatting of byte ranges. Reads past the end of the array or from Nothing give 0 rather
''' than an error, so 0 cannot be told apart from a real zero.
''' </summary>
Friend Module GlobalModule

    ''' <summary>
    ''' The two-argument form passes True, copying the bytes in their stored order.
    ''' </summary>
    Public Function ByteToUInt16(ByVal ibt As Byte(), ByVal offset As Integer) As UInt16
        Dim ui16 As UInt16
        ui16 = ByteToUInt16(ibt, offset, True)
        Return ui16
    End Function

    Public Function ByteToUInt32(ByVal ibt As Byte(), ByVal offset As Integer) As UInt32
        Dim ui32 As UInt32
        ui32 = ByteToUInt32(ibt, offset, True)
        Return ui32
    End Function

    ''' <summary>
    ''' BitConverter reads in the machine's byte order, and False reverses the pair. Example on a
    ''' little-endian machine: bytes 12 34 give 0x1234 with False and 0x3412 with True.
    ''' </summary>
    Public Function ByteToUInt16(ByVal ibt As Byte(), ByVal offset As Integer, ByVal eFlg As Boolean) As UInt16
        Dim result As UInt16
        Dim work As Byte() = New Byte(1) {}
        If Not IsNothing(ibt) Then
            If (offset + 2) <= ibt.Length Then
                If eFlg Then
                    work(0) = ibt(offset)
                    work(1) = ibt(offset + 1)
                Else
                    work(1) = ibt(offset)
                    work(0) = ibt(offset + 1)
                End If
                result = BitConverter.ToUInt16(work, 0)
            Else
                result = 0
            End If
        Else
            result = 0
        End If
        Return result
    End Function

    ''' <summary>
    ''' The same rule applies over four bytes: False copies byte i to position 3 - i, fully
    ''' reversing them.
    ''' </summary>
    Public Function ByteToUInt32(ByVal ibt As Byte(), ByVal offset As Integer, ByVal eFlg As Boolean) As UInt32
        Dim result As UInt32
        Dim work As Byte() = New Byte(3) {}
        If Not IsNothing(ibt) Then
            If (offset + 4) <= ibt.Length Then
                If eFlg Then
                    For i As Integer = 0 To 3
                        work(i) = ibt(offset + i)
                    Next
                Else
                    For i As Integer = 0 To 3
                        work(3 - i) = ibt(offset + i)
                    Next
                End If
                result = BitConverter.ToUInt32(work, 0)
            Else
                result = 0
            End If
        Else
            result = 0
        End If
        Return result
    End Function

    ''' <summary>
    ''' A len of zero or less means the whole array length, and output stops at the array end.
    ''' Example: bytes 0A FF 01 with startIdx 1 give "FF01".
    ''' </summary>
    Public Function ByteToHexStr(ByVal ibt As Byte(), Optional ByVal startIdx As Integer = 0, Optional ByVal len As Integer = -1) As String
        Dim length As Integer
        length = ibt.Length()
        Dim result As String = String.Empty
        If len > 0 Then
            length = len
        End If

        For i As Integer = 0 To length - 1
            If (i + startIdx) >= ibt.Length Then
                Exit For
            End If
            result += ibt(i + startIdx).ToString("X2", System.Globalization.CultureInfo.InvariantCulture)
        Next
        Return result
    End Function

End Module
