Imports System.IO
Imports RS232Controller

Public Class RS232ControllerTests
    ''' <summary>
    ''' A loopback device: every byte written to it comes back as received data.
    ''' </summary>
    Private Const Device As String = "/dev/ttyUSB9"

    <Fact>
    Public Sub StartAppliesSavedSettingsAndListsPorts()
        ' The saved baud rate is set before the window is built, so the constructor must read it
        ' from settings. The port list begins with "-", a name that never opens.
        RS232Controller.My.MySettings.Default.BaudRate = BaudRate._19200
        Using f As New frmMain
            Assert.Equal(BaudRate._19200, f.ComPort.BaudRate)
            Assert.Equal("-", CStr(f.cmbPortName.Items(0)))
            Assert.Contains(Device, f.cmbPortName.Items.Cast(Of String))
        End Using
    End Sub

    ' A window on the loopback device with Output > Listen ticked. Mono's SerialPort does not join
    ' the form's components, so each test disposes the port itself; what an earlier test left on the
    ' device is dropped.
    Private Function Listening(ByVal HexOutput As Boolean) As frmMain
        Dim f As New frmMain
        f.ComPort.PortName = Device
        f.ComPort.HexOutput = HexOutput
        f.mnuListen.PerformClick()
        Assert.True(f.ComPort.IsOpen)
        ' Drops any bytes an earlier test left on the device so that only this test's reply is
        ' seen.
        f.ComPort.DiscardInBuffer()
        Return f
    End Function

    Private Function SendAndWait(ByVal f As frmMain, ByVal sText As String, ByVal sExpected As String) As String
        ' Cleared first so that the wait compares only this exchange's output.
        f.txtOutput.Clear()
        f.cmbInput.Text = sText
        f.mnuSend.PerformClick()
        ' WaitFor gives up after three seconds, so a missing reply shows up as the actual text in
        ' the assertion that follows.
        WaitFor(Function() f.txtOutput.Text = sExpected)
        Return f.txtOutput.Text
    End Function

    <Fact>
    Public Sub SendAddsTheChosenEndingAfterTheEcho()
        Using f = Listening(True), port = f.ComPort
            For Each ending In {AppendToSend.None, AppendToSend.Cr, AppendToSend.Lf, AppendToSend.CrLf}
                f.ComPort.AppendToSend = ending
                ' Indexing the array by the enum assumes None, Cr, Lf and CrLf are 0 to 3. With Cr
                ' the expected text is ">>41 54 ", a line break, then "41 54 0D ". The echo leaves
                ' out the ending, while the device's reply includes it.
                Dim sReply = "41 54 " & {"", "0D ", "0A ", "0D 0A "}(ending)
                Dim sExpected = ">>41 54 " & vbCrLf & sReply
                Assert.Equal(sExpected, SendAndWait(f, "AT", sExpected))
            Next
            ' The device's bytes of &H80 and above show as their own values.
            f.txtOutput.Clear()
            ' Bytes written straight to the port come back and are shown as two-digit hex, so &H80
            ' and &HFF appear as "80 FF ".
            port.Write(New Byte() {&H80, &HFF}, 0, 2)
            WaitFor(Function() f.txtOutput.TextLength >= 6)
            Assert.Equal("80 FF ", f.txtOutput.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ListenShowsRepliesOnTheirOwnLineUntilUnticked()
        Using f = Listening(False), port = f.ComPort
            f.ComPort.AppendToSend = AppendToSend.Cr
            ' In text mode the echo is ">>AT" followed by a line break, and the reply "AT" plus
            ' its carriage return is shown as is.
            Dim sExpected = ">>AT" & vbCrLf & "AT" & vbCr
            Assert.Equal(sExpected, SendAndWait(f, "AT", sExpected))
            ' Clicking Listen a second time closes the port.
            f.mnuListen.PerformClick()
            Assert.False(f.ComPort.IsOpen)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyTextIsNotSentAndAClosedPortStillEchoes()
        Using f As New frmMain
            f.ComPort.PortName = Device
            f.ComPort.HexOutput = False
            ' Empty text sends nothing, echoes nothing and does not open the port.
            f.ComPort.Send("")
            Assert.False(f.ComPort.IsOpen)
            Assert.Equal("", f.txtOutput.Text)

            f.ComPort.PortName = "-"
            ' With "-" as the port name the port never opens, yet the text is still echoed as
            ' ">>AT". Answering closes any dialog the failed send shows.
            Answering(Sub() f.ComPort.Send("AT"))
            Assert.False(f.ComPort.IsOpen)
            Assert.Equal(">>AT", f.txtOutput.Text)
        End Using
    End Sub

    <Fact>
    Public Sub EchoMarksEveryLineInTextAndOnlyTheStartInHex()
        Using f As New frmMain
            f.ComPort.HexOutput = False
            ' Passing True marks the data as an echo. Text mode prefixes each line with ">>",
            ' while hex mode puts ">>" only before the first byte: 61 0D 0A 62.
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
            ' Send File sends the file's text followed by the chosen ending. The echo shows only
            ' the file's bytes, and the device returns them with 0D added.
            Answering(Sub() f.mnuSendFile.PerformClick())
            WaitFor(Function() f.txtOutput.Text.EndsWith("0D "))
            Assert.Equal(">>41 54 " & vbCrLf & "41 54 0D ", f.txtOutput.Text)
        End Using
    End Sub

    Private ReadOnly Dir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    Private Function NewFile(ByVal sName As String, ByVal sText As String) As String
        Dim sFile = Path.Combine(Dir, sName)
        File.WriteAllText(sFile, sText)
        Return sFile
    End Function

    ' A window started with no command history, no recent files and vertical scrolling only.
    Private Shared Function NewWindow() As frmMain
        ' The settings object is shared across windows and tests, so values an earlier test saved
        ' would leak into this window without this reset.
        With RS232Controller.My.MySettings.Default
            .SendItems = Nothing
            .InputMRU = ""
            .OutputMRU = ""
            .InputScrollBars = ScrollBars.Vertical
        End With
        Return New frmMain
    End Function

    Private Shared Function Recent(ByVal menu As ToolStripMenuItem) As String()
        ' Only enabled entries are kept, which skips the disabled "Recent File" placeholder.
        Return menu.DropDownItems.OfType(Of MostRecentlyFilesLib.MostRecentlyFilesItem).Where(Function(i) i.Enabled).Select(Function(i) i.FileName).ToArray
    End Function

    Private Shared Sub ClickRecent(ByVal menu As ToolStripMenuItem, ByVal sFile As String)
        ' Single fails if the file is missing from the enabled entries or appears among them more
        ' than once.
        menu.DropDownItems.OfType(Of MostRecentlyFilesLib.MostRecentlyFilesItem).Single(Function(i) i.Enabled AndAlso i.FileName = sFile).PerformClick()
    End Sub

    Private Shared Sub OutputOpen(ByVal f As frmMain, ByVal sFile As String)
        f.OpenFileDialog1.FileName = sFile
        Answering(Sub() f.mnuOutput.DropDownItems("mnuOutputOpen").PerformClick())
    End Sub

    Private Shared Sub Answered(ByVal f As frmMain, ByVal item As ToolStripMenuItem, ByVal sFile As String)
        ' The save dialog opens at this name and is accepted by Answering's timer.
        f.SaveFileDialog1.FileName = sFile
        Answering(Sub() item.PerformClick())
    End Sub

    <Fact>
    Public Sub SentCommandsEnterTheHistory()
        Using f = NewWindow(), port = f.ComPort
            f.ComPort.PortName = Device
            For i = 1 To 12
                f.cmbInput.Text = "c" & i
                f.mnuSend.PerformClick()
            Next
            f.cmbInput.Text = "c5"
            f.mnuSend.PerformClick()
            f.txtInput.Text = "from the input box"
            f.mnuSend.PerformClick()
            Dim items = RS232Controller.My.MySettings.Default.SendItems
            ' Twelve sends, a repeat of c5 and one send from the input box leave eleven entries: a
            ' leading empty entry and ten commands, newest first. The repeated c5 neither moves
            ' nor duplicates, c1 to c3 fall off, and c4 ends up last.
            Assert.Equal(11, items.Count)
            Assert.Equal({"", "from the input box", "c12"}, items.Cast(Of String).Take(3))
            Assert.Equal("c4", items(10))
            ' A send taken from the input box clears that box afterwards.
            Assert.Equal("", f.txtInput.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAndSaveAsWriteTheBoxesAndNameTheCaption()
        Dim sIn = Path.Combine(Dir, "cmd.txt"), sOut = Path.Combine(Dir, "log.txt")
        Using f = NewWindow()
            f.txtInput.Text = "input 1"
            ' The first save of an unnamed box asks for a file through the dialog. The later Save
            ' writes to the same file without asking.
            Answered(f, f.mnuInputSave, sIn)
            f.txtInput.Text = "input 2"
            f.mnuInputSave.PerformClick()
            f.txtOutput.Text = "output 1"
            Answered(f, f.mnuOutputSaveAs, sOut)
            f.txtOutput.Text = "output 2"
            f.mnuOutputSave.PerformClick()
            Assert.Equal("input 2", File.ReadAllText(sIn))
            Assert.Equal("output 2", File.ReadAllText(sOut))
            ' The caption shows each box's file name without its extension, input first, then
            ' ">>", then output.
            Assert.Equal("RS232 Controller [cmd]>>[log]", f.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OutputOpenTakesFilesUnder32KByte()
        Dim sBig = NewFile("big.txt", New String("b"c, 32768))
        Dim sSmall = NewFile("small.txt", New String("s"c, 32767))
        Using f = NewWindow()
            ' 32768 characters are refused and the box stays empty. One character fewer loads in
            ' full.
            OutputOpen(f, sBig)
            Assert.Equal("", f.txtOutput.Text)
            OutputOpen(f, sSmall)
            Assert.Equal(32767, f.txtOutput.TextLength)
            Assert.Equal("RS232 Controller >>[small]", f.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RecentFilesSurviveARestartAndReopenOnClick()
        Dim sSent = NewFile("sent.txt", "AT"), sLog = NewFile("log.txt", "logged")
        Dim sIn = Path.Combine(Dir, "in.txt"), sOut = Path.Combine(Dir, "out.txt")
        Using f = NewWindow(), port = f.ComPort
            ' The port is "-", so the send fails, yet the sent file still enters the Input menu's
            ' recent list.
            f.ComPort.PortName = "-"
            f.OpenFileDialog1.FileName = sSent
            Answering(Sub() f.mnuSendFile.PerformClick())
            f.txtInput.Text = "saved input"
            Answered(f, f.mnuInputSaveAs, sIn)
            OutputOpen(f, sLog)
            Answered(f, f.mnuOutputSaveAs, sOut)
            f.Show()
            ' Exit saves the recent lists, and Reload then reads them back as a new start would.
            ' Each list keeps the newest file first.
            f.mnuInputExit.PerformClick()
        End Using
        RS232Controller.My.MySettings.Default.Reload()
        Using f As New frmMain
            Assert.Equal({sIn, sSent}, Recent(f.mnuInput))
            Assert.Equal({sOut, sLog}, Recent(f.mnuOutput))
            f.mnuInputNew.PerformClick()
            ' A click on a recent entry loads that file, moves it to the top and names it in the
            ' caption. The later Save writes back to that file.
            ClickRecent(f.mnuInput, sSent)
            ClickRecent(f.mnuOutput, sLog)
            Assert.Equal("AT", f.txtInput.Text)
            Assert.Equal("logged", f.txtOutput.Text)
            Assert.Equal({sSent, sIn}, Recent(f.mnuInput))
            Assert.Equal({sLog, sOut}, Recent(f.mnuOutput))
            Assert.Equal("RS232 Controller [sent]>>[log]", f.Text)
            f.txtInput.Text = "changed"
            f.mnuInputSave.PerformClick()
            Assert.Equal("changed", File.ReadAllText(sSent))
        End Using
    End Sub

    <Fact>
    Public Sub PortSettingsAreSavedAndAppliedToTheNextWindow()
        Using f = NewWindow()
            f.ComPort.BaudRate = BaudRate._38400
            ' Save stores the baud rate at once. The stop bits changed afterwards are stored only
            ' when Exit saves on close.
            f.Save()
            RS232Controller.My.MySettings.Default.Reload()
            Assert.Equal(BaudRate._38400, RS232Controller.My.MySettings.Default.BaudRate)
            f.ComPort.StopBits = IO.Ports.StopBits.Two
            f.Show()
            f.mnuInputExit.PerformClick()
        End Using
        RS232Controller.My.MySettings.Default.Reload()
        Using f As New frmMain
            Assert.Equal(BaudRate._38400, f.ComPort.BaudRate)
            Assert.Equal(IO.Ports.StopBits.Two, f.ComPort.StopBits)
        End Using
    End Sub

    <Fact>
    Public Sub ClearAndHorizontalScrollingActOnTheirBox()
        Using f = NewWindow()
            f.cmbInput.Text = "cmd"
            f.txtInput.Text = "in"
            f.txtOutput.Text = "out"
            ' New on the Input menu clears both the command line and the input box but leaves the
            ' output box untouched.
            f.mnuInputNew.PerformClick()
            Assert.Equal("", f.cmbInput.Text & f.txtInput.Text)
            Assert.Equal("out", f.txtOutput.Text)
            f.mnuOutputNew.PerformClick()
            Assert.Equal("", f.txtOutput.Text)
            f.mnuInputHorizontalScrolling.PerformClick()
            ' Each toggle acts only on its own box. The input goes from vertical scrolling to
            ' both, and the output ends with vertical scrolling.
            f.mnuOutputHorizontalScrolling.PerformClick()
            Assert.Equal(ScrollBars.Both, f.txtInput.ScrollBars)
            Assert.Equal(ScrollBars.Vertical, f.txtOutput.ScrollBars)
            f.Show()
            f.mnuInputExit.PerformClick()
        End Using
        RS232Controller.My.MySettings.Default.Reload()
        Using f As New frmMain
            ' After a restart the input box's scroll bars and the tick on its menu item are both
            ' restored from settings.
            Assert.Equal(ScrollBars.Both, f.txtInput.ScrollBars)
            Assert.True(f.mnuInputHorizontalScrolling.Checked)
        End Using
    End Sub
End Class
