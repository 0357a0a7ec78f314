Imports Draviria.MotorProgrammingInfo

Public Class ProgramLinkTests

    <Fact>
    Public Sub OnlyModbusTcpCarriesTheDriveProgram()
        ' Setting.ini's programBusCategory: 005 has EzSQ requests on its Modbus TCP channel alone.
        For Each link As KeyValuePair(Of String, Boolean) In New Dictionary(Of String, Boolean) From {
                {"59629a41-285f-11db-a98b-0800200c9a66", True},
                {"5b5d1cb2-a05e-4d7c-9726-dc47a9567ac2", False},
                {"59629a40-285f-11db-a98b-0800200c9a66", False}}
            Dim frame As New FakeFrame()
            DriveOnlineTests.NewModbusDtm(frame, "59629a41-285f-11db-a98b-0800200c9a66")
            Dim drive As Object = DriveOnlineTests.NewDriveDtm(frame, link.Key, 502)
            Assert.Equal(link.Value, DirectCast(drive, IMotorProgrammingInfo).CheckProgramSupport())
        Next
    End Sub
End Class
