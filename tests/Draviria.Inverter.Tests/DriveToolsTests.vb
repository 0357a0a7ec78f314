Imports Draviria.Inverter
Imports Jigfdt.Fdt100

''' <summary>
''' The drive DTM's tool pages (run status, data converter) as the frame opens them: the ProgId the DTM gives for the
''' function, the page made by that ProgId and Init with the DTM, online to the stand-in drive.
''' </summary>
<Collection("Drive windows")>
Public Class DriveToolsTests

    ''' <summary>The ActiveX page of functionId, opened on the drive DTM.</summary>
    Private Shared Function OpenPage(drive As Object, functionId As Integer) As Object
        Dim progId As String = DirectCast(drive, IDtmActiveXInformation).GetActiveXProgId(FakeFrame.FunctionCall(functionId))
        Dim page As Object = CreateObject(progId)
        ' Shown in a window of its own, as the frame hosts it; the windows of earlier pages closed.
        For Each old As Form In Application.OpenForms.Cast(Of Form)().ToList()
            old.Close()
        Next
        Dim host As New Form With {.ClientSize = DirectCast(page, Control).Size}
        host.Controls.Add(DirectCast(page, Control))
        host.Show()
        Assert.True(DirectCast(page, IDtmActiveXControl).Init("page", FakeFrame.FunctionCall(functionId), DirectCast(drive, IDtm)))
        Return page
    End Function

    ''' <summary>Runs action; a message box it shows is closed, and its text given back (Nothing when none came).</summary>
    Private Shared Function Answered(action As Action) As String
        Dim seen As String = Nothing
        Using answer As New Timer() With {.Interval = 200}
            AddHandler answer.Tick,
                Sub()
                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.GetType().Name.Contains("MessageBox")).ToList()
                        seen = box.Text
                        box.Close()
                    Next
                End Sub
            answer.Start()
            action()
        End Using
        Return seen
    End Function

    Private Shared Function Find(Of T As Control)(page As Object, name As String) As T
        Return DirectCast(page, Control).Controls.Find(name, True).OfType(Of T)().Single()
    End Function

    <Fact>
    Public Sub RunStatusRunsTheDriveAndShowsItsMonitors()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            Dim page As Object = OpenPage(drive, 2)
            ' The drive run forward at its own panel, its frequency set on the page.
            sim.Command("run 1")
            Find(Of NumericUpDown)(page, "NumericFrequency").Value = 30
            Assert.Null(Answered(Sub() Find(Of Button)(page, "ButtonSetFrequency").PerformClick()))
            ' F001 at the drive: 3000 (0.01 Hz).
            Assert.StartsWith("3000 ", sim.Command("get 2"))
            Assert.True(DirectCast(page, RunStatus).RefreshStatus())
            Assert.Equal("Forward", Find(Of Label)(page, "LabelStatus").Text)
            Assert.Equal("30.00 Hz", Find(Of Label)(page, "LabelFrequency").Text)
            Assert.Equal(30.0, DirectCast(drive, Draviria.MotorProgrammingInfo.IMotorProgrammingInfo).FrequencyMonitorValue)
            Assert.Null(Answered(Sub() Find(Of Button)(page, "ButtonStop").PerformClick()))
            Assert.Equal("Stop", Find(Of Label)(page, "LabelStatus").Text)
            Assert.Equal(0L, DirectCast(drive, Draviria.MotorProgrammingInfo.IMotorProgrammingInfo).DrivingRunStatus)
            Assert.True(DirectCast(page, IDtmActiveXControl).PrepareToRelease())
        End Using
    End Sub

    <Fact>
    Public Sub RunStatusShowsATripUntilItIsReset()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            Dim page As Object = OpenPage(drive, 2)
            sim.Command("run 1")
            sim.Command("trip 7")
            Assert.True(DirectCast(page, RunStatus).RefreshStatus())
            Assert.Equal("7", Find(Of Label)(page, "LabelTrip").Text)
            Assert.Equal("Stop", Find(Of Label)(page, "LabelStatus").Text)
            Assert.True(DirectCast(drive, Draviria.MotorProgrammingInfo.IMotorProgrammingInfo).DeviceAlarm)
            Assert.Null(Answered(Sub() Find(Of Button)(page, "ButtonReset").PerformClick()))
            Assert.Equal("-", Find(Of Label)(page, "LabelTrip").Text)
            Assert.False(DirectCast(drive, Draviria.MotorProgrammingInfo.IMotorProgrammingInfo).DeviceAlarm)
            ' The drive gone: the page says so instead of showing old values.
            sim.Command("silent 100")
            Assert.False(DirectCast(page, RunStatus).RefreshStatus())
            DirectCast(page, IDtmActiveXControl).PrepareToRelease()
        End Using
    End Sub

    ''' <summary>Download on the data converter page, its progress dialog closed once it has finished; returns its last text.</summary>
    Private Shared Function Download(page As Object) As String
        Dim text As String = Nothing
        Using answer As New Timer() With {.Interval = 300}
            AddHandler answer.Tick,
                Sub()
                    For Each dialog As ProgressDialog In Application.OpenForms.OfType(Of ProgressDialog)().ToList()
                        Dim button As Button = dialog.Controls.Find("CancelBtn", True).OfType(Of Button)().Single()
                        If button.Text = "Close" Then
                            text = dialog.Controls.Find("messageStr", True).Single().Text
                            button.PerformClick()
                        End If
                    Next
                End Sub
            answer.Start()
            Find(Of Button)(page, "ButtonDownload").PerformClick()
        End Using
        Return text
    End Function

    <Fact>
    Public Sub DataConverterWritesTheConvertedValuesToTheDrive()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            Dim page As Object = OpenPage(drive, 12)
            ' Data/WJ200_Converter_WJ200.csv: A001, A002, A003, F002, F003.
            Assert.Equal(5, Find(Of DataGridView)(page, "GridValues").Rows.Count)
            Assert.Equal("The download is complete.", Download(page))
            Assert.StartsWith("50 ", sim.Command("get 1203"))
        End Using
    End Sub

    <Fact>
    Public Sub DataConverterWritesNothingWhileTheDriveRuns()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            sim.Command("run 1")
            Dim page As Object = OpenPage(drive, 12)
            Assert.Equal("The download to the drive failed.", Download(page))
            Assert.StartsWith("60 ", sim.Command("get 1203"))
        End Using
    End Sub
End Class
