Imports System.IO
Imports RS232Controller

Public Class RS232ControllerTests
    Private Const Device As String = "/dev/ttyUSB9"

    <Fact>
    Public Sub StartAppliesSavedSettingsAndListsPorts()
        RS232Controller.My.MySettings.Default.BaudRate = BaudRate._19200
        Using f As New frmMain
            Assert.Equal(BaudRate._19200, f.ComPort.BaudRate)
            Assert.Equal("-", CStr(f.cmbPortName.Items(0)))
            Assert.Contains(Device, f.cmbPortName.Items.Cast(Of String))
        End Using
    End Sub

    ' A window on the loopback device with Output > Listen ticked. Mono's SerialPort does not join
    ' the form's components, so each test disposes the port itself.
    Private Function Listening(ByVal HexOutput As Boolean) As frmMain
        Dim f As New frmMain
        f.ComPort.PortName = Device
        f.ComPort.HexOutput = HexOutput
        f.mnuListen.PerformClick()
        Assert.True(f.ComPort.IsOpen)
        Return f
    End Function

    Private Function SendAndWait(ByVal f As frmMain, ByVal sText As String, ByVal sExpected As String) As String
        f.txtOutput.Clear()
        f.cmbInput.Text = sText
        f.mnuSend.PerformClick()
        WaitFor(Function() f.txtOutput.Text = sExpected)
        Return f.txtOutput.Text
    End Function

    <Fact>
    Public Sub SendAddsTheChosenEndingAfterTheEcho()
        Using f = Listening(True), port = f.ComPort
            For Each ending In {AppendToSend.None, AppendToSend.Cr, AppendToSend.Lf, AppendToSend.CrLf}
                f.ComPort.AppendToSend = ending
                Dim sReply = "41 54 " & {"", "0D ", "0A ", "0D 0A "}(ending)
                Dim sExpected = ">>41 54 " & vbCrLf & sReply
                Assert.Equal(sExpected, SendAndWait(f, "AT", sExpected))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ListenShowsRepliesOnTheirOwnLineUntilUnticked()
        Using f = Listening(False), port = f.ComPort
            f.ComPort.AppendToSend = AppendToSend.Cr
            Dim sExpected = ">>AT" & vbCrLf & "AT" & vbCr
            Assert.Equal(sExpected, SendAndWait(f, "AT", sExpected))
            f.mnuListen.PerformClick()
            Assert.False(f.ComPort.IsOpen)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyTextIsNotSentAndAClosedPortStillEchoes()
        Using f As New frmMain
            f.ComPort.PortName = Device
            f.ComPort.HexOutput = False
            f.ComPort.Send("")
            Assert.False(f.ComPort.IsOpen)
            Assert.Equal("", f.txtOutput.Text)

            f.ComPort.PortName = "-"
            Answering(Sub() f.ComPort.Send("AT"))
            Assert.False(f.ComPort.IsOpen)
            Assert.Equal(">>AT", f.txtOutput.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EchoMarksEveryLineInTextAndOnlyTheStartInHex()
        Using f As New frmMain
            f.ComPort.HexOutput = False
            f.ComPort.OnDataReaded("a" & vbCrLf & "b", True)
            Assert.Equal(">>a" & vbCrLf & ">>b", f.txtOutput.Text)
            f.txtOutput.Clear()
            f.ComPort.HexOutput = True
            f.ComPort.OnDataReaded("a" & vbCrLf & "b", True)
            Assert.Equal(">>61 0D 0A 62 ", f.txtOutput.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SendFileSendsTheFilesText()
        Dim sFile = Path.GetTempFileName()
        File.WriteAllText(sFile, "AT")
        Using f = Listening(True), port = f.ComPort
            f.ComPort.AppendToSend = AppendToSend.Cr
            f.OpenFileDialog1.FileName = sFile
            Answering(Sub() f.mnuSendFile.PerformClick())
            WaitFor(Function() f.txtOutput.Text.EndsWith("0D "))
            Assert.Equal(">>41 54 " & vbCrLf & "41 54 0D ", f.txtOutput.Text)
        End Using
    End Sub
End Class
