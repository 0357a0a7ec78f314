Namespace Trans
    ''' <summary>
    ''' Another drive model connected in place of this one: which device codes it answers to, and
    ''' cancelling a parameter upload that runs from it.
    ''' </summary>
    <System.Runtime.InteropServices.ComVisible(False)> _
    Friend Class AnotherDevice
        Inherits BaseAnotherDevice

        Friend Sub New(ByVal main As FdtInterfaceImpl)
            MyBase.New(main)
        End Sub

        ''' <summary>True when the registered device's codes (entryVar: code name to value) hold devicecode.</summary>
        Public Function IsMatchDeviceCode(ByVal devicecode As String, ByVal entryVar As IDictionary(Of String, String)) As Boolean
            If String.IsNullOrEmpty(devicecode) OrElse entryVar Is Nothing Then Return False
            Return entryVar.ContainsKey(devicecode) OrElse entryVar.Values.Contains(devicecode)
        End Function

        ''' <summary>Asks a running upload to stop; it stops before its next parameter.</summary>
        Public Function StopUploadParameter() As Boolean
            mCancelRequest = True
            Return True
        End Function
    End Class
End Namespace
