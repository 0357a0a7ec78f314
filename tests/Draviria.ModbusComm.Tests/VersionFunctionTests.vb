Imports Draviria.ModbusComm
Imports Jigfdt.COMInterop
Imports Jigfdt.Fdt100
Imports Xunit

Public Class VersionFunctionTests
    <Fact>
    Public Sub VersionOpensOnTheFramesThreadAndClosesAgain()
        Dim dtm As Object = CreateObject("Draviria.ModbusComm.CommMainImpl")
        DirectCast(dtm, UCOMIPersistStreamInit).InitNew()
        DirectCast(dtm, IDtm).Environment("tag-v", New FakeFrame())
        DirectCast(dtm, IDtm).InitNew(FakeFrame.InitDocument("Modbus", "59629a40-285f-11db-a98b-0800200c9a66"))

        ' The About box draws on the frame's thread: a second UI thread broke Mono's GDI+ and window state.
        Assert.True(DirectCast(dtm, IDtm).InvokeFunctionRequest("invoke-v1", FakeFrame.FunctionCall(3)))
        Dim about As Form = Application.OpenForms.OfType(Of AboutBox)().Single()
        Assert.False(about.InvokeRequired)
        Assert.True(about.Visible)
        ' Closing it ends the function, which can then be started again.
        about.Close()
        Assert.Empty(Application.OpenForms.OfType(Of AboutBox)())
        Assert.True(DirectCast(dtm, IDtm).InvokeFunctionRequest("invoke-v2", FakeFrame.FunctionCall(3)))
        Application.OpenForms.OfType(Of AboutBox)().Single().Close()
    End Sub
End Class
