Imports System.Reflection
Imports System.IO
Imports System.Configuration
Imports NationalInstruments.UI.WindowsForms

''' <summary>
''' Holds shared paths and a trace source, all set once by the shared constructor before any shared
''' member is first used.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public Class SharedResource
    Public Shared installPath As String = String.Empty
    Public Shared applicationDataPath As String = String.Empty

    'create & initialize TraceSource instance
    Public Shared trace As Diagnostics.TraceSource = Nothing

    ''' <summary>
    ''' If any step throws here, such as a missing setting or an unknown level name, the class
    ''' raises TypeInitializationException and stays unusable for the rest of the app domain.
    ''' </summary>
    Shared Sub New()
        Dim executingAssembly As Assembly = Assembly.GetExecutingAssembly()
        ' The trailing backslash lets file names be appended directly, as done for the trace file
        ' below.
        installPath = Path.GetDirectoryName(executingAssembly.Location) + "\"
        applicationDataPath = Application.LocalUserAppDataPath & "\"
        If Not Directory.Exists(applicationDataPath) Then
            Directory.CreateDirectory(applicationDataPath)
        End If
        Dim trcSwValue As String
        Dim traceFile As String
        Dim config As System.Configuration.Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(executingAssembly.Location)
        Dim group As ConfigurationSectionGroup = config.GetSectionGroup("applicationSettings")
        Dim cs As ClientSettingsSection = CType(group.Sections("Draviria.Inverter.My.MySettings"), ClientSettingsSection)
        ' Both values are read as the raw inner XML text of the settings stored in the
        ' executable's own config file.
        trcSwValue = cs.Settings.[Get]("TraceSwitch").Value.ValueXml.InnerXml
        traceFile = cs.Settings.[Get]("TraceFile").Value.ValueXml.InnerXml

        trace = New Diagnostics.TraceSource("Draviria.Inverter")
        ' The text must name a SourceLevels member; for example, "Warning" lets Critical, Error
        ' and Warning events through, and an unknown name throws ArgumentException.
        trace.Switch.Level = CType(CInt([Enum].Parse(GetType(Diagnostics.SourceLevels), trcSwValue)), Diagnostics.SourceLevels)
        ' Removing Default keeps output away from the debugger, so only the log file listener
        ' receives events.
        trace.Listeners.Remove("Default")
        ' This constructor overwrites any existing file, so each run starts a fresh log.
        Dim tfr As New StreamWriter(SharedResource.applicationDataPath & traceFile)
        tfr.AutoFlush = True
        ' AutoFlush writes each entry at once, and the synchronized wrapper serializes writes
        ' coming from multiple threads.
        Dim stw As TextWriter = System.IO.TextWriter.Synchronized(tfr)
        trace.Listeners.Add(New Diagnostics.TextWriterTraceListener(stw, "LogFile"))

        trace.TraceEvent(Diagnostics.TraceEventType.Verbose, 0, "SharedResource class initialized.")
    End Sub
End Class
