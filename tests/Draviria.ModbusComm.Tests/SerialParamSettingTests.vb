Imports Draviria.ModbusComm
Imports Xunit

Public Class SerialParamSettingTests
    <Fact>
    Public Sub ResponseTimeoutTakesDigitsOnly()
        ' Set parses the timeout as a whole number: the box's mask lets no letter in.
        Using control As New SerialParamSetting()
            Dim timeout As MaskedTextBox = DirectCast(control.Controls.Find("MaskedTextBoxResponseTimeout", True)(0), MaskedTextBox)
            timeout.Text = "abc"
            Assert.Equal("", timeout.Text.Trim())
            timeout.Text = "2500"
            Assert.Equal(2500, Int32.Parse(timeout.Text))
        End Using
    End Sub
End Class
