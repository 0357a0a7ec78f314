' Runs a framed request/reply exchange with a device over a Windows serial port through kernel32
' calls. COM_Open configures the port, Command sends one request and returns a checked reply, and
' COM_Close releases the handle. A request is a five-byte header followed by a text block: SubSend
' writes the header, waits for a one-byte ACK, then writes the text. SubRecv collects a five-byte
' header that starts with ACK, answers it with an ACK byte, then collects the text block whose
' length the header gives. The handle hSerialPort, with -1 meaning no open port, and the
' mVirtualOpened flag are the state these calls share, so calls go COM_Open, then Command as often
' as needed, then COM_Close.
Option Strict Off
Option Explicit On

Imports Jigfdt.Fdt100

''' <summary>
''' Holds one serial link per instance; the handle and the virtual-open flag are instance state, so
''' two instances opening the same COM number contend for the port, because CreateFile is called
''' with share mode 0.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class Connection


#Region "Communicate Function"


    '
    'commuication info

    <System.Runtime.InteropServices.ComVisible(False)> _
    Structure DCB
        ''' <summary>
        ''' Mirrors the Win32 DCB layout field by field so GetCommState/SetCommState can fill it by
        ''' reference; field order and sizes must not change or the marshalled structure no longer
        ''' matches.
        ''' </summary>
        Dim DCBlength As Integer
        Dim BaudRate As Integer
        ''' <summary>
        ''' All the Win32 DCB flag bits are packed in this one integer; COM_Open overwrites it whole
        ''' instead of setting single bits.
        ''' </summary>
        Dim fBitFields As Integer
        Dim wReserved As Short
        Dim XonLim As Short
        Dim XoffLim As Short
        Dim ByteSize As Byte
        Dim Parity As Byte
        Dim StopBits As Byte
        Dim XonChar As Byte
        Dim XoffChar As Byte
        Dim ErrorChar As Byte
        Dim EofChar As Byte
        Dim EvtChar As Byte
        Dim wReserved1 As Short
    End Structure

    ''' <summary>
    ''' Mirrors Win32 COMMTIMEOUTS; under Win32 rules a ReadFile waits at most multiplier times the
    ''' bytes requested plus the constant.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Structure COMMTIMEOUTS
        Dim ReadIntervalTimeout As Integer
        Dim ReadTotalTimeoutMultiplier As Integer
        Dim ReadTotalTimeoutConstant As Integer
        Dim WriteTotalTimeoutMultiplier As Integer
        Dim WriteTotalTimeoutConstant As Integer
    End Structure

    '
    'error code

    <System.Runtime.InteropServices.ComVisible(False)> _
    Public Enum CommErrorCode As Integer
        ''' <summary>
        ''' Returned through the errstatus argument of Command, SubSend and SubRecv; 1xx values come
        ''' from the header-send phase and 2xx values from the receive phase.
        ''' </summary>
        NoError = 0  'no error
        ''' <summary>
        ''' Set by SubSend when COM_Open ran with COM number 0, so no bytes go out but callers still
        ''' see a failure code.
        ''' </summary>
        VirtualOpen = 10 'operation is only simulated , because COM_Open is not called.
        '
        'tx
        TxHedResNak = 101 'nak is tx response
        ''' <summary>
        ''' Raised when no ACK or NAK byte arrives within TIME_OUT1 after the header is written.
        ''' </summary>
        TxHedResTimeout = 102 'timeout for tx response
        '
        'rx
        RxHedNak = 201 'nak is rx header
        ''' <summary>
        ''' Raised when fewer than five header bytes arrive within TIME_OUT2.
        ''' </summary>
        RxHedTimeout = 202 'timeout for rx header
        ''' <summary>
        ''' Raised when five bytes arrived by the timeout but the first is not ACK.
        ''' </summary>
        RxHedUnknown = 203 'unknown data for rx header
        RxHedBccError = 204 'information field of rx header is error
        ''' <summary>
        ''' Command raises this when byte 1 of the received header is not zero.
        ''' </summary>
        RxHedStatusIncorrect = 205 'information field of rx header is error
        RxDataTimeout = 206 'timeout for rx data
        ''' <summary>
        ''' Raised by Command when the text length disagrees with the header size, and by SubRecv
        ''' when more bytes arrive than its buffer holds.
        ''' </summary>
        RxDataSizeMissmatch = 207 'received data size and information field size is missmatch
        RxDataBccError = 208 'information field of rx data is error
    End Enum

