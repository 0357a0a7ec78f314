Imports System.IO
Imports System.Runtime.InteropServices
Imports Jigfdt.Fdt100

''' <summary>The frame side a DTM talks to in these tests: container, events, ActiveX host, topology.</summary>
Public Class FakeFrame
    Implements IFdtContainer, IDtmEvents, IFdtActiveX, IFdtTopology, IFdtCommunicationEvents, IFdtDialog, IDtmSingleDeviceDataAccessEvents

    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Responses As New List(Of String)
    Public ReadOnly ResponseArrived As New Threading.AutoResetEvent(False)
    ''' <summary>What the DTMs report back: "upload/download/function invokeId success", "scan/read/write invokeId response", "online tag state", "released tag".</summary>
    Public ReadOnly Reports As New List(Of String)
    Public ReadOnly ReportArrived As New Threading.AutoResetEvent(False)
    Public Child As IDtm

    Public Function GetXmlSchemaPath() As String Implements IFdtContainer.GetXmlSchemaPath
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Schemas") & Path.DirectorySeparatorChar
    End Function
    Public Function LockDataSet(systemTag As String) As Boolean Implements IFdtContainer.LockDataSet
        Return True
    End Function
    Public Function SaveRequest(systemTag As String) As Boolean Implements IFdtContainer.SaveRequest
        Return True
    End Function
    Public Function UnlockDataSet(systemTag As String) As Boolean Implements IFdtContainer.UnlockDataSet
        Return True
    End Function

    Public Sub OnErrorMessage(systemTag As String, errorMessage As String) Implements IDtmEvents.OnErrorMessage
        SyncLock Messages
            Messages.Add(errorMessage)
        End SyncLock
    End Sub
    Public Sub OnApplicationClosed(invokeId As String) Implements IDtmEvents.OnApplicationClosed
    End Sub
    Public Sub OnChannelFunctionChanged(systemTag As String, channelPath As String) Implements IDtmEvents.OnChannelFunctionChanged
    End Sub
    Public Sub OnDownloadFinished(invokeId As String, success As Boolean) Implements IDtmEvents.OnDownloadFinished
        Report("download " & invokeId & " " & success)
    End Sub
    Public Sub OnFunctionChanged(systemTag As String) Implements IDtmEvents.OnFunctionChanged
    End Sub
    Public Sub OnInvokedFunctionFinished(invokeId As String, success As Boolean) Implements IDtmEvents.OnInvokedFunctionFinished
        Report("function " & invokeId & " " & success)
    End Sub
    Public Sub OnNavigation(systemTag As String) Implements IDtmEvents.OnNavigation
    End Sub
    Public Sub OnOnlineStateChanged(systemTag As String, onlineState As Boolean) Implements IDtmEvents.OnOnlineStateChanged
        Report("online " & systemTag & " " & onlineState)
    End Sub
    Public Sub OnParameterChanged(systemTag As String, parameter As String) Implements IDtmEvents.OnParameterChanged
    End Sub
    Public Sub OnPreparedToRelease(systemTag As String) Implements IDtmEvents.OnPreparedToRelease
    End Sub
    Public Sub OnPreparedToReleaseCommunication(systemTag As String) Implements IDtmEvents.OnPreparedToReleaseCommunication
        Report("released " & systemTag)
    End Sub
    Public Sub OnPrint(systemTag As String, functionCall As String) Implements IDtmEvents.OnPrint
    End Sub
    Public Sub OnProgress(systemTag As String, title As String, percent As Short, show As Boolean) Implements IDtmEvents.OnProgress
    End Sub
    Public Sub OnScanResponse(invokeId As String, response As String) Implements IDtmEvents.OnScanResponse
        Report("scan " & invokeId & " " & response)
    End Sub
    Public Sub OnUploadFinished(invokeId As String, success As Boolean) Implements IDtmEvents.OnUploadFinished
        Report("upload " & invokeId & " " & success)
    End Sub

    ''' <summary>A message the DTM shows through the frame: kept with the errors, answered with OK.</summary>
    Public Function UserDialog(systemTag As String, userMessage As String) As String Implements IFdtDialog.UserDialog
        OnErrorMessage(systemTag, userMessage)
        Return "<FDT><UserDialog resultMessage=""ok""/></FDT>"
    End Function

    Public Function CloseActiveXControlRequest(invokeId As String) As Boolean Implements IFdtActiveX.CloseActiveXControlRequest
        Return True
    End Function
    Public Function OpenActiveXControlRequest(systemTag As String, functionCall As String) As Boolean Implements IFdtActiveX.OpenActiveXControlRequest
        Return True
    End Function

    Public Function GetDtmForSystemTag(systemTag As String) As IDtm Implements IFdtTopology.GetDtmForSystemTag
        Return Child
    End Function
    Public Function ReleaseDtmForSystemTag(systemTag As String) As Boolean Implements IFdtTopology.ReleaseDtmForSystemTag
        Return True
    End Function
    Public Function CreateChild(deviceType As String, channelPath As String) As String Implements IFdtTopology.CreateChild
        Return Nothing
    End Function
    Public Function DeleteChild(systemTag As String, channelPath As String) As Boolean Implements IFdtTopology.DeleteChild
        Return False
    End Function
    Public Function GetChildNodes(systemTag As String, channelPath As String) As String Implements IFdtTopology.GetChildNodes
        Return Nothing
    End Function
    Public Function GetDtmInfoList() As String Implements IFdtTopology.GetDtmInfoList
        Return Nothing
    End Function
    ''' <summary>No DTM stands above any other here: an empty parent list.</summary>
    Public Function GetParentNodes(systemTag As String) As String Implements IFdtTopology.GetParentNodes
        Return "<FDT xmlns=""x-schema:DTMSystemTagListSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><DtmParentList><DtmSystemTagList/></DtmParentList></FDT>"
    End Function
    Public Function MoveChild(systemTag As String, destinationchannelPath As String) As Boolean Implements IFdtTopology.MoveChild
        Return False
    End Function

    Public Sub OnDeviceItemListChanged(systemTag As String) Implements IDtmSingleDeviceDataAccessEvents.OnDeviceItemListChanged
    End Sub
    Public Sub OnItemListResponse(invokeId As String, response As String) Implements IDtmSingleDeviceDataAccessEvents.OnItemListResponse
    End Sub
    Public Sub OnReadResponse(invokeId As String, response As String) Implements IDtmSingleDeviceDataAccessEvents.OnReadResponse
        Report("read " & invokeId & " " & response)
    End Sub
    Public Sub OnWriteResponse(invokeId As String, response As String) Implements IDtmSingleDeviceDataAccessEvents.OnWriteResponse
        Report("write " & invokeId & " " & response)
    End Sub

    Public Sub OnAbort(communicationReference As String) Implements IFdtCommunicationEvents.OnAbort
    End Sub
    Public Sub OnConnectResponse(invokeId As String, response As String) Implements IFdtCommunicationEvents.OnConnectResponse
        Respond(response)
    End Sub
    Public Sub OnDisconnectResponse(invokeId As String, response As String) Implements IFdtCommunicationEvents.OnDisconnectResponse
        Respond(response)
    End Sub
    Public Sub OnTransactionResponse(invokeId As String, response As String) Implements IFdtCommunicationEvents.OnTransactionResponse
        Respond(response)
    End Sub
    Private Sub Report(text As String)
        SyncLock Reports
            Reports.Add(text)
        End SyncLock
        ReportArrived.Set()
    End Sub

    ''' <summary>The first report starting with prefix, waiting up to timeout ms for it.</summary>
    Public Function WaitReport(prefix As String, Optional timeout As Integer = 20000) As String
        Dim limit As DateTime = DateTime.Now.AddMilliseconds(timeout)
        Do
            SyncLock Reports
                Dim found As String = Reports.FirstOrDefault(Function(r) r.StartsWith(prefix))
                If found IsNot Nothing Then Return found
            End SyncLock
            ' Reports may come through this thread's message loop.
            Application.DoEvents()
            ReportArrived.WaitOne(50)
        Loop While DateTime.Now < limit
        Return Nothing
    End Function

    Private Sub Respond(response As String)
        SyncLock Responses
            Responses.Add(response)
        End SyncLock
        ResponseArrived.Set()
    End Sub

    ''' <summary>The init document the frame gives a new DTM: one device type with one bus category.</summary>
    Public Shared Function InitDocument(name As String, busCategory As String) As String
        Return "<FDT xmlns=""x-schema:DTMInitSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><fdt:DtmDeviceType fdt:deviceTypeId=""1"">" &
            "<fdt:VersionInformation fdt:name=""" & name & """ fdt:vendor=""Draviria""/>" &
            "<fdt:BusCategories><fdt:BusCategory fdt:busCategory=""" & busCategory & """/></fdt:BusCategories></fdt:DtmDeviceType></FDT>"
    End Function

    ''' <summary>A function call document for functionId.</summary>
    Public Shared Function FunctionCall(functionId As Integer) As String
        Return "<FDT xmlns=""x-schema:DTMFunctionCallSchema.xml"" xmlns:fdt=""x-schema:FDTDataTypesSchema.xml""><FDTFunctionCall functionId=""" & functionId & """/></FDT>"
    End Function
End Class

''' <summary>The frame's stream for a DTM's private data, over a byte array.</summary>
Public Class MemoryComStream
    Implements UCOMIStream

    Private ReadOnly mStream As MemoryStream

    Public Sub New(Optional data As Byte() = Nothing)
        mStream = If(data Is Nothing, New MemoryStream(), New MemoryStream(data))
    End Sub

    Public Function ToArray() As Byte()
        Return mStream.ToArray()
    End Function

    Public Sub Read(pv() As Byte, cb As Integer, pcbRead As IntPtr) Implements UCOMIStream.Read
        mStream.Read(pv, 0, cb)
    End Sub
    Public Sub Write(pv() As Byte, cb As Integer, pcbWritten As IntPtr) Implements UCOMIStream.Write
        mStream.Write(pv, 0, cb)
    End Sub
    Public Sub Stat(ByRef pstatstg As STATSTG, grfStatFlag As Integer) Implements UCOMIStream.Stat
        pstatstg.cbSize = mStream.Length
    End Sub
    Public Sub Seek(dlibMove As Long, dwOrigin As Integer, plibNewPosition As IntPtr) Implements UCOMIStream.Seek
        mStream.Seek(dlibMove, CType(dwOrigin, SeekOrigin))
    End Sub
    Public Sub SetSize(libNewSize As Long) Implements UCOMIStream.SetSize
        mStream.SetLength(libNewSize)
    End Sub
    Public Sub CopyTo(pstm As UCOMIStream, cb As Long, pcbRead As IntPtr, pcbWritten As IntPtr) Implements UCOMIStream.CopyTo
        Throw New NotSupportedException()
    End Sub
    Public Sub Commit(grfCommitFlags As Integer) Implements UCOMIStream.Commit
    End Sub
    Public Sub Revert() Implements UCOMIStream.Revert
    End Sub
    Public Sub LockRegion(libOffset As Long, cb As Long, dwLockType As Integer) Implements UCOMIStream.LockRegion
    End Sub
    Public Sub UnlockRegion(libOffset As Long, cb As Long, dwLockType As Integer) Implements UCOMIStream.UnlockRegion
    End Sub
    Public Sub Clone(ByRef ppstm As UCOMIStream) Implements UCOMIStream.Clone
        ppstm = New MemoryComStream(ToArray())
    End Sub
End Class
