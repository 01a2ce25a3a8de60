Imports RS232Controller

Public Class RS232ControllerTests
    <Fact>
    Public Sub StartAppliesSavedSettingsAndListsPorts()
        RS232Controller.My.MySettings.Default.BaudRate = BaudRate._19200
        Using f As New frmMain
            Assert.Equal(BaudRate._19200, f.ComPort.BaudRate)
            Assert.Equal("-", CStr(f.cmbPortName.Items(0)))
        End Using
    End Sub
End Class
