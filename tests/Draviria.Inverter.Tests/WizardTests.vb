Imports Draviria.Inverter
Imports Draviria.Inverter.Wizard.Forms
Imports Jigfdt.Fdt100

''' <summary>
''' The drive DTM's wizards as the frame starts them (InvokeFunctionRequest with the function's id), online to the
''' stand-in drive; the wizard's windows are worked step by step as they open.
''' </summary>
<Collection("Drive windows")>
Partial Public Class WizardTests

    ''' <summary>
    ''' Runs function functionId of the drive; each step waits for its window and then acts on it. Windows still open
    ''' after a minute are closed, so that a step that never comes fails the test instead of holding it.
    ''' </summary>
    Friend Shared Sub RunFunction(drive As Object, functionId As Integer, ParamArray steps() As Func(Of Boolean))
        Dim todo As New Queue(Of Func(Of Boolean))(steps)
        Dim limit As DateTime = DateTime.Now.AddMinutes(1)
        Using timer As New Timer() With {.Interval = 300}
            AddHandler timer.Tick,
                Sub()
                    If DateTime.Now > limit Then
                        For Each window As Form In Application.OpenForms.Cast(Of Form)().Reverse().ToList()
                            window.Close()
                        Next
                    ElseIf todo.Count > 0 AndAlso todo.Peek()() Then
                        todo.Dequeue()
                    End If
                End Sub
            timer.Start()
            Assert.True(DirectCast(drive, IDtm).InvokeFunctionRequest("wizard", FakeFrame.FunctionCall(functionId)))
        End Using
        Assert.Empty(todo)
    End Sub

    ''' <summary>A step: the enabled control name of the open window of type T (a message box when T is Form) is clicked.</summary>
    Friend Shared Function Click(Of T As Form)(name As String) As Func(Of Boolean)
        Return Function()
                   Dim window As Form = Application.OpenForms.OfType(Of T)().LastOrDefault(Function(f) f.Visible AndAlso (GetType(T) IsNot GetType(Form) OrElse f.GetType().Name.Contains("MessageBox")))
                   Dim target As Control = If(window Is Nothing, Nothing, window.Controls.Find(name, True).FirstOrDefault(Function(c) c.Enabled))
                   If window Is Nothing OrElse target Is Nothing Then Return False
                   If TypeOf target Is RadioButton Then DirectCast(target, RadioButton).Checked = True Else window.BeginInvoke(New Action(AddressOf DirectCast(target, Button).PerformClick))
                   Return True
               End Function
    End Function

    ''' <summary>A step: the OK (or Yes) button of the open message box.</summary>
    Friend Shared Function AnswerOk() As Func(Of Boolean)
        Return Function()
                   Dim box As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Visible AndAlso f.GetType().Name.Contains("MessageBox"))
                   Dim ok As Button = If(box Is Nothing, Nothing, box.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = "OK" OrElse b.Text = "Yes"))
                   If ok Is Nothing Then Return False
                   box.BeginInvoke(New Action(AddressOf ok.PerformClick))
                   Return True
               End Function
    End Function

    <Fact>
    Public Sub BasicWizardAppliesTheRunCommandSourceToTheProject()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            Assert.Equal("2:Run key", DriveOnlineTests.ValueOf(drive, "A002"))
            ' Drive instruct: run by the FW/RV terminals; on to the input signal page; Complete, Apply in the result list.
            RunFunction(drive, 40, Click(Of BasicWizard)("rdbFreqFWRV"), Click(Of BasicWizard)("btnNext"),
                        Click(Of BasicWizard)("btnComplete"), Click(Of WizardResult)("btnApply"))
            Assert.Equal("1:Terminal", DriveOnlineTests.ValueOf(drive, "A002"))
        End Using
    End Sub

    <Fact>
    Public Sub BackFromTheLimitPageDropsItsEditsAlthoughATabSwitchWasRefused()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            Dim before As String = DriveOnlineTests.ValueOf(drive, "A003")
            ' Limit frequency page: A003 45 Hz, A004 out of its range, the drive tab refused; Back, Complete, Apply.
            Dim edit As Func(Of Boolean) =
                Function()
                    Dim wizard As BasicWizard = Application.OpenForms.OfType(Of BasicWizard)().FirstOrDefault()
                    Dim a003 As Control = If(wizard Is Nothing, Nothing, wizard.Controls.Find("nudMotorA003", True).FirstOrDefault())
                    If a003 Is Nothing Then Return False
                    DirectCast(a003, NumericUpDown).Value = 45
                    DirectCast(wizard.Controls.Find("nudMotorA004", True).Single(), Wizard.Controls.NumericUpDownEx).SetValue(1000)
                    DirectCast(wizard.Controls.Find("tabLimitFrequency", True).Single(), TabControl).SelectedIndex = 1
                    Return True
                End Function
            RunFunction(drive, 40, Click(Of BasicWizard)("btnNext"), Click(Of BasicWizard)("btnNext"), edit,
                        Click(Of BasicWizard)("btnBack"), Click(Of BasicWizard)("btnComplete"), Click(Of WizardResult)("btnApply"))
            Assert.Equal(before, DriveOnlineTests.ValueOf(drive, "A003"))
        End Using
    End Sub

    <Fact>
    Public Sub CancelledPidWizardLeavesTheProjectUnchanged()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            Dim before As String = DirectCast(drive, IDtmParameter).GetParameters("FDT")
            ' Reverse PID on the type page, on to the input page (taken into the wizard's copy), then Cancel and OK.
            Dim onInputPage As Func(Of Boolean) = Function() Application.OpenForms.OfType(Of PID.PidWizard)().Any(Function(w) w.Controls.Find("tabInput", True).Any())
            RunFunction(drive, 41, Click(Of PID.PidWizard)("rdbReverse"), Click(Of PID.PidWizard)("btnNext"), onInputPage,
                        Click(Of PID.PidWizard)("btnCancel"), AnswerOk())
            Assert.Equal(before, DirectCast(drive, IDtmParameter).GetParameters("FDT"))
        End Using
    End Sub

    <Fact>
    Public Sub AutoTuningWritesTheMotorDataAndCancelWritesTheOldValuesBack()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            Dim written As String = Nothing
            ' Induction motor (C198 0): base frequency 45 Hz on the motor data page, Next writes it to the drive.
            Dim setA003 As Func(Of Boolean) =
                Function()
                    Dim wizard As AutoTuning.AutoTuningWizard = Application.OpenForms.OfType(Of AutoTuning.AutoTuningWizard)().FirstOrDefault()
                    If wizard Is Nothing Then Return False
                    DirectCast(wizard.Controls.Find("nudA003", True).Single(), NumericUpDown).Value = 45
                    Return True
                End Function
            Dim readDrive As Func(Of Boolean) =
                Function()
                    Dim wizard As AutoTuning.AutoTuningWizard = Application.OpenForms.OfType(Of AutoTuning.AutoTuningWizard)().FirstOrDefault()
                    If wizard Is Nothing OrElse Not wizard.Controls.Find("btnStart", True).Any() Then Return False
                    written = sim.Command("get 1203")
                    Return True
                End Function
            RunFunction(drive, 42, setA003, Click(Of AutoTuning.AutoTuningWizard)("btnNext"), readDrive,
                        Click(Of AutoTuning.AutoTuningWizard)("btnCancel"))
            Assert.StartsWith("45 ", written)
            ' The drive's A003 before the wizard (asked twice: the stand-in may still owe the first get's "ok").
            Assert.Contains(New String() {sim.Command("get 1203"), sim.Command("get 1203")}, Function(line) line.StartsWith("60 "))
        End Using
    End Sub

    <Fact>
    Public Sub AutoTuningMeasuresTheMotorAndCompleteStoresTheResult()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            ' The drive's standard constant H020 (register 2099h), which its tuning measures as H030 (20A3h).
            sim.Command("set 2099 1500")
            ' Motor data page, Next; rotating test, Start; Complete once the result is in, and Yes to use it.
            RunFunction(drive, 42, Click(Of AutoTuning.AutoTuningWizard)("btnNext"), Click(Of AutoTuning.AutoTuningWizard)("rdbRotate"),
                        Click(Of AutoTuning.AutoTuningWizard)("btnStart"), Click(Of AutoTuning.AutoTuningWizard)("btnComplete"), AnswerOk())
            ' Measured, and stored in the drive's EEPROM by Complete.
            Assert.Equal("1500 1500", sim.Command("get 20A3"))
        End Using
    End Sub

    <Fact>
    Public Sub PermanentMagnetTuningCompleteSetsH102OnTheDrive()
        Dim port As Integer = DriveSimProcess.FreePort()
        Using sim As New DriveSimProcess("--tcp", "127.0.0.1:" & port)
            ' C198 3 (register 208Fh): the permanent-magnet pages.
            sim.Command("set 208F 3")
            Dim frame As New FakeFrame()
            Dim drive As Object = Nothing
            Assert.True(DriveOnlineTests.Connect(frame, port, drive))
            RunFunction(drive, 42, Click(Of AutoTuning.AutoTuningWizard)("btnNext"), Click(Of AutoTuning.AutoTuningWizard)("btnStart"),
                        Click(Of AutoTuning.AutoTuningWizard)("btnComplete"), AnswerOk())
            ' Yes to the tuned constants: H102 (20ADh) 1 on the drive and in its EEPROM.
            Assert.Equal("1 1", sim.Command("get 20AD"))
        End Using
    End Sub
End Class
