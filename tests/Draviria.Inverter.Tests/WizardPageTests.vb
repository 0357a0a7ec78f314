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

    <Fact>
    Public Sub ANewRangeIsTakenWhilePermittedValuesLieOutsideTheOldOne()
        ' 0 and 100 are allowed besides 10 to 50; the page then sets 20 to 40.
        Dim box As New Wizard.Controls.NumericUpDownEx()
        box.SetRange(10, 50)
        box.PermissionValues = New List(Of Double) From {0, 100}
        box.SetRange(20, 40)
        Assert.Equal(20D, box.Minimum)
        Assert.Equal(40D, box.Maximum)
        Assert.False(box.ValidateValue(15))
        Assert.False(box.ValidateValue(45))
        box.SetValue(0)
        Assert.Equal(0D, box.Value)
        box.SetValue(100)
        Assert.Equal(100D, box.Value)
    End Sub

    <Fact>
    Public Sub ClearedPermittedValuesNarrowTheRangeBackToTheSetOne()
        ' 0 and 100 are allowed besides 10 to 50, then no longer.
        Dim box As New Wizard.Controls.NumericUpDownEx()
        box.SetRange(10, 50)
        box.PermissionValues = New List(Of Double) From {0, 100}
        box.PermissionValues = Nothing
        Assert.Equal(10D, box.Minimum)
        Assert.Equal(50D, box.Maximum)
    End Sub
End Class
