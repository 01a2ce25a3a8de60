Imports LPTController
Imports Bit = LPTController.PortIO.BitRegister

Public Class LPTControllerTests
    <Fact>
    Public Sub DataBoxesSetAndClearSingleBits()
        ' The window is built inside Answering so that any message box shown during start-up is
        ' closed by its timer.
        Using f = Answering(Function() New Form1)
            Assert.Equal("Driver: VirtualPort", f.lblDriver.Text)
            ' Under VirtualPort no ports are detected, yet the address list still offers the three
            ' standard base addresses.
            Assert.Equal(0, f.Port.PortsCount)
            Assert.Empty(f.Port.PortsAddresses)
            Assert.Equal({"&H278", "&H378", "&H3BC"}, f.cmbAddress.Items.Cast(Of String))
            Tick(f.chkData(3))
            Assert.Equal(&H8, f.Port.PortData)
            Assert.Equal("Data: &H08", f.lblData.Text)
            Tick(f.chkData(0))
            Tick(f.chkData(3))
            ' Ticking bit 0 and then unticking bit 3 leaves only &H01.
            Assert.Equal(&H1, f.Port.PortData)
            Assert.False(f.chkData(3).Checked)
            Assert.True(f.chkData(0).Checked)
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingAnotherAddressMovesReadsAndWrites()
        Using f = Answering(Function() New Form1)
            Tick(f.chkData(0))
            Tick(f.chkControl(1))
            ' Switching the base address clears every box. The reads then show that each base
            ' keeps its own registers: the new base has data 2 and control 4 at base+2, while
            ' &H378 still holds 1 and 2.
            f.cmbAddress.SelectedItem = "&H278"
            Assert.Equal(&H278US, f.Port.PortAddress)
            Assert.Equal("Port Address: &H278", f.lblAddress.Text)
            Assert.False(f.chkData(0).Checked)
            Assert.False(f.chkControl(1).Checked)
            Tick(f.chkData(1))
            Tick(f.chkControl(2))
            Assert.Equal(2, f.Port.Inp(New IntPtr(&H278)))
            Assert.Equal(4, f.Port.Inp(New IntPtr(&H27A)))
            Assert.Equal(1, f.Port.Inp(New IntPtr(&H378)))
            Assert.Equal(2, f.Port.Inp(New IntPtr(&H37A)))
        End Using
    End Sub

    <Fact>
    Public Sub StatusAndControlSitAboveTheBaseAndWritingDataClearsDirection()
        Dim port = Answering(Function() New PortIO)
        ' Status sits at base+1 and control at base+2.
        port.Out(New IntPtr(&H379), &H80)
        port.Out(New IntPtr(&H37A), &H24)
        Assert.True(port.StatusRegister(Bit.Bit7))
        Assert.True(port.ControlRegister(Bit.Bit5))
        port.PortData = &H55
        ' Writing data clears bit 5 of control, so &H24 becomes &H04 and the data reads back
        ' unchanged.
        Assert.Equal(&H4, port.PortControl)
        Assert.Equal(&H55, port.Inp(New IntPtr(&H378)))
    End Sub

    <Fact>
    Public Sub SecondDriverOfTheSameTypeChangesNothing()
        Dim port = Answering(Function() New PortIO)
        port.PortData = &H42
        ' A second VirtualPort does not replace the first, so the data written earlier survives.
        port.SetController(New VirtualPort)
        Assert.Equal(&H42, port.PortData)
        Assert.Equal("VirtualPort", port.DriverName)
    End Sub

    <Fact>
    Public Sub WinRing0WithoutItsDllReportsNotFound()
        Assert.Equal(OpenLibSys.Status.DLL_NOT_FOUND, New OpenLibSys.WinRing0().GetStatus)
    End Sub
End Class
