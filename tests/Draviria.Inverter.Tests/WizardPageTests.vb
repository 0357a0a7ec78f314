Imports Draviria.Inverter.Wizard.Forms

<Collection("Drive windows")>
Public Class WizardPageTests

    <Fact>
    Public Sub AccelDecelPageShowsEveryTimeItBinds()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            Dim hidden As List(Of String) = Nothing
            ' Basic wizard, page 4: each time box lies inside the table that holds it; then Cancel, OK.
            Dim look As Func(Of Boolean) =
                Function()
                    Dim window As BasicWizard = Application.OpenForms.OfType(Of BasicWizard)().FirstOrDefault()
                    Dim table As Control = If(window Is Nothing, Nothing, window.Controls.Find("tlpAccDec", True).FirstOrDefault())
                    If table Is Nothing Then Return False
                    hidden = New List(Of String)
                    For Each id As String In {"F002", "F003", "A092", "A093", "A095", "A096"}
                        Dim box As Control = window.Controls.Find("nudAccdec" & id, True).Single()
                        Dim bounds As System.Drawing.Rectangle = box.Bounds
                        Dim parent As Control = box.Parent
                        Do Until parent Is table
                            bounds.Offset(parent.Location)
                            parent = parent.Parent
                        Loop
                        If Not table.ClientRectangle.Contains(bounds) Then hidden.Add(id)
                    Next
                    Return True
                End Function
            WizardTests.RunFunction(drive, 40, WizardTests.Click(Of BasicWizard)("btnNext"), WizardTests.Click(Of BasicWizard)("btnNext"),
                                    WizardTests.Click(Of BasicWizard)("btnNext"), look, WizardTests.Click(Of BasicWizard)("btnCancel"), WizardTests.AnswerOk())
            Assert.Empty(hidden)
        End Using
    End Sub
End Class
