Imports Draviria.Inverter.Trans

''' <summary>
''' Fields of FdtInterfaceImpl that its pieces use but none declares (mThreadManager and the
''' close handlers of the ActiveX pages as the older full copy .10 has them), and the rest of
''' ProjectGraphSettings, the trace graph settings kept in the project.
''' </summary>
Partial Public Class FdtInterfaceImpl

    Private mThreadManager As AsyncronousProcessManager
    Private mVersion As String
    Private mUserName As String
    Private mDeviceType As DeviceSchema.Fdt_DtmDeviceType
    Friend mInvClassSub As String = ""
    Private mCommentList As IList(Of CommentTbl) = New List(Of CommentTbl)
    Friend mIInvSafetyTransaction As Draviria.InvSafetyTransaction.IInvSafetyTransaction

    ' Drive program transfer: status (0 running, 1 done, -1 failed) and percent done.
    Private mDownloadStatus As Short
    Private mDownloadPercent As Integer
    Private mUploadStatus As Short
    Private mUploadPercent As Integer

    ''' <summary>Handlers given to the ActiveX pages; ActiveXControlClosing/ApplicationClosed check which DTM is meant.</summary>
    Friend CSCtrlClosingHandler As RunStatus.ActiveXControlClosingDelegate = AddressOf ActiveXControlClosing
    Friend CSCtrlClosedHandler As RunStatus.ApplicationClosedDelegate = AddressOf ApplicationClosed
    Friend DataConverterCtrlClosingHandler As DataConverter.ActiveXControlClosingDelegate = AddressOf ActiveXControlClosing
    Friend DataConverterCtrlClosedHandler As DataConverter.ApplicationClosedDelegate = AddressOf ApplicationClosed
    Friend TraceScreenClosingHandler As Trace.Forms.MainForm.ActiveXControlClosingDelegate = AddressOf ActiveXControlClosing
    Friend TraceScreenClosedHandler As Trace.Forms.MainForm.ApplicationClosedDelegate = AddressOf ApplicationClosed
    Friend ParameterTranslatorClosingHandler As ParameterTranslatorCsvForm.ActiveXControlClosingDelegate = AddressOf ActiveXControlClosing
    Friend ParameterTranslatorClosedHandler As ParameterTranslatorCsvForm.ApplicationClosedDelegate = AddressOf ApplicationClosed

    ''' <summary>A parameter's user value as saved with the project (mParamInfoList).</summary>
    <Serializable()> _
    Partial Friend Structure ParamInfoTbl
        Dim Identifier As String
        Dim SetFlag As Boolean
        Dim SetDisp As String
        Dim SetValue As Double
    End Structure

    Partial Friend Structure StatusInfo
        Dim SFTDataSecond As Int64                 ' second soft-lock word (GetSoftLockSecond)
    End Structure

    ''' <summary>The selected type is saved with the project, so it must serialize.</summary>
    <Serializable()> _
    Partial Friend Structure INVTypeInfoTbl
        Public SoftNoCheckFlag As Boolean
    End Structure

    ''' <summary>The label (comment) the user gave a parameter, saved with the project.</summary>
    <Serializable()> _
    Friend Structure CommentTbl
        Dim Identifier As String
        Dim Comment As String
    End Structure

    Partial Public Structure ProjectGraphSettings
        Public GraphTitleVisible As Boolean
        Public MeasureVisible As Boolean
        Public GraphBackColor As Integer
        Public HCur1Color As Integer
        Public HCur2Color As Integer
        Public VCur1Color As Integer
        Public VCur2Color As Integer
        Public TriggerPointColor As Integer
        Public DataChannelSettings As List(Of DataGraphSettings)
        Public SignalChannelSettings As List(Of SignalGraphSettings)
    End Structure

    ''' <summary>Range, unit, legend and colour of one analog trace channel.</summary>
    <Serializable()> _
    Public Structure DataGraphSettings
        Public RangeMax As Double
        Public RangeMin As Double
        Public Unit As String
        Public Legend As String
        Public GraphColor As Integer
    End Structure

    ''' <summary>Legend and colour of one signal trace channel.</summary>
    <Serializable()> _
    Public Structure SignalGraphSettings
        Public GraphColor As Integer
        Public Legend As String
    End Structure
End Class
