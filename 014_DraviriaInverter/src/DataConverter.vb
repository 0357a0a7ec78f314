Imports System.Globalization
Imports System.IO
Imports Jigfdt.Fdt100

''' <summary>
''' The DataConverter ActiveX page of the DTM (function 12), written from its callers: the ProgIds
''' and CLSIDs of GetActiveXGuid/GetActiveXProgId, the close handlers the DTM registers, the menu
''' entry DtmFunction.Init builds only when Data\&lt;prefix&gt;_Converter_&lt;ConvertType&gt;[_&lt;language&gt;].csv
''' exists, and ProgressDialog, which writes mDownloadList to the drive. The page lists the
''' converter file's values (one "parameter ID,value" line each, after a header line) beside the
''' project's values; Download writes them to the drive once DataConverter_Ready finds it online
''' and stopped.
''' </summary>
<ComClass(DataConverter.ClassId, DataConverter.InterfaceId, DataConverter.EventsId)> _
<System.Runtime.InteropServices.ProgId("DataConverter")> _
Public Class DataConverter
    Inherits UserControl
    Implements IDtmActiveXControl

    Public Const ClassId As String = "6F48B291-2ACE-4172-A5DD-6E05381245A8"
    Public Const InterfaceId As String = "0E3A5C7B-9D1F-4B28-A6E4-7C3B2D1E0F93"
    Public Const EventsId As String = "5A4B3C2D-1E0F-4A9B-8C7D-6E5F4A3B2C14"

    Public Delegate Sub ActiveXControlClosingDelegate(ByVal args As ApplicationEventArgs)
    Public Delegate Sub ApplicationClosedDelegate(ByVal args As ApplicationEventArgs)

    Friend Shared ActiveXControlClosingHandler As ActiveXControlClosingDelegate
    Friend Shared ApplicationClosedHandler As ApplicationClosedDelegate

    ''' <summary>One value to write: the parameter and its new value as the converter file gives it.</summary>
    Friend Class DownloadItem
        Public ParameterID As String
        Public setVal As String
    End Class

    ''' <summary>The values ProgressDialog writes, in file order.</summary>
    Friend mDownloadList As New List(Of DownloadItem)
    ''' <summary>ProgressDialog's step: 0 idle or finished, 1 ready check, 2 to 4 writing, 5 report.</summary>
    Friend DataConvStatus As Integer
    Friend CancelFlag As Boolean

    Private mIDtm As IDtm
    Private mFdtInterfaceImpl As FdtInterfaceImpl
    Private mInvokeId As String
    Private mCommunication As DtmCommunication

    Friend WithEvents GridValues As New DataGridView With {.Name = "GridValues", .Location = New Point(8, 8), .Size = New Size(460, 220), _
        .AllowUserToAddRows = False, .ReadOnly = True, .RowHeadersVisible = False, .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
    Friend WithEvents ButtonDownload As New Button With {.Name = "ButtonDownload", .Text = "Download", .Location = New Point(296, 236), .Size = New Size(84, 26), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Friend WithEvents ButtonClose As New Button With {.Name = "ButtonClose", .Text = "Close", .Location = New Point(384, 236), .Size = New Size(84, 26), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}

    Public Sub New()
        Size = New Size(476, 270)
        GridValues.Columns.Add("ID", "ID")
        GridValues.Columns.Add("Name", "Name")
        GridValues.Columns.Add("Project", "Project value")
        GridValues.Columns.Add("Converted", "Converted value")
        Controls.AddRange(New Control() {GridValues, ButtonDownload, ButtonClose})
    End Sub

    ''' <summary>The converter file of the device's first ConvertType (plain name first, then the one of the language).</summary>
    Friend Shared Function ConverterFile(ByVal impl As FdtInterfaceImpl) As String
        Dim types() As String = impl.SetIniCls.SetInvInfo(impl.InvTypeInfoIndex).ConvertType
        If types Is Nothing OrElse types.Length = 0 Then Return Nothing
        Dim name As String = SharedResource.installPath & "Data\" & impl.FilePrefixName & "_Converter_" & types(0)
        If File.Exists(name & ".csv") Then Return name & ".csv"
        If File.Exists(name & "_" & impl.LanguageCode & ".csv") Then Return name & "_" & impl.LanguageCode & ".csv"
        Return Nothing
    End Function

    Public Function Init(ByVal invokeId As String, ByVal functionCall As String, ByVal dtm As IDtm) As Boolean Implements IDtmActiveXControl.Init
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "DataConverter::Init")
        mIDtm = dtm
        mInvokeId = invokeId
        mFdtInterfaceImpl = DirectCast(dtm, FdtInterfaceImpl)
        For Each comm As DtmCommunication In mFdtInterfaceImpl.OnlineList.Values
            If comm.Tag = "Main" Then
                mCommunication = comm
            End If
        Next
        mFdtInterfaceImpl.DataConverterFlag = True
        mFdtInterfaceImpl.FunctionInfo.NotifyChanged()

        Dim file As String = ConverterFile(mFdtInterfaceImpl)
        If file Is Nothing Then
            MessageBox.Show(My.Resources.Strings.FileNotOpened, My.Resources.Strings.FuncMenuDataConverter, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return True
        End If
        Dim info As INVInfoClass = mFdtInterfaceImpl.InvInfoCls
        Dim lines() As String = System.IO.File.ReadAllLines(file)
        For Each line As String In lines.Skip(1)
            Dim cells() As String = line.Split(","c)
            Dim value As Double
            If cells.Length < 2 OrElse Not Double.TryParse(cells(1).Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, value) Then Continue For
            Dim index As Integer = info.GetParamInfoIndex(cells(0).Trim())
            ' A parameter this model lacks, or a value outside its range, is not converted.
            If index < 0 OrElse Not info.INVInfo.ParamInfo(index).ValidateValue(value) Then
                SharedResource.trace.TraceEvent(TraceEventType.Warning, 0, "DataConverter: not converted " & line)
                Continue For
            End If
            Dim param As INVInfoClass.ParamInfoTbl = info.INVInfo.ParamInfo(index)
            mDownloadList.Add(New DownloadItem With {.ParameterID = param.Identifier, .setVal = value.ToString(CultureInfo.CurrentCulture)})
            GridValues.Rows.Add(param.Identifier, param.Name, param.UserValue, value)
        Next
        ButtonDownload.Enabled = mDownloadList.Count > 0
        Return True
    End Function

    ''' <summary>The drive can take the values: the channel is online and the drive stopped (d003 0).</summary>
    Friend Function DataConverter_Ready() As Boolean
        If mCommunication Is Nothing OrElse Not mCommunication.Online Then Return False
        Dim status As Double
        Return mCommunication.CommandRun(BasicCommunication.Commands.GetRunStatus, "d003", status) AndAlso status = 0
    End Function

    ''' <summary>Writes the list to the drive (ProgressDialog).</summary>
    Private Sub ButtonDownload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonDownload.Click
        If mCommunication Is Nothing Then
            MessageBox.Show(My.Resources.Strings.DownloadOffline, My.Resources.Strings.FuncMenuDataConverter, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        CancelFlag = False
        Using dialog As New ProgressDialog(Me, mCommunication, mFdtInterfaceImpl)
            dialog.ShowDialog()
        End Using
    End Sub

    Private Sub ButtonClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonClose.Click
        Dim args As New ApplicationEventArgs With {.InvokeId = mInvokeId, .IDtmPtr = mIDtm}
        If ActiveXControlClosingHandler IsNot Nothing Then ActiveXControlClosingHandler(args)
    End Sub

    Public Function PrepareToRelease() As Boolean Implements IDtmActiveXControl.PrepareToRelease
        SharedResource.trace.TraceEvent(TraceEventType.Information, 0, "DataConverter::PrepareToRelease")
        Dim args As New ApplicationEventArgs With {.InvokeId = mInvokeId, .IDtmPtr = mIDtm}
        If ApplicationClosedHandler IsNot Nothing Then ApplicationClosedHandler(args)
        If mFdtInterfaceImpl IsNot Nothing Then
            mFdtInterfaceImpl.DataConverterFlag = False
            mFdtInterfaceImpl.FunctionInfo.NotifyChanged()
        End If
        mIDtm = Nothing
        Return True
    End Function
End Class