#End Region

    ''' <summary>
    ''' Win32 event-mask bits for SetCommMask and WaitCommEvent; each is a separate bit so they can
    ''' be combined with Or.
    ''' </summary>
    Public Const EV_RXCHAR As Integer = &H1
    Public Const EV_RXFLAG As Integer = &H2
    Public Const EV_TXEMPTY As Integer = &H4
    Public Const EV_CTS As Integer = &H8
    Public Const EV_DSR As Integer = &H10
    Public Const EV_RLSD As Integer = &H20
    Public Const EV_BREAK As Integer = &H40
    Public Const EV_ERR As Integer = &H80
    Public Const EV_RING As Integer = &H100
    Public Const EV_PERR As Integer = &H200
    Public Const EV_RX80FULL As Integer = &H400
    Public Const EV_EVENT1 As Integer = &H800
    Public Const EV_EVENT2 As Integer = &H1000

    ''' <summary>
    ''' Win32 PurgeComm flags; abort and clear bits may be combined with Or.
    ''' </summary>
    Public Const PURGE_TXABORT As Integer = &H1
    Public Const PURGE_RXABORT As Integer = &H2
    Public Const PURGE_TXCLEAR As Integer = &H4
    Public Const PURGE_RXCLEAR As Integer = &H8

    ''' <summary>
    ''' Function codes for EscapeCommFunction; these are plain values, not bits, so pass one at a
    ''' time.
    ''' </summary>
    Public Const SETXOFF As Integer = 1
    Public Const SETXON As Integer = 2
    Public Const SETRTS As Integer = 3
    Public Const CLRRTS As Integer = 4
    Public Const SETDTR As Integer = 5
    Public Const CLRDTR As Integer = 6
    Public Const RESETDEV As Integer = 7
    Public Const SETBREAK As Integer = 8
    Public Const CLRBREAK As Integer = 9

    ''' <summary>
    ''' Wait limits in milliseconds, compared against timeGetTime differences: TIME_OUT1 bounds the
    ''' wait for the header ACK in SubSend.
    ''' </summary>
    Public Const TIME_OUT1 As Integer = 200  'Code2 Wait
    ''' <summary>
    ''' Bounds the wait for the full five-byte reply header in SubRecv.
    ''' </summary>
    Public Const TIME_OUT2 As Integer = 1200 'Sync Wait + Code2
    ''' <summary>
    ''' Base allowance for the reply text in SubRecv; the transfer time of the expected byte count
    ''' is added on top.
    ''' </summary>
    Public Const TIME_OUT3 As Integer = 2200 '2 Ack Wait + Ack + Sync Wait + Code2

    ''' <summary>
    ''' First byte of an outgoing header; SendDataCheck rejects any header that does not start with
    ''' it.
    ''' </summary>
    Public Const CD_SOH As Byte = &H1
    ''' <summary>
    ''' First byte of every text block in both directions.
    ''' </summary>
    Public Const CD_STX As Byte = 2     '<text>
    ''' <summary>
    ''' Sent by the device as a lone byte to accept a header, and as the first byte of a reply
    ''' header; SubRecv also sends it back after the reply header.
    ''' </summary>
    Public Const CD_ACK As Byte = 6     '<ACK+SOH>
    ''' <summary>
    ''' A lone NAK after the header makes SubSend fail with TxHedResNak; a NAK as the first reply
    ''' byte makes SubRecv fail with RxHedNak.
    ''' </summary>
    Public Const CD_NAK As Byte = 21    '<NAK+SOH>

    ''' <summary>
    ''' Command byte placed at header index 1; CommandCheck accepts exactly the codes in this list
    ''' and rejects any other byte.
    ''' </summary>
    Public Const CMD_EXTERNAL_COPY As Byte = &H1
    Public Const CMD_EXTERNAL_READ As Byte = &H5
    Public Const CMD_BUFFER_STORE As Byte = &HF
    Public Const CMD_COPY As Byte = &H21
    Public Const CMD_READ As Byte = &H22
    Public Const CMD_SRW_REPORT As Byte = &H23
    Public Const CMD_SRW_DISPLAY As Byte = &H24
    Public Const CMD_OPE_REPORT As Byte = &H33
    Public Const CMD_OPE_DISPLAY As Byte = &H34
    Public Const CMD_DL_STRT As Byte = &H40
    Public Const CMD_DL_REQ As Byte = &H41
    Public Const CMD_UL_STRT As Byte = &H42
    Public Const CMD_UL_REQ As Byte = &H43
    Public Const CMD_BP_SET As Byte = &H44
    Public Const CMD_PRG_REQ As Byte = &H45
    Public Const CMD_EPR_REQ As Byte = &H46
    Public Const CMD_INFO_REQ As Byte = &H47
    Public Const CMD_DL_STP As Byte = &H48
    Public Const CMD_MT_INF As Byte = &H49
    Public Const CMD_COM_SET As Byte = &H4A
    Public Const CMD_PROG_PASSWORD As Byte = &H4B
    Public Const CMD_PROG_STATUS_GET As Byte = &H4C


    ''' <summary>
    ''' Key bit flags; each is a distinct bit in a 16-bit value, so a set of pressed keys is their
    ''' Or.
    ''' </summary>
    Public Const KEY_FORWARD As Short = &H1
    Public Const KEY_REVERSE As Short = &H2
    Public Const KEY_STOP As Short = &H4
    Public Const KEY_RUN As Short = &H8
    Public Const KEY_MONITOR As Short = &H100
    Public Const KEY_FUNCTION As Short = &H200
    Public Const KEY_STORE As Short = &H400
    Public Const KEY_RIGHT As Short = &H800
    Public Const KEY_UP As Short = &H1000
    Public Const KEY_DOWN As Short = &H2000
    Public Const KEY_LEFT As Short = &H4000

    '　LED色指定 SRWタイプ
    Public Const LED_SRW_RUNKEY As Byte = 2         'ＲＵＮ−ＬＥＤ
    ''' <summary>
    ''' Bit flags for the SRW display type; they fit in one byte and combine with Or.
    ''' </summary>
    Public Const LED_SRW_PRG As Byte = 16           'ＰＲＧ−ＬＥＤ
    Public Const LED_SRW_RUN As Byte = 64           'ＲＵＮ−ＬＥＤ
    Public Const LED_SRW_ALARM As Byte = 128        'ＡＬＭ−ＬＥＤ

    '　LED色指定 OPEタイプ
    Public Const LED_OPE_VR As Short = 1            'ポテンショメーター
    Public Const LED_OPE_RUNKEY As Short = 2        'ＲＵＮキーＬＥＤ
    Public Const LED_OPE_PRG As Short = 16          'ＰＲＧ−Ｌｅｄ
    Public Const LED_OPE_RUN As Short = 64          'ＲＵＮ−ＬＥＤ
    Public Const LED_OPE_ALARM As Short = 128       'ＡＬＭ−ＬＥＤ
    Public Const LED_OPE_PERCENT As Short = 256     '%−ＬＥＤ
    Public Const LED_OPE_AMPERE As Short = 512      'Ａ−ＬＥＤ
    Public Const LED_OPE_VOLT As Short = 1024       'Ｖ−ＬＥＤ
    Public Const LED_OPE_HERTZ As Short = 2048      'Ｈｚ−Ｌｅｄ

    ''' <summary>
    ''' CreateFile access and open flags; GENERIC_READ has only the top bit set, so as a signed
    ''' Integer it is negative.
    ''' </summary>
    Public Const GENERIC_READ As Integer = &H80000000
    Public Const GENERIC_WRITE As Integer = &H40000000
    Public Const OPEN_EXISTING As Integer = 3
    Public Const FILE_ATTRIBUTE_NORMAL As Integer = &H80

    ''' <summary>
    ''' Zero values for the DCB parity and stop-bit fields; COM_Open uses only ONESTOPBIT and writes
    ''' parity as a literal.
    ''' </summary>
    Public Const NOPARITY As Integer = 0
    Public Const ONESTOPBIT As Integer = 0
    Public Const RETRY_COUNT As Integer = 3

    ''' <summary>
    ''' Raw Win32 handle to the open port; -1 means no port, and COM_Open, COM_Close, COM_Status and
    ''' COM_Reset all test for that value.
    ''' </summary>
    Public hSerialPort As IntPtr

    ''' <summary>
    ''' Channel reference kept beside the link state; nothing in this class assigns or reads it.
    ''' </summary>
    Private mIChannel As IChannel

    ''' <summary>
    ''' These Friend properties only store and return the private fields at the end of the class,
    ''' with no checks.
    ''' </summary>
    Friend Property DeviceSystemTag() As String
        Get
            Return mDeviceSystemTag
        End Get
        Set(ByVal Value As String)
            mDeviceSystemTag = Value
        End Set
    End Property

    Friend Property FdtCommunicationEvents() As IFdtCommunicationEvents
        Get
            Return mIFdtCommunicationEvents
        End Get
        Set(ByVal Value As IFdtCommunicationEvents)
            mIFdtCommunicationEvents = Value
        End Set
    End Property

    Friend Property SlaveAddress() As String
        Get
            Return mSlaveAddress
        End Get
        Set(ByVal Value As String)
            mSlaveAddress = Value
        End Set
    End Property

    ''' <summary>
    ''' Has no setter here, so it returns whatever mCommunicationReference holds.
    ''' </summary>
    Friend ReadOnly Property CommunicationReference() As String
        Get
            Return mCommunicationReference
        End Get
    End Property

