Imports System.Reflection
Imports Draviria.DeviceSchema
Imports Draviria.Inverter
Imports Draviria.Inverter.Wizard.Forms

Partial Public Class WizardTests

    ''' <summary>
    ''' The PID wizard's result rebuilds the drive's parameters, which the DTM hands to the frame (OnParameterChanged); a
    ''' menu keeps the form of its entries ("2:Operator"), so Download Changed finds no change where the wizard made none.
    ''' </summary>
    <Fact>
    Public Sub CompletedPidWizardKeepsTheMenuValuesInTheFormOfTheirEntries()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            RunFunction(drive, 41, Click(Of PID.PidWizard)("btnComplete"), Click(Of WizardResult)("btnApply"))
            Dim parameter = DirectCast(drive.GetType().GetProperty("Parameter", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(drive), DtmParameter)
            Dim notified As New DTMParameterSchema()
            notified.Deserialize(parameter.GetXmlDocument())
            Assert.Equal("2:Operator", CStr(DirectCast(notified.VariableList("A001").Value.GroupInValue, Fdt_Variant).ToValue()))
            Assert.Equal("1:200V", CStr(DirectCast(notified.VariableList("d103").Value.GroupInValue, Fdt_Variant).ToValue()))
        End Using
    End Sub
End Class
