Imports Draviria.Inverter.Trace
Imports Jigfdt.Fdt100

''' <summary>The trace tool (function 7) over Modbus TCP against the stand-in drive, through the trace window's DataAccess.</summary>
Public Class TraceTests
    Const TcpUuid As String = "59629a41-285f-11db-a98b-0800200c9a66"

    <Fact>
    Public Sub TraceOfTheRunningDriveGivesItsFrequencyAndTheSecondStartEndsByItselfForReadData()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            sim.Command("set 0002 1234")
            sim.Command("run 1")
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            ' Data/Trace/WJ200_TraceConfig.ini enables the function.
            Assert.Matches("fdt:name=""InvTrace""[^>]*>\s*<Status[^>]*enabled=""1""", DirectCast(drive, IDtm).GetFunctions(""))

            Dim access As New DataAccess(DirectCast(drive, Draviria.Inverter.FdtInterfaceImpl))
            Dim setting As New Data.Setting(access)
            Dim errorText As String = Nothing
            Assert.True(access.StartTrace(setting, errorText))
            ' Channel 1 traces d001, which follows F001 (12.34 Hz) while the drive runs; channel 2 traces F001.
            Dim data As New List(Of Double()), signals As New List(Of Byte()), control As Byte
            Dim deadline As Date = Now.AddSeconds(10)
            Do While data.Count = 0 AndAlso Now < deadline
                Threading.Thread.Sleep(100)
                Assert.True(access.GetTraceData(setting, control, data, signals))
            Loop
            Assert.Equal(New Double() {12.34, 12.34}, data(0))
            Assert.True(access.StopTrace(errorText))

            ' The trace runs in the drive, nothing reads it: it keeps a sample a cycle and ends once its memory is full (the
            ' start value 1 goes); the drive stops part-way.
            Assert.True(access.StartTrace2nd(setting, errorText))
            Threading.Thread.Sleep(2000)
            Dim state As ULong = 1
            Assert.True(access.GetTraceState(state))
            sim.Command("run 0")
            deadline = Now.AddSeconds(20)
            Do While state = 1 AndAlso Now < deadline
                Threading.Thread.Sleep(200)
                Assert.True(access.GetTraceState(state))
            Loop
            Assert.Equal(0UL, state)
            data.Clear()
            control = 0
            Assert.True(access.StartReadData(setting, errorText))
            Do While (control And 4) = 0 AndAlso Now < deadline
                Threading.Thread.Sleep(100)
                Assert.True(access.GetTraceData(setting, control, data, signals))
            Loop
            Assert.Equal(New Double() {12.34, 12.34}, data(0))
            Assert.Equal(New Double() {0, 12.34}, data(data.Count - 1))
            Assert.True(access.StopReadData(errorText))
            ' Read data again finds the memory read: the end of the trace comes with no data.
            data.Clear()
            control = 0
            Assert.True(access.StartReadData(setting, errorText))
            deadline = Now.AddSeconds(5)
            Do While (control And 4) = 0 AndAlso Now < deadline
                Threading.Thread.Sleep(100)
                Assert.True(access.GetTraceData(setting, control, data, signals))
            Loop
            Assert.Equal(0, data.Count)
            Assert.NotEqual(0, control And 4)
            Assert.True(access.StopReadData(errorText))
        End Using
    End Sub

    <Fact>
    Public Sub ASignedOneByteChannelGivesItsNegativeSamples()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            ' F001's high word is 0x9C40; its first byte, 0x9C, is -100 as a signed byte.
            sim.Command("set 0001 40000")
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            Dim access As New DataAccess(DirectCast(drive, Draviria.Inverter.FdtInterfaceImpl))
            Dim setting As New Data.Setting(access)
            Dim errorText As String = Nothing
            Assert.True(access.StartTrace(setting, errorText))
            ' Channel 2 taken as one signed byte: the first byte of F001 in the line.
            setting.Data.Channels(1).DataSize = 1
            setting.Data.Channels(1).Sign = True
            Dim data As New List(Of Double()), signals As New List(Of Byte()), control As Byte
            Dim deadline As Date = Now.AddSeconds(10)
            Do While data.Count = 0 AndAlso Now < deadline
                Threading.Thread.Sleep(100)
                Assert.True(access.GetTraceData(setting, control, data, signals))
            Loop
            Assert.Equal(-1.0, data(0)(1))
            Assert.True(access.StopTrace(errorText))
        End Using
    End Sub

    <Fact>
    Public Sub InitYRangeSetsTheNewLimitsOnTheAxisThePlotIsDrawnWith()
        Dim setting As New Data.DataSettingChannel()
        setting.MaxValue = 400
        setting.LineColor = Drawing.Color.Red
        Dim channel As New Forms.Channel(Nothing, 0, 0, setting, New NationalInstruments.UI.XAxis())
        ' Start takes the setting's limits, now 0 to 50 Hz, before it starts the trace.
        channel.YMax = 50
        channel.InitYRange()
        Assert.Same(channel.YAxis, channel.GraphPlot.YAxis)
        Assert.Equal(50.0, channel.GraphPlot.YAxis.Range.Maximum)
        Assert.Equal(Drawing.Color.Red, channel.YAxis.BaseLineColor)
    End Sub
End Class
