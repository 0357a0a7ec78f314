' Loads XML response templates from the install folder and drives communication with a device
' through an IChannel. Each request is answered through an IFdtCommunicationEvents callback tagged
' with the caller's invokeId. DocTemplate reads a template and fills its install-path keywords.
' DeviceConnection fills the remaining placeholders with a communication reference, a system tag,
' error data or hex strings of the exchanged bytes. SharedResource.installPath must hold a folder
' path ending in a backslash before any template is read, and FdtCommunicationEvents must be set
' before Connect, Disconnect or Transaction run, since each ends by calling it; FunctionAttribute
' holds one function's attributes, storing flags as 0 or 1 and also exposing them as Booleans.
Imports Jigfdt.Fdt100
Imports System.Xml
Imports System.IO
Imports Draviria.DeviceSchema

<System.Runtime.InteropServices.ComVisible(False)> Public Class DocTemplate

    ''' <summary>
    ''' Reads the whole template file from the XmlTemplate subfolder of the install path and returns
    ''' it with both install-path keywords already replaced. The path is joined by plain
    ''' concatenation, so installPath needs its trailing backslash. A missing file makes the
    ''' StreamReader constructor throw to the caller.
    ''' </summary>
    Public Shared Function ReadXmlTextFile(ByVal fname As String) As String
        Dim st As New IO.StreamReader(SharedResource.installPath + "XmlTemplate\" + fname)
        Dim xmlText As String
        xmlText = st.ReadToEnd()
        st.Close()
        ExchangeKeyword(xmlText)
        Return xmlText
    End Function

    Private Shared Sub ExchangeKeyword(ByRef xmlText As String)
        ' install path を置換
        xmlText = xmlText.Replace("@InstallFolder@", SharedResource.installPath)
        '冒頭のスキーマ宣言（本来URIであるネームスペースの置き換え）
        Dim sp As String = SharedResource.installPath.Replace("\", "/")
        xmlText = xmlText.Replace("@URLInstallPath@", sp)
    End Sub


    Public Shared Function GetInstallPath() As String
        Dim rc As String = Nothing
        Try
            Dim subKey As String = "CLSID\{0CDE68EA-9A23-3A32-8406-25491B217319}\InprocServer32"
            Dim frmkey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(subKey)
            Dim obj As Object = frmkey.GetValue("CodeBase") 'path to file
            If Not obj Is Nothing Then
                Dim lp As String = obj.ToString
                ' With no slash in the value, pos is -1, so Substring keeps nothing and the result
                ' is an empty string rather than Nothing.
                Dim pos As Integer = lp.LastIndexOf("/")
                lp = lp.Substring(0, pos + 1)
                lp = lp.Replace("file:///", "")
                lp = lp.Replace("/", "\")
                rc = lp
            End If
            frmkey.Close()
        Catch ex As Exception

        End Try
        Return rc
    End Function
End Class

<System.Runtime.InteropServices.ComVisible(False)> Friend Class DeviceConnection

    ''' <summary>
    ''' Channel given to the constructor; every connect, disconnect and command goes through it,
    ''' with this object passed as the connection.
    ''' </summary>
    Private mIChannel As IChannel
    Private mDeviceSystemTag As String
    Private mSlaveAddress As String
    Private mIFdtCommunicationEvents As IFdtCommunicationEvents
    ''' <summary>
    ''' Set to a fresh GUID string by each Connect call, even a failed one, and reused by
    ''' TransactionForScan, which creates none of its own. Until the first Connect it is Nothing,
    ''' and String.Replace with Nothing just removes the placeholder.
    ''' </summary>
    Private mCommunicationReference As String
    ''' <summary>
    ''' True after a successful Connect or a successful scan connect, and false again only after the
    ''' channel confirms a disconnect.
    ''' </summary>
    Private mOnline As Boolean

    Friend Property DeviceSystemTag() As String
        Get
            Return mDeviceSystemTag
        End Get
        Set(ByVal value As String)
            mDeviceSystemTag = value
        End Set
    End Property

    Friend Property FdtCommunicationEvents() As IFdtCommunicationEvents
        Get
            Return mIFdtCommunicationEvents
        End Get
        Set(ByVal value As IFdtCommunicationEvents)
            mIFdtCommunicationEvents = value
        End Set
    End Property

    Friend Property SlaveAddress() As String
        Get
            Return mSlaveAddress
        End Get
        Set(ByVal value As String)
            mSlaveAddress = value
        End Set
    End Property

    Friend ReadOnly Property CommunicationReference() As String
        Get
            Return mCommunicationReference
        End Get
    End Property

    Friend ReadOnly Property Online() As Boolean
        Get
            Return mOnline
        End Get
    End Property

    Friend Sub New(ByVal parentChannel As IChannel)
        mIChannel = parentChannel
        mOnline = False
    End Sub

    ''' <summary>
    ''' The channel fills rsp with response XML. Only on success is the communication reference put
    ''' into it, and only on failure the system tag. The response is sent through the events
    ''' interface in both outcomes.
    ''' </summary>
    Friend Sub Connect(ByVal invokeId As String, ByVal args As Object)
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "Connect")

        'Establish the communication settings for the device connection symbolized by
        'this object and force the physical connection of this device connection.

        'Create a unique communication reference
        Dim cr As System.Guid
        ' The reference is created before the channel is asked, so a failed attempt still replaces
        ' the previous reference.
        cr = Guid.NewGuid()
        mCommunicationReference = cr.ToString()

        Dim rsp As String = Nothing

        Dim rc As Boolean = mIChannel.Connect(Me, rsp)

        If rc Then
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "Connected, refID=" + mCommunicationReference)
            'Send a successful connect response
            rsp = rsp.Replace("@communicationRef@", mCommunicationReference)
            mOnline = True
        Else
            SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "Not connected.")
            'Send a failed connect response
            rsp = rsp.Replace("@systemTag@", mDeviceSystemTag)
        End If

        mIFdtCommunicationEvents.OnConnectResponse(invokeId, rsp)

    End Sub

    Friend Sub Disconnect(ByVal invokeId As String, ByVal args As Object)

        'Return the device connection to original state, closing the physical connection
        'to the device if no longer being shared.

        'Send a blank disconnect response
        Dim rsp As String = Nothing

        Dim rc As Boolean = mIChannel.Disconnect(Me, rsp)

        If rc Then
            'Send a successful disconnect response
            rsp = rsp.Replace("@communicationReference@", mCommunicationReference)
            mOnline = False
        Else
            'Send a failed disconnect response
            rsp = rsp.Replace("@systemTag@", mDeviceSystemTag)
        End If
        mIFdtCommunicationEvents.OnDisconnectResponse(invokeId, rsp)

    End Sub

    ''' <summary>
    ''' Decodes the header and text hex strings and sends them with up to three Command attempts. It
    ''' answers with exactly one OnTransactionResponse: either a transaction response carrying the
    ''' received bytes as hex, or an error document.
    ''' </summary>
    Friend Sub Transaction(ByVal invokeId As String, ByVal args As Object)
        'Communicate with the device and send a transaction response
        Dim rsp As String = Nothing
        Dim hedData As Byte() = Nothing
        Dim hedRecv As Byte()
        Dim textArgs As String()
        Dim txtData As Byte()
        Dim txtRecv As Byte() = Nothing
        Dim hedStr As String = Nothing
        Dim txtStr As String = Nothing
        txtData = Nothing
        hedRecv = Nothing
        textArgs = CType(args, String())
        ' args must be a String() of exactly two hex strings, header first and text second.
        ' Any other count answers error 1001 without touching the channel.
        If textArgs.Length <> 2 Then
            rsp = DocTemplate.ReadXmlTextFile("InverterOpeCommunicationError.xml")
            rsp = rsp.Replace("@communicationError@", "dtmSpecific")
            rsp = rsp.Replace("@errorCode@", "1001")
            rsp = rsp.Replace("@tag@", mDeviceSystemTag)
            rsp = rsp.Replace("@descriptor@", "Number of data is invalid.")
            mIFdtCommunicationEvents.OnTransactionResponse(invokeId, rsp)
            Exit Sub
        End If

        ' A Nothing or odd-length string leaves its array as Nothing, and the array is then passed
        ' to the channel that way.
        HexStringToByte(textArgs(0), hedData)
        HexStringToByte(textArgs(1), txtData)

        Dim errstatus As Short
        Dim rc As Boolean
        rc = False
        errstatus = 0
        Dim retry As Integer
        retry = 0
        ' retry counts finished attempts, so the body runs for retry 0, 1 and 2, which is at most
        ' three Command calls. For example, an upload request failing with status 206 is retried
        ' at retry 1 with its four-byte text rewritten and again at retry 2, after which retry 3
        ' ends the loop.
        Do
            ' Only retries of an upload request (CMD_UL_REQ) get special handling.
            ' The length check keeps hedData(1) from being read on a null or one-byte array.
            If retry <> 0 And Not IsNothing(hedData) AndAlso 1 < hedData.Length AndAlso hedData(1) = Connection.CMD_UL_REQ Then
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Program upload Command Retry.")
                ' After a 206 status, a four-byte text is overwritten with 02 01 00 01
                ' before it is sent again. Texts of any other length go out unchanged.
                If errstatus = 206 And 4 = txtData.Length Then
                    SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "errstatus = " + errstatus.ToString())
                    txtData(0) = &H2
                    txtData(1) = &H1
                    txtData(2) = &H0
                    txtData(3) = &H1
                End If
            End If

            rc = mIChannel.Command(hedData, txtData, hedRecv, txtRecv, errstatus)

            If rc Then
                ' hedRecv fills @headerByte@ and txtRecv fills @textByte@.
                ByteToString(hedRecv, hedStr)
                ByteToString(txtRecv, txtStr)
                Exit Do
            End If
            ' Statuses 0, 101 and 201 end the loop at once with no retry; any other failure status
            ' is tried again.
            Select Case errstatus
                Case 0 'RS232 general error
                    Exit Do
                Case 101 ' Ethernet general error
                    Exit Do
                Case 201 ' NON RS232 and NON Ethernet
                    Exit Do
            End Select
            retry = retry + 1
        Loop While retry <= 2

        ' Reached after the last attempt fails or after an early exit on 0, 101 or 201. Whatever
        ' the status, the channel is closed and opened again before the error is reported.
        If Not rc Then
            SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "Communicatin failed. make close, and open the COM. error=" + errstatus.ToString())
            mIChannel.Close()
            mIChannel.Open()
        End If

        If rc Then
            'Send a successful transaction response
            rsp = DocTemplate.ReadXmlTextFile("InverterOpeTransactionResponse.xml")
            rsp = rsp.Replace("@communicationReference@", mCommunicationReference)
            rsp = rsp.Replace("@headerByte@", hedStr)
            rsp = rsp.Replace("@textByte@", txtStr)
        Else
            ' A failed upload request gets its own fixed error: status 206 maps to a timeout with
            ' code 01, and any other status maps to code 00. Exit Sub keeps the general error
            ' below from being sent as a second response.
            If Not IsNothing(hedData) AndAlso 1 < hedData.Length AndAlso hedData(1) = Connection.CMD_UL_REQ Then
                SharedResource.trace.TraceEvent(TraceEventType.Error, 0, "Program upload Command error.")
                If errstatus = 206 Then
                    rsp = DocTemplate.ReadXmlTextFile("InverterOpeCommunicationError.xml")
                    rsp = rsp.Replace("@communicationError@", "timeout")
                    rsp = rsp.Replace("@errorCode@", "01")
                    rsp = rsp.Replace("@tag@", mDeviceSystemTag)
                    rsp = rsp.Replace("@descriptor@", "Program upload failed.(erro:1)")
                Else
                    rsp = DocTemplate.ReadXmlTextFile("InverterOpeCommunicationError.xml")
                    rsp = rsp.Replace("@communicationError@", "dtmSpecific")
                    rsp = rsp.Replace("@errorCode@", "00")
                    rsp = rsp.Replace("@tag@", mDeviceSystemTag)
                    rsp = rsp.Replace("@descriptor@", "Program upload failed.(erro:0)")
                End If
                mIFdtCommunicationEvents.OnTransactionResponse(invokeId, rsp)
                Exit Sub
            End If

            'Send a failed transaction response
            rsp = DocTemplate.ReadXmlTextFile("InverterOpeCommunicationError.xml")
            rsp = rsp.Replace("@communicationError@", "dtmSpecific")
            rsp = rsp.Replace("@errorCode@", errstatus.ToString())
            rsp = rsp.Replace("@tag@", mDeviceSystemTag)
            rsp = rsp.Replace("@descriptor@", "")
        End If

        mIFdtCommunicationEvents.OnTransactionResponse(invokeId, rsp)

    End Sub

    ''' <summary>
    ''' Turns each pair of hex digits into one byte, so "0A1F" gives {&amp;H0A, &amp;H1F}. The
    ''' length is divided as a Double and rounded by CShort, so an odd length such as 5 gives 2,
    ''' fails the check 4 &lt;&gt; 5 and returns False with obt untouched. An empty string yields an
    ''' empty array and True. A non-hex pair makes the conversion throw, and a string longer than a
    ''' Short can count overflows CShort.
    ''' </summary>
    Public Function HexStringToByte(ByVal hstr As String, ByRef obt As Byte()) As Boolean
        If IsNothing(hstr) Then
            Return False
        End If

        Dim cnt As Short = CShort(hstr.Length / 2)
        If cnt * 2 <> hstr.Length Then
            Return False
        End If

        ReDim obt(cnt - 1)
        For i As Short = 0 To cnt - 1
            obt(i) = CType("&H" & hstr.Substring(i * 2, 2), Byte)
        Next

        Return True
    End Function

    ''' <summary>
    ''' Writes each byte as two uppercase hex digits, so {5, &amp;HAB} gives "05AB". Hex drops
    ''' leading zeros, so "00".Substring(sb.Length) adds one zero for a single digit and none for
    ''' two. Nothing returns False and leaves ostr as it was; an empty array gives "" and True.
    ''' </summary>
    Public Function ByteToString(ByVal bt As Byte(), ByRef ostr As String) As Boolean

        If IsNothing(bt) Then
            Return False
        End If

        ostr = ""
        Dim sb As String

        For i As Short = 0 To bt.Length - 1
            sb = Hex(bt(i))
            ostr = ostr & "00".Substring(sb.Length) & sb
        Next

        Return True
    End Function

    ''' <summary>
    ''' Each key maps to a list whose item 0 is the header and item 1 the text. The result maps
    ''' the same keys to response XML.
    ''' </summary>
    Friend Function TransactionForScan(ByVal invokeId As String, ByVal requests As Dictionary(Of String, List(Of Byte()))) As Dictionary(Of String, String)
        ' Runs its own connect, one command per dictionary entry and a disconnect, returning the
        ' XML instead of raising events. A failed connect returns Nothing. A command that fails
        ' three times, or any exception, stops the loop and returns only the entries finished
        ' before it. Finally disconnects in every case, including the early Return.
        Dim hedRecv As Byte()
        Dim txtRecv As Byte()
        Dim rc As Boolean
        Dim hedStr As String
        Dim txtStr As String
        Dim errstatus As Short


        Dim rst As New Dictionary(Of String, String)
        Dim rsp As String
        Dim isConnet As Boolean
        Try

            'Send a blank connect response
            rsp = Nothing

            ' The connect response XML in rsp is discarded; only the Boolean decides whether the
            ' scan goes on.
            isConnet = mIChannel.Connect(Me, rsp)

            If isConnet Then
                mOnline = True
            Else
                Return Nothing
            End If

            ' A text array shorter than two bytes makes the rxsize read throw, which ends the scan
            ' through the Catch.
            For Each k As String In requests.Keys
                hedRecv = Nothing
                hedStr = Nothing
                txtRecv = Nothing
                txtStr = Nothing
                errstatus = 0
                ' Byte 1 of the sent text sets how many bytes of received text are reported.
                Dim rxsize As Integer = CInt(requests(k)(1)(1))

                rc = False
                ' Unlike Transaction, every status is retried up to three Command calls, and the
                ' text is never rewritten.
                For ri As Integer = 0 To 2 '3 times retry
                    rc = mIChannel.Command(requests(k)(0), requests(k)(1), hedRecv, txtRecv, errstatus)
                    If rc Then
                        Exit For
                    End If
                Next

                If Not rc Then
                    ' The failed key gets no entry. Leaving the Try still runs Finally, so the
                    ' channel is disconnected before the partial dictionary is returned.
                    GoTo L_DoneCommunication
                End If

                Call ByteToString(hedRecv, hedStr)
                Call ByteToString(txtRecv, txtStr)

                If rc Then
                    'Send a successful transaction response
                    rsp = DocTemplate.ReadXmlTextFile("InverterOpeTransactionResponse.xml")
                    rsp = rsp.Replace("@communicationReference@", mCommunicationReference)
                    rsp = rsp.Replace("@headerByte@", hedStr)
                    ' Skips the first received byte (two hex digits) and keeps rxsize bytes.
                    ' With rxsize 3 and txtStr "01AABBCCDD" this gives "AABBCC". A shorter reply
                    ' throws, and the Catch then returns the results gathered so far.
                    rsp = rsp.Replace("@textByte@", txtStr.Substring(2, rxsize * 2))
                Else
                    'Send a failed transaction response
                    rsp = DocTemplate.ReadXmlTextFile("InverterOpeCommunicationError.xml")
                    rsp = rsp.Replace("@communicationError@", "dtmSpecific")
                    rsp = rsp.Replace("@errorCode@", errstatus.ToString())
                    rsp = rsp.Replace("@tag@", mDeviceSystemTag)
                    rsp = rsp.Replace("@descriptor@", "")
                End If

                rst.Add(k, rsp)
            Next
            GoTo L_DoneCommunication

        Catch ex As Exception
            GoTo L_DoneCommunication

        Finally
            Dim rspDict As String = Nothing
            Dim rcDict As Boolean
            ' The disconnect XML is dropped, and mOnline is cleared only when the channel
            ' confirms.
            rcDict = mIChannel.Disconnect(Me, rspDict)
            If rcDict Then
                mOnline = False
            End If
        End Try

L_DoneCommunication:
        Return rst
    End Function

End Class

''' <summary>
''' Keeps each flag as an Integer with 1 meaning set. The Bool properties read any value other than
''' 1 as False and write back only 1 or 0.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> Friend Class FunctionAttribute
    Private mType As String
    Private mFunctionId As Integer
    Private mName As String
    Private mLabel As String
    Private mStatusSpecified As Boolean
    Private mToggle As Integer
    Private mChecked As Integer
    Private mEnabled As Integer
    Private mHidden As Integer
    Private mSeparator As Integer

    Friend Property Type() As String
        Get
            Return mType
        End Get
        Set(ByVal value As String)
            mType = value
        End Set
    End Property

    Friend Property FunctionId() As Integer
        Get
            Return mFunctionId
        End Get
        Set(ByVal value As Integer)
            mFunctionId = value
        End Set
    End Property

    Friend Property Name() As String
        Get
            Return mName
        End Get
        Set(ByVal value As String)
            mName = value
        End Set
    End Property

    Friend Property Label() As String
        Get
            Return mLabel
        End Get
        Set(ByVal value As String)
            mLabel = value
        End Set
    End Property


    Friend Property StatusSpecified() As Boolean
        Get
            Return mStatusSpecified
        End Get
        Set(ByVal value As Boolean)
            mStatusSpecified = value
        End Set
    End Property

    Friend Property Toggle() As Integer
        Get
            Return mToggle
        End Get
        Set(ByVal value As Integer)
            mToggle = value
        End Set
    End Property

    Friend Property Checked() As Integer
        Get
            Return mChecked
        End Get
        Set(ByVal value As Integer)
            mChecked = value
        End Set
    End Property

    Friend Property Enabled() As Integer
        Get
            Return mEnabled
        End Get
        Set(ByVal value As Integer)
            mEnabled = value
        End Set
    End Property

    Friend Property Hidden() As Integer
        Get
            Return mHidden
        End Get
        Set(ByVal value As Integer)
            mHidden = value
        End Set
    End Property

    Friend Property Separator() As Integer
        Get
            Return mSeparator
        End Get
        Set(ByVal value As Integer)
            mSeparator = value
        End Set
    End Property

    Friend Property ToggleBool() As Boolean
        Get
            If mToggle = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mToggle = 1
            Else
                mToggle = 0
            End If
        End Set
    End Property

    Friend Property CheckedBool() As Boolean
        Get
            If mChecked = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mChecked = 1
            Else
                mChecked = 0
            End If
        End Set
    End Property

    Friend Property EnabledBool() As Boolean
        Get
            If mEnabled = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mEnabled = 1
            Else
                mEnabled = 0
            End If
        End Set
    End Property

    Friend Property HiddenBool() As Boolean
        Get
            If mHidden = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mHidden = 1
            Else
                mHidden = 0
            End If
        End Set
    End Property

    Friend Property SeparatorBool() As Boolean
        Get
            If mSeparator = 1 Then
                Return True
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mSeparator = 1
            Else
                mSeparator = 0
            End If
        End Set
    End Property

    ''' <summary>
    ''' All five flags start at 1, so every Bool property is True on a new object, while
    ''' StatusSpecified starts False. CInt(Nothing) makes FunctionId 0.
    ''' </summary>
    Friend Sub New()
        mType = Nothing
        mFunctionId = CInt(Nothing)
        mName = Nothing
        mLabel = Nothing
        mStatusSpecified = False
        mToggle = 1
        mChecked = 1
        mEnabled = 1
        mHidden = 1
        mSeparator = 1
    End Sub

End Class
