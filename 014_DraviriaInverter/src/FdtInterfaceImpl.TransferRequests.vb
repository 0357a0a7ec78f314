Imports Jigfdt.Fdt100

''' <summary>
''' The asynchronous data transfers the frame asks of the DTM (007 DtmProxy): parameter upload and
''' download (IDtmOnlineParameter) and the reading and writing of single device items
''' (IDtmSingleDeviceDataAccess). Each runs on a task of the thread manager; the workers in
''' DtmParameter and DtmOnlineParameter report through OnUploadFinished/OnDownloadFinished and
''' OnReadResponse/OnWriteResponse.
''' </summary>
Partial Public Class FdtInterfaceImpl

    Public Function UploadRequest(ByVal invokeId As String, ByVal parameterPath As String) As Boolean Implements IDtmOnlineParameter.UploadRequest
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmOnlineParameter::UploadRequest")
        Return StartTransfer("UploadParameter", invokeId, AddressOf mParameter.Upload, parameterPath)
    End Function

    Public Function DownloadRequest(ByVal invokeId As String, ByVal parameterPath As String) As Boolean Implements IDtmOnlineParameter.DownloadRequest
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmOnlineParameter::DownloadRequest")
        Return StartTransfer("DownloadParameter", invokeId, AddressOf mParameter.Download2, parameterPath)
    End Function

    Public Function ReadRequest(ByVal invokeId As String, ByVal itemSelectionList As String) As Boolean Implements IDtmSingleDeviceDataAccess.ReadRequest
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleDeviceDataAccess::ReadRequest")
        Return StartTransfer("ReadItems", invokeId, AddressOf mOnlineParameter.OnlineRead, itemSelectionList)
    End Function

    Public Function WriteRequest(ByVal invokeId As String, ByVal itemList As String) As Boolean Implements IDtmSingleDeviceDataAccess.WriteRequest
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "IDtmSingleDeviceDataAccess::WriteRequest")
        Return StartTransfer("WriteItems", invokeId, AddressOf mOnlineParameter.OnlineWrite, itemList)
    End Function

    ''' <summary>False when there is no online channel or the DTM has not been initialised.</summary>
    Private Function StartTransfer(ByVal name As String, ByVal invokeId As String, ByVal worker As SingleTask.strategyFunction, ByVal argument As Object) As Boolean
        If mOnlineList.Count = 0 OrElse mParameter Is Nothing Then Return False
        mParameter.CancelRequest = False
        Dim task As New SingleTask(name)
        task.StrategyDelegate = worker
        task.Argument = argument
        mThreadManager.Start(invokeId, task)
        Return True
    End Function
End Class