#Region "communicate subroutines"

    'cls connection
    Public Function COM_Open() As Boolean
        ' Any handle still open is closed first, so calling COM_Open twice does not leave two
        ' handles.
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "COM_Open hSerialPort:" + hSerialPort.ToString)
        Dim chk As Boolean
        If hSerialPort.ToInt32 <> -1 Then
            chk = COM_Close()
            If chk = False Then
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, "COM_Close error")
            End If
        End If
        ' COM number 0 takes no port at all: the link is marked virtually open and reported as
        ' success, and later sends fail with VirtualOpen.
        If (mFdtInterfaceImpl.ComNo = 0) Then
            mVirtualOpened = True
            COM_Open = True
            Exit Function
        End If
        Dim commDcb As DCB, tout As COMMTIMEOUTS
        Dim comport As String
        mVirtualOpened = False
        ' Builds the device name from the COM number, for example 3 gives COM3 and 12 gives
        ' \\.\COM12; Win32 only opens ports numbered 10 and above through the \\.\ device prefix.
        comport = "COM" & mFdtInterfaceImpl.ComNo
        If mFdtInterfaceImpl.ComNo >= 10 Then
            comport = "\\.\" & comport
        End If
        ' Share mode 0 asks for exclusive access, so this fails while another process has the
        ' port; OPEN_EXISTING keeps CreateFile from creating a file under that name.
        hSerialPort = CreateFile(comport, GENERIC_READ Or GENERIC_WRITE, 0, IntPtr.Zero, OPEN_EXISTING, FILE_ATTRIBUTE_NORMAL, IntPtr.Zero)
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "CreateFile com:" + comport.ToString)
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "hSerialPort:" + hSerialPort.ToString)
        If hSerialPort.ToInt32 = -1 Then
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, "COM_Open:CreateFile error")
            Return False
        End If
        '
        'set communication condition
        chk = GetCommState(hSerialPort, commDcb)
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "GetCommState rtn:" + chk.ToString)
        If chk = False Then
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, "COM_Open:GetCommState error")
            chk = COM_Close()
            ' Each failure path closes the handle and leaves hSerialPort at -1, so COM_Status then
            ' reports the port closed.
            hSerialPort = -1
            COM_Open = False
            Exit Function
        End If

        ' 4800 baud with 8 data bits, parity and one stop bit gives 11 bit times per byte, the
        ' figure SubRecv uses to size its text timeout.
        commDcb.BaudRate = 4800
        commDcb.ByteSize = 8
        commDcb.Parity = 2
        commDcb.StopBits = ONESTOPBIT
        commDcb.fBitFields = 4113

        chk = SetCommState(hSerialPort, commDcb)
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "SetCommState rtn:" + chk.ToString)
        If chk = False Then
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, "COM_Open:SetCommState error")
            chk = COM_Close()
            hSerialPort = -1
            COM_Open = False
            Exit Function
        End If
        '
        'set timeout interval
        chk = GetCommTimeouts(hSerialPort, tout)
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "GetCommTimeouts rtn:" + chk.ToString)
        If chk = False Then
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, "COM_Open:GetCommTimeouts error")
            chk = COM_Close()
            hSerialPort = -1
            COM_Open = False
            Exit Function
        End If

        ' Every limit is 100 ms, so one single-byte ReadFile returns after about 200 ms at most
        ' with zero bytes; the polling loops in SubSend and SubRecv depend on this so they can
        ' check their own clocks between reads.
        tout.ReadIntervalTimeout = 100
        tout.ReadTotalTimeoutConstant = 100
        tout.ReadTotalTimeoutMultiplier = 100
        tout.WriteTotalTimeoutConstant = 100
        tout.WriteTotalTimeoutMultiplier = 100
        chk = SetCommTimeouts(hSerialPort, tout)
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "SetCommTimeouts rtn:" + chk.ToString)
        If chk = False Then
            SharedResource.trace.TraceEvent(TraceEventType.Error, 0, "COM_Open:SetCommTimeouts error")
            chk = COM_Close()
            hSerialPort = -1
            COM_Open = False
            Exit Function
        End If
        COM_Open = True
    End Function
    ''' <summary>
    ''' Returns True only when no handle is held and False otherwise; it never touches the port or
    ''' its buffers.
    ''' </summary>
    Public Function COM_Reset() As Boolean
        If hSerialPort.ToInt32 = -1 Then
            COM_Reset = True
        End If
    End Function
    ''' <summary>
    ''' Reports the link usable when a real handle is held or when COM_Open took the virtual path
    ''' for COM number 0.
    ''' </summary>
    Public Function COM_Status() As Boolean
        If hSerialPort.ToInt32 <> -1 Then
            COM_Status = True
        ElseIf mVirtualOpened Then
            COM_Status = True
        Else
            COM_Status = False
        End If
    End Function
    ''' <summary>
    ''' Closing with no handle succeeds and also clears the virtual-open flag, so this is the way
    ''' out of virtual mode.
    ''' </summary>
    Public Function COM_Close() As Boolean
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "COM_Close")
        If hSerialPort.ToInt32 = -1 Then
            COM_Close = True
            mVirtualOpened = False
            Exit Function
        End If
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "CloseHandle(" + hSerialPort.ToString + ")")
        Dim rtn As Boolean
        rtn = CloseHandle(hSerialPort)

        ' The handle is set to -1 even when CloseHandle fails, so this instance never reuses a
        ' handle it tried to release.
        hSerialPort = -1

        COM_Close = rtn
    End Function
    'chk command
    Public Function CommandCheck(ByRef cmd As Byte) As Boolean
        Select Case cmd
            Case CMD_EXTERNAL_COPY
                CommandCheck = True
            Case CMD_EXTERNAL_READ
                CommandCheck = True
            Case CMD_BUFFER_STORE
                CommandCheck = True
            Case CMD_COPY
                CommandCheck = True
            Case CMD_READ
                CommandCheck = True
            Case CMD_DL_STRT
                CommandCheck = True
            Case CMD_DL_REQ
                CommandCheck = True
            Case CMD_UL_STRT
                CommandCheck = True
            Case CMD_UL_REQ
                CommandCheck = True
            Case CMD_BP_SET
                CommandCheck = True
            Case CMD_PRG_REQ
                CommandCheck = True
            Case CMD_EPR_REQ
                CommandCheck = True
            Case CMD_INFO_REQ
                CommandCheck = True
            Case CMD_DL_STP
                CommandCheck = True
            Case CMD_MT_INF
                CommandCheck = True
            Case CMD_COM_SET
                CommandCheck = True
            Case CMD_PROG_PASSWORD
                CommandCheck = True
            Case CMD_PROG_STATUS_GET
                CommandCheck = True
            Case CMD_SRW_REPORT
                CommandCheck = True
            Case CMD_SRW_DISPLAY
                CommandCheck = True
            Case CMD_OPE_REPORT
                CommandCheck = True
            Case CMD_OPE_DISPLAY
                CommandCheck = True
            Case Else
                CommandCheck = False
        End Select
    End Function

    'chk send data
    Public Function SendDataCheck(ByRef hedData() As Byte, ByRef txtData() As Byte) As Boolean
        ' Validates a request before sending, with the same layout Command sends: header SOH,
        ' command, 16-bit text size, XOR of bytes 1 to 3; text STX, size bytes, XOR of those
        ' bytes.
        Dim chk As Byte
        Dim idx, txtsize As Integer

        If Not IsNothing(hedData) And hedData.Length <> 5 Then
            SendDataCheck = False
            Exit Function
        End If
        If hedData(0) <> CD_SOH Then
            SendDataCheck = False
            Exit Function
        End If
        If Not CommandCheck(hedData(1)) Then
            SendDataCheck = False
            Exit Function
        End If
        chk = 0
        ' Example: header 01 22 02 00 needs check byte 22 xor 02 xor 00 = 20 at index 4.
        For idx = 1 To 3
            chk = (chk Xor hedData(idx))
        Next
        If chk <> hedData(4) Then
            SendDataCheck = False
            Exit Function
        End If
        ' The size is read from header bytes 2 and 3, low byte first, and the text must be two
        ' bytes longer, for STX and the check byte.
        txtsize = ByteToInt16(hedData, 2)
        If Not IsNothing(txtData) And txtData.Length <> txtsize + 2 Then
            SendDataCheck = False
            Exit Function
        End If
        If txtData(0) <> CD_STX Then
            SendDataCheck = False
            Exit Function
        End If
        ' The check covers the bytes after STX up to but not including the last byte; for text 02
        ' AA BB the last byte must be AA xor BB = 11.
        chk = 0
        For idx = 1 To txtData.Length - 2
            chk = (chk Xor txtData(idx))
        Next
        If txtData(txtData.Length - 1) <> chk Then
            SendDataCheck = False
            Exit Function
        End If
        SendDataCheck = True
    End Function

    'com portaccess
    Public Function Command(ByVal hedData() As Byte, ByVal txtData() As Byte, ByRef hedRecv() As Byte, ByRef txtRecv() As Byte, ByRef errstatus As Short) As Boolean
        Dim rtn As Boolean = False
        Dim i As Integer
        Dim chk As Byte
        Dim rcvSize As Short

        Dim hedBuf() As Byte
        hedBuf = Nothing
        errstatus = 0
        'send data
        rtn = SubSend(hedData, 5, txtData, ByteToInt16(hedData, 2) + 2, errstatus)
        If rtn = False Then
            ' After a failed send or receive the result of COM_Reset is discarded and only the
            ' error code from SubSend or SubRecv reaches the caller.
            COM_Reset()
            Return (False)
        End If
        '
        'receive data
        rtn = SubRecv(hedRecv, txtRecv, errstatus)
        If rtn = False Then
            COM_Reset()
            Return (False)
        End If
        chk = 0
        For i = 1 To 3
            chk = (chk Xor hedRecv(i))
        Next
        If (chk <> hedRecv(4)) Then
            '
            'checksum error
            rtn = False
            errstatus = CommErrorCode.RxHedBccError
            Return (False)
        End If

        ' A reply header carries a status in byte 1 where a request carries its command; any value
        ' other than zero is treated as a device-side error.
        If (hedRecv(1) <> 0) Then
            '
            'communication error
            rtn = False
            errstatus = CommErrorCode.RxHedStatusIncorrect
            Return (False)
        End If
        rcvSize = ByteToInt16(hedRecv, 2)
        ' Example: a size field of 4 requires a text block of 6 bytes, STX plus 4 data plus the
        ' check byte.
        If (rcvSize + 2 <> txtRecv.Length) Then
            '
            'received data size error
            rtn = False
            errstatus = CommErrorCode.RxDataSizeMissmatch
            Return (False)
        End If
        chk = 0
        ' Checks bytes 1 to rcvSize, so the STX at index 0 and the check byte at rcvSize+1 are
        ' outside the XOR.
        For i = 1 To rcvSize
            chk = (chk Xor txtRecv(i))
        Next
        If (chk <> (txtRecv(rcvSize + 1))) Then
            '
            'checksum error
            rtn = False
            errstatus = CommErrorCode.RxDataBccError
            Return (False)
        End If
        Return True
    End Function


    'send
    Public Function SubSend(ByVal hedData() As Byte, ByVal hedSize As Integer, ByVal txtData() As Byte, ByVal txtSize As Integer, ByRef errstatus As Short) As Boolean
        Dim gtBufferTime1 As Long
        Dim gtBufferTime2 As Long
        Dim lpOverWrite As IntPtr
        Dim rData(32) As Byte
        ' With On Error Resume Next, a runtime error inside the loops moves on to the next
        ' statement instead of raising, so results rest on the status values and counters.
        On Error Resume Next
        Dim rcvSize As Integer
        Dim RetSend As Boolean
        Dim lpBytesTransf As Integer

        ' A virtual open never writes to the port; the caller gets VirtualOpen instead of a
        ' timeout.
        If mVirtualOpened Then
            SubSend = False
            errstatus = CommErrorCode.VirtualOpen
            Exit Function
        End If

        commTraceEvent(TraceEventType.Information, 0, Date.Now.TimeOfDay.ToString + " SubSend start. ")
        SubSend = False

        outputlog("hedData", True)
        outputlog(hedData, hedSize, True)

        commTraceEvent(TraceEventType.Information, 0, Date.Now.TimeOfDay.ToString + " SubSend hedData:" + outputdata(hedData, hedSize, True))
        ' The header is written in one call and the ACK wait starts only after it returns, so
        ' TIME_OUT1 measures the device's reaction and not the write.
        RetSend = WriteFile(hSerialPort, hedData, hedSize, lpBytesTransf, lpOverWrite)
        gtBufferTime1 = timeGetTime()
        Do     'get ACK
            ' Reads one byte per pass; with the timeouts set in COM_Open each read blocks for at
            ' most about 200 ms, so the loop can overrun TIME_OUT1 by up to one read.
            RetSend = ReadFile(hSerialPort, rData, &H1, rcvSize, lpOverWrite)
            commTraceEvent(TraceEventType.Information, 0, Date.Now.TimeOfDay.ToString + " SubSend rtn:" + RetSend.ToString + " rData:" + outputdata(rData, rcvSize, True))
            If RetSend Then     'get ACK
                If (rcvSize = 1 And (rData(0) = CD_ACK)) Then
                    Exit Do
                End If
                If (rcvSize = 1 And (rData(0) = CD_NAK)) Then
                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "SubSend recvdata=NAK")
                    SubSend = False
                    ' The short pause after a NAK gives the device time before any retry the
                    ' caller may make.
                    Threading.Thread.Sleep(100)
                    errstatus = CommErrorCode.TxHedResNak
                    Exit Function
                End If
                ' Any byte other than ACK or NAK is logged and skipped, and the loop keeps waiting
                ' until the timeout.
                If rcvSize = 1 Then
                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Unknown response(not ACK/NAK). data:" + Hex(rData(0)))
                End If
            End If
            gtBufferTime2 = timeGetTime()
            ' timeGetTime returns a signed 32-bit count that wraps from Integer.MaxValue to
            ' Integer.MinValue; for example a start of 2147483600 and a reading of -2147483596
            ' give 52 + 47 + 1 = 100 ms elapsed.
            If gtBufferTime1 > 0 And gtBufferTime2 < 0 Then
                'timer overflow
                gtBufferTime2 = gtBufferTime2 - Integer.MinValue + (Integer.MaxValue - gtBufferTime1) + 1
            Else
                gtBufferTime2 = gtBufferTime2 - gtBufferTime1
            End If
            If gtBufferTime2 > TIME_OUT1 Then
                Threading.Thread.Sleep(10)
                ' One last read after the timeout is only used to log whether a late byte arrived;
                ' the result is still a timeout.
                RetSend = ReadFile(hSerialPort, rData, &H1, rcvSize, lpOverWrite)
                If RetSend And rcvSize = 1 Then
                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "SubSend response(ACK/NAK) timeout. data:" + Hex(rData(0)))
                Else
                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "SubSend response(ACK/NAK) timeout. (no data)")
                End If
                SubSend = False
                errstatus = CommErrorCode.TxHedResTimeout
                Exit Function
            End If
        Loop

        outputlog("txtData", True)
        outputlog(txtData, txtSize, True)

        commTraceEvent(TraceEventType.Information, 0, Date.Now.TimeOfDay.ToString + " SubSend txtData:" + outputdata(txtData, txtSize, True))
        ' The text is sent without waiting for another ACK, and a short write counts as failure
        ' without setting errstatus.
        RetSend = WriteFile(hSerialPort, txtData, txtSize, lpBytesTransf, lpOverWrite)
        If Not RetSend Or lpBytesTransf <> txtSize Then
            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "SubSend txtData write error")
            SubSend = False
            Exit Function
        End If
        SubSend = True
        Threading.Thread.Sleep(1)
    End Function

    'recevied
    Public Function SubRecv(ByRef hedData() As Byte, ByRef txtData() As Byte, ByRef errstatus As Short) As Boolean
        ' Holds 257 bytes; phase 2 enlarges it when the announced text is longer.
        Dim rData(256) As Byte
        Dim rcvSize As Integer
        Dim rtn As Boolean
        Dim lpOverRead As IntPtr

        Dim gtBufferTime1 As Long
        Dim gtBufferTime2a As Long
        Dim gtBufferTime2b As Long
        Dim gtBufferTime3 As Long

        ' Scratch buffer for single-byte reads, for the 17-byte read after a header timeout, and
        ' for the ACK this method writes back.
        Dim data(16) As Byte
        Dim chkidx As Integer

        Dim timeOver As Long
        Dim bfSize As Integer
        Dim hedTxtSize As Short
        Dim dataSize As Integer

        On Error Resume Next

        SubRecv = False
        errstatus = CommErrorCode.NoError

        commTraceEvent(TraceEventType.Information, 0, Date.Now.TimeOfDay.ToString + " SubRecv start.")
        gtBufferTime1 = timeGetTime()
        bfSize = 0
        dataSize = 0
        ' Phase 1 gathers the reply header one byte at a time; it ends only when exactly five
        ' bytes are held and the first is ACK, or when the first byte is NAK.
        Do
            rtn = ReadFile(hSerialPort, data, &H1, rcvSize, lpOverRead)

            If rtn And rcvSize > 0 Then
                '
                'cumulative
                rData(bfSize) = data(0)
                bfSize += rcvSize

                If (bfSize = 5) And (rData(0) = CD_ACK) Then


                    'receive text char end
                    'ACK
                    If IsNothing(hedData) Then
                        ReDim hedData(4)
                    Else
                        ReDim hedData(4)
                    End If
                    ' The text length expected in phase 2 is the header size field plus 2 for STX
                    ' and the check byte.
                    hedTxtSize = ByteToInt16(rData, 2)
                    dataSize = hedTxtSize + 2
                    For chkidx = 0 To 4
                        hedData(chkidx) = rData(chkidx)
                    Next
                    outputlog("read rData", True)
                    outputlog(rData, bfSize, True)
                    Exit Do
                End If
                If (bfSize >= 1) And (rData(0) = CD_NAK) Then

                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "SubRecv recvdata=NAK")
                    SubRecv = False
                    errstatus = CommErrorCode.RxHedNak
                    Exit Function
                End If
            End If
            gtBufferTime2a = timeGetTime()
            If gtBufferTime1 > 0 And gtBufferTime2a < 0 Then
                'timer overflow
                gtBufferTime2a = gtBufferTime2a - Integer.MinValue + (Integer.MaxValue - gtBufferTime1) + 1
            Else
                gtBufferTime2a = gtBufferTime2a - gtBufferTime1
            End If
            ' When the header does not complete in time, one larger read collects any bytes still
            ' buffered and joins them after the bytes already held to form the header before
            ' deciding the error.
            If gtBufferTime2a > TIME_OUT2 Then
                Threading.Thread.Sleep(10)
                gtBufferTime2b = timeGetTime()
                rtn = ReadFile(hSerialPort, data, 17, rcvSize, lpOverRead)
                gtBufferTime3 = timeGetTime()
                If rtn Then
                    ReDim hedData(4)
                    System.Array.Copy(rData, hedData, bfSize)
                    System.Array.ConstrainedCopy(data, 0, hedData, bfSize, 5 - bfSize)
                Else
                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "SubRecv timeout. (no data)")
                End If


                SubRecv = False
                ' Fewer than five bytes in total is a header timeout; five or more bytes that do
                ' not start with ACK is unknown data; otherwise the joined header is accepted and
                ' phase 2 still runs.
                If bfSize + rcvSize < 5 Then
                    errstatus = CommErrorCode.RxHedTimeout
                    Exit Function
                ElseIf hedData(0) <> CD_ACK Then
                    errstatus = CommErrorCode.RxHedUnknown
                    Exit Function
                Else
                    hedTxtSize = ByteToInt16(hedData, 2)
                    dataSize = hedTxtSize + 2
                End If

                Exit Do
            End If
        Loop
        commTraceEvent(TraceEventType.Information, 0, Date.Now.TimeOfDay.ToString + " SubRecv hedData:" + outputdata(rData, bfSize, True))

        ' The device waits for this ACK before it sends the text block, so it is written even
        ' after a late header; rcvSize here receives the count of bytes written.
        data(0) = CD_ACK

        commTraceEvent(TraceEventType.Information, 0, Date.Now.TimeOfDay.ToString + " SubRecv wData:" + outputdata(data, rcvSize, True))
        rtn = WriteFile(hSerialPort, data, 1, rcvSize, lpOverRead)

        Threading.Thread.Sleep(0)

        gtBufferTime1 = timeGetTime()
        ' The text limit grows with its length at 11 bit times per byte at 4800 baud; for example
        ' 10 expected bytes add 110/4800 s, rounded to 23 ms, giving 2223 ms.
        timeOver = TIME_OUT3 + CLng(dataSize * 11.0 / 4800 * 1000)
        ' The buffer only grows, to exactly the expected length, so a long reply is read in full
        ' instead of overflowing the 257-byte default.
        If dataSize > rData.Length Then
            ReDim rData(dataSize - 1)
        End If
        bfSize = 0
        Do
            'timeover calc
            '    1+2004/4800*11*1000=4585
            rtn = ReadFile(hSerialPort, data, &H1, rcvSize, lpOverRead)
            If rtn And rcvSize > 0 Then
                ' Bytes beyond the buffer end the receive with RxDataSizeMissmatch instead of
                ' writing past it.
                If bfSize >= rData.Length Then
                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "SubRecv received data exceeds buffer size.")
                    errstatus = CommErrorCode.RxDataSizeMissmatch
                    SubRecv = False
                    Exit Function
                End If
                'cumulative
                rData(bfSize) = data(0)
                bfSize += rcvSize
                ' Completion needs both the exact expected count and STX at index 0; a block
                ' starting with any other byte keeps reading until the buffer guard or the timeout
                ' ends it.
                If bfSize = dataSize And rData(0) = CD_STX Then
                    'receive text char end
                    If IsNothing(txtData) Then
                        ReDim txtData(dataSize - 1)
                    Else
                        ReDim txtData(dataSize - 1)
                    End If
                    For chkidx = 0 To dataSize - 1
                        txtData(chkidx) = rData(chkidx)
                    Next

                    outputlog("read rData", True)
                    outputlog(rData, dataSize, True)
                    Exit Do
                End If
            End If
            gtBufferTime2a = timeGetTime()
            If gtBufferTime1 > 0 And gtBufferTime2a < 0 Then
                'timer overflow
                gtBufferTime2a = gtBufferTime2a - Integer.MinValue + (Integer.MaxValue - gtBufferTime1) + 1
            Else
                gtBufferTime2a = gtBufferTime2a - gtBufferTime1
            End If
            If gtBufferTime2a > timeOver Then
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "SubRecv timeout. (2)")
                errstatus = CommErrorCode.RxDataTimeout
                SubRecv = False
                Exit Function
            End If
        Loop
        commTraceEvent(TraceEventType.Information, 0, Date.Now.TimeOfDay.ToString + " SubRecv txtData:" + outputdata(rData, bfSize, True))
        SubRecv = True
    End Function

