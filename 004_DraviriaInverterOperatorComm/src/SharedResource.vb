' Keeps process-wide settings in shared fields: the assembly folder, a per-user data folder, a
' send timeout value and a TraceSource that writes to a file. The shared constructor sets all of
' them once, before the first use of any shared member, so a bad setting surfaces there as a
' type-initialization exception.
Imports System
Imports System.IO
Imports System.Drawing.Image
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Reflection
Imports System.Configuration

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class SharedResource
  Shared Sub New()
    Dim currentAssembly As Assembly = Assembly.GetExecutingAssembly
    installPath = Path.GetDirectoryName(currentAssembly.Location) & System.IO.Path.DirectorySeparatorChar
    applicationDataPath = Application.LocalUserAppDataPath & System.IO.Path.DirectorySeparatorChar
    If Not Directory.Exists(applicationDataPath) Then
      Directory.CreateDirectory(applicationDataPath)
    End If
    ' 変動項目取得
    Dim configFile As System.Configuration.Configuration = ConfigurationManager.OpenExeConfiguration(currentAssembly.Location)
    ' Settings come from the applicationSettings group, section My.MySettings, of the assembly's
    ' own .config file; a missing group, section or setting throws here.
    Dim configGroup As ConfigurationSectionGroup = configFile.GetSectionGroup("applicationSettings")
    Dim groupSetting As ClientSettingsSection = DirectCast(configGroup.Sections("My.MySettings"), ClientSettingsSection)
    ' 出力レベル
    Dim TraceSwitch As String = groupSetting.Settings.Get("TraceSwitch").Value.ValueXml.InnerXml
    ' ファイル生成パス
    Dim TraceFile As String = groupSetting.Settings.Get("TraceFile").Value.ValueXml.InnerXml
    ' Adapter通信待ち時間
    extendSendTimeout = groupSetting.Settings.Get("ExtendSendTimeout").Value.ValueXml.InnerXml
    ' トレースリソース
    SharedResource.trace = New TraceSource("InverterOperatorComm")
    ' TraceSwitch must name a SourceLevels member, such as Verbose or Error, or Enum.Parse throws.
    SharedResource.trace.Switch.Level = CType(System.Enum.Parse(GetType(SourceLevels), TraceSwitch), SourceLevels)
    SharedResource.trace.Listeners.Remove("Default")
    ' The log file is created or overwritten at each start; AutoFlush plus the synchronized
    ' wrapper write each event at once and serialize writes from several threads.
    Dim outputFile As New StreamWriter(applicationDataPath & TraceFile)
    outputFile.AutoFlush = True
    Dim sw As TextWriter = TextWriter.Synchronized(outputFile)
    SharedResource.trace.Listeners.Add(New TextWriterTraceListener(sw, "LogFile"))
  End Sub
  ''' <summary>
  ''' VB runs these initializers before the shared constructor body, so the values it assigns are
  ''' kept.
  ''' </summary>
  Public Shared installPath As String = String.Empty
  Friend Shared applicationDataPath As String = String.Empty
  Public Shared trace As TraceSource = Nothing
  Friend Shared extendSendTimeout As Object = 0
End Class
