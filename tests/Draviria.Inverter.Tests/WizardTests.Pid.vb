Imports System.Reflection
Imports Draviria.DeviceSchema
Imports Draviria.Inverter
Imports Draviria.Inverter.Wizard.Forms
Imports Jigfdt.Fdt100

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

    ''' <summary>The output page's FBV on terminal 11 (C021 31) and OD on terminal 12 (C022 4) download to the drive.</summary>
    <Fact>
    Public Sub PidWizardsOutputTerminalsDownloadToTheDrive()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            Dim assign As Func(Of Boolean) =
                Function()
                    Dim wizard As PID.PidWizard = Application.OpenForms.OfType(Of PID.PidWizard)().FirstOrDefault()
                    Dim fbv As Control = If(wizard Is Nothing, Nothing, wizard.Controls.Find("chkFBV", True).FirstOrDefault())
                    If fbv Is Nothing Then Return False
                    DirectCast(fbv, CheckBox).Checked = True
                    DirectCast(wizard.Controls.Find("cmbFBV", True).Single(), ComboBox).SelectedIndex = 1
                    DirectCast(wizard.Controls.Find("chkOD", True).Single(), CheckBox).Checked = True
                    DirectCast(wizard.Controls.Find("cmbOD", True).Single(), ComboBox).SelectedIndex = 2
                    Return True
                End Function
            RunFunction(drive, 41, Click(Of PID.PidWizard)("btnNext"), Click(Of PID.PidWizard)("btnNext"), Click(Of PID.PidWizard)("btnNext"),
                        assign, Click(Of PID.PidWizard)("btnComplete"), Click(Of WizardResult)("btnApply"))
            Const path As String = "FDT/DtmDevice/ExportedVariables/fdt:DtmVariables[@name='C']/fdt:DtmVariable[@name='{0}']"
            Assert.True(DirectCast(drive, IDtmOnlineParameter).DownloadRequest("down", String.Format(path, "C021") & "|" & String.Format(path, "C022")))
            Assert.Equal("download down True", frame.WaitReport("download down"))
            Assert.StartsWith("31 ", sim.Command("get 206D"))
            ' Asked twice: the stand-in may still owe the first get's "ok".
            Assert.Contains(New String() {sim.Command("get 206F"), sim.Command("get 206F")}, Function(line) line.StartsWith("4 "))
        End Using
    End Sub
End Class