#End Region

    'trace event output
    Public Sub commTraceEvent(ByVal evtype As TraceEventType, ByVal id As Integer, ByVal msg As String)
    End Sub

    'output Byte to string
    Public Function outputdata(ByVal obyte() As Byte, ByVal len As Integer, ByVal append As Boolean) As String
        Dim buf As String = ""
        If Not IsNothing(obyte) Then
            Dim chgChar As String
            If 0 < len Then
                buf = " "
                Dim i As Integer
                For i = 0 To len - 1
                    ' Prefixing "00" and keeping the last two characters pads single-digit values,
                    ' so 5 becomes 05.
                    chgChar = "00" + Hex(obyte(i))
                    buf = buf + " " + chgChar.Substring(chgChar.Length - 2)
                Next
            End If
        End If
        Return buf
    End Function


    'output log
    Public Sub outputlog(ByVal obyte() As Byte, ByVal len As Integer, ByVal append As Boolean)
        If Not IsNothing(obyte) Then
            Dim i As Integer
            Dim chgChar As String
            Dim buf As String
            If 0 < len Then
                buf = " "
                For i = 0 To len - 1
                    chgChar = "00" + Hex(obyte(i))
                    buf = buf + " " + chgChar.Substring(chgChar.Length - 2)
                Next
                outputlog(buf, append)
            End If
        End If
    End Sub

    'output log
    Public Sub outputlog(ByVal ostr As String, ByVal append As Boolean)
        ' Every log line goes to the shared trace at Information level with a "log " prefix.
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "log " + ostr)
    End Sub

    'ByteConvert
    Public Function ByteToInt16(ByVal ibt() As Byte, ByVal offset As Integer) As Short
        Dim retVal As Short
        retVal = ByteToInt16(ibt, offset, True)
        Return (retVal)
    End Function
    ''' <summary>
    ''' Scales a raw value against chngPnt: with chngPnt 100, raw 15 becomes 150 because 100 &lt;=
    ''' 150, raw 5 stays 5, and raw -5 becomes 5 because -100 &lt; -5 &lt;= -1; chngPnt 0 returns
    ''' the raw value.
    ''' </summary>
    Public Function ByteToInt16(ByVal ibt() As Byte, ByVal offset As Integer, ByVal eFlg As Boolean, ByVal chngPnt As Long) As Long
        Dim retVal As Long
        retVal = ByteToInt16(ibt, offset, eFlg)
        If chngPnt = 0 Then Return retVal
        If chngPnt <= (retVal * 10) Then
            retVal = retVal * 10
        ElseIf (chngPnt * (-1) < retVal) And (retVal <= -1) Then
            retVal = retVal * (-1)
        End If
        Return retVal
    End Function
    Public Function ByteToInt16(ByVal ibt() As Byte, ByVal offset As Integer, ByVal eFlg As Boolean) As Short
        Dim retVal As Short
        Dim convBuf(1) As Byte

        If IsNothing(ibt) Then
            Return 0
        End If
        ' The bounds test returns 0 for a short array, so a zero size can mean either a real zero
        ' or missing bytes.
        If ibt.Length >= offset + 2 Then
            ' With eFlg True the bytes go to BitConverter in array order; with False they are
            ' swapped, so the array is read high byte first.
            If eFlg Then
                convBuf(0) = ibt(offset)
                convBuf(1) = ibt(offset + 1)
            Else
                convBuf(1) = ibt(offset)
                convBuf(0) = ibt(offset + 1)
            End If
            ' The result is signed, so a size field of FF FF read low byte first gives -1, not
            ' 65535.
            retVal = BitConverter.ToInt16(convBuf, 0)
        Else
            retVal = 0
        End If
        Return retVal
    End Function

#Region "Win32 API"


    'constant value
    Public Declare Auto Function CreateFile Lib "kernel32.dll" (ByVal lpFileName As String, ByVal dwDesiredAccess As Integer, ByVal dwShareMode As Integer, ByVal lpSecurityAttributes As IntPtr, ByVal dwCreationDisposition As Integer, ByVal dwFlagsAndAttributes As Integer, ByVal hTemplateFile As IntPtr) As IntPtr
    ''' <summary>
    ''' DCB and COMMTIMEOUTS are passed by reference so the Get calls fill the caller's structure
    ''' and the Set calls read it.
    ''' </summary>
    Public Declare Auto Function GetCommState Lib "kernel32.dll" (ByVal nCid As IntPtr, ByRef lpDCB As DCB) As Boolean
    Public Declare Auto Function SetCommState Lib "kernel32.dll" (ByVal nCid As IntPtr, ByRef lpDCB As DCB) As Boolean
    Public Declare Auto Function GetCommTimeouts Lib "kernel32.dll" (ByVal hFile As IntPtr, ByRef lpCommTimeouts As COMMTIMEOUTS) As Boolean
    Public Declare Auto Function SetCommTimeouts Lib "kernel32.dll" (ByVal hFile As IntPtr, ByRef lpCommTimeouts As COMMTIMEOUTS) As Boolean
    ''' <summary>
    ''' Both calls run synchronously on the handle, since COM_Open does not open it for overlapped
    ''' I/O; the count argument returns how many bytes were moved.
    ''' </summary>
    Public Declare Auto Function WriteFile Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToWrite As Integer, ByRef lpNumberOfBytesWritten As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    Public Declare Auto Function ReadFile Lib "kernel32.dll" (ByVal hFile As IntPtr, ByVal lpBuffer() As Byte, ByVal nNumberOfBytesToRead As Integer, ByRef lpNumberOfBytesRead As Integer, ByVal lpOverlapped As IntPtr) As Boolean
    Public Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal hObject As IntPtr) As Boolean

#End Region

#Region "Win32API function"

    'winmm.dll
    Private Declare Function timeGetTime Lib "winmm.dll" () As Integer


    ''' <summary>
    ''' Event-mask, purge and escape entry points whose flag arguments come from the EV_, PURGE_ and
    ''' SET/CLR constants above.
    ''' </summary>
    Public Declare Function GetCommMask Lib "kernel32" (ByVal hCom As Long, _
                                ByRef lpEvtMask As Long) As Long

    Public Declare Function SetCommMask Lib "kernel32" (ByVal hCom As Long, _
                                ByVal dwEvtMask As Long) As Long

    Public Declare Function WaitCommEvent Lib "kernel32" (ByVal hCom As Long, _
                                ByRef lpEvtFlags As Long, _
                                ByVal lpOverlapped As Long) As Long

    Public Declare Function PurgeComm Lib "kernel32" (ByVal hCom As Long, _
                                ByVal dwFlags As Long) As Long

    Public Declare Function EscapeCommFunction Lib "kernel32" (ByVal hCom As Long, _
                                ByVal nFunc As Long) As Long


#End Region

    ''' <summary>
    ''' Supplies the COM number, which COM_Open reads again on each call, so changing it takes
    ''' effect at the next open.
    ''' </summary>
    Dim mFdtInterfaceImpl As CommMainImpl
    Public Sub New(ByVal mCommMainImpl As CommMainImpl)
        mFdtInterfaceImpl = mCommMainImpl
        ' Starting at -1 makes COM_Status report closed and lets the first COM_Open skip the close
        ' step.
        hSerialPort = -1   'INVALID_HANDLE_VALUE
        mVirtualOpened = False
    End Sub
    Private mDeviceSystemTag As String
    Private mIFdtCommunicationEvents As IFdtCommunicationEvents
    Private mSlaveAddress As String


    Private mCommunicationReference As String
    ''' <summary>
    ''' Set only by COM_Open when the COM number is 0 and cleared by a real open or by COM_Close;
    ''' COM_Status and SubSend read it.
    ''' </summary>
    Private mVirtualOpened As Boolean


End Class
