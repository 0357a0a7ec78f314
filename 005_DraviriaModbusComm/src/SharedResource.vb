Imports System.IO
Imports System.Reflection
Imports System.Configuration

''' <summary>
''' Install path, the trace of this DTM and its settings (read from the DLL's own .config), after
''' the SharedResource of part 004.
''' </summary>
<Runtime.InteropServices.ComVisible(False)> _
Friend Class SharedResource
    Shared Sub New()
        Dim currentAssembly As Assembly = Assembly.GetExecutingAssembly
        installPath = Path.GetDirectoryName(currentAssembly.Location) & Path.DirectorySeparatorChar
        applicationDataPath = Application.LocalUserAppDataPath & Path.DirectorySeparatorChar
        If Not Directory.Exists(applicationDataPath) Then
            Directory.CreateDirectory(applicationDataPath)
        End If
        Dim configFile As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(currentAssembly.Location)
        Dim groupSetting As ClientSettingsSection = DirectCast(configFile.GetSectionGroup("applicationSettings").Sections("My.MySettings"), ClientSettingsSection)
        Dim traceSwitch As String = groupSetting.Settings.Get("TraceSwitch").Value.ValueXml.InnerXml
        Dim traceFile As String = groupSetting.Settings.Get("TraceFile").Value.ValueXml.InnerXml
        extendSendTimeout = Integer.Parse(groupSetting.Settings.Get("ExtendSendTimeout").Value.ValueXml.InnerXml)
        trace = New TraceSource("ModbusComm")
        trace.Switch.Level = CType(System.Enum.Parse(GetType(SourceLevels), traceSwitch), SourceLevels)
        trace.Listeners.Remove("Default")
        Dim outputFile As New StreamWriter(applicationDataPath & traceFile)
        outputFile.AutoFlush = True
        trace.Listeners.Add(New TextWriterTraceListener(TextWriter.Synchronized(outputFile), "LogFile"))
    End Sub

    Public Shared installPath As String = String.Empty
    Friend Shared applicationDataPath As String = String.Empty
    Public Shared trace As TraceSource = Nothing
    Friend Shared extendSendTimeout As Integer = 0

    Friend Shared Sub TraceEvent(ByVal eventType As TraceEventType, ByVal id As Integer, ByVal message As String)
        trace.TraceEvent(eventType, id, message)
    End Sub
End Class
