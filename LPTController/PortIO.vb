' Wraps one of several port-access backends behind the IPortIO interface and builds parallel-port
' register access on top of it. The constructor checks the startup folder for backend file pairs
' in a fixed order and passes the first match to SetController. SetController checks a WinRing0
' backend's status, scans physical memory for port base addresses and selects the last one found
' as PortAddress. The data, status and control registers are then read and written at PortAddress,
' +1 and +2 through the chosen backend, and backend GotError events are re-raised from this
' object. Admin checks and an elevated self-restart are also provided.
Imports System.Runtime.InteropServices
Imports System.Security.Principal

Public Class PortIO : Implements IPortIO

#Region "API Code"

    Public Sub About()
        MsgBox("REM -----------------------------------------------------------------
REM * ! This is unsafe code and provided without any warranty
REM * ! End user is responsible about damages by the use of the code.
REM * ! 
REM * ! Don't remove this notice in any distribution !
REM * ! 
REM * ! By Contoso Labs 
REM * ! http://www.articles.example/Articles/ContosoLabs#Articles
REM * -----------------------------------------------------------------")
    End Sub
#End Region


#Region " SET Controler "

    Private WithEvents _PortIO As IPortIO
    Private _DriverName As String

    ''' <summary>
    ''' Returns early for Nothing, for another PortIO instance, and when the current backend already
    ''' has the same type. A repeated call with the same backend type therefore neither replaces the
    ''' backend nor rescans addresses.
    ''' </summary>
    Public Sub SetController(ByVal v As IPortIO)

        ' Control input
        If v Is Nothing Then
            Return
        End If

        ' Check same control
        If v.GetType Is Me.GetType Then
            Return
        End If

        ' The same control ?
        If _PortIO IsNot Nothing Then
            If _PortIO.GetType Is v.GetType Then
                Return
            End If
        End If

        ' The backend's type name becomes the driver name; only the WinRing0 branch below
        ' overrides it.
        _DriverName = v.GetType.Name
        _PortIO = v

        If v.GetType Is GetType(LPTController.OpenLibSys.WinRing0) Then
            _DriverName = "WinRing0"

            Dim WinRing0 As LPTController.OpenLibSys.WinRing0 = v

            ' DLL_NOT_FOUND ends the process, while version and initialize errors only show a
            ' message and fall through to the DLL status check.
            Select Case WinRing0.GetStatus
                Case OpenLibSys.Status.NO_ERROR
                    ' Win Ring is Ok
                Case OpenLibSys.Status.DLL_NOT_FOUND
                    MessageBox.Show("Status Error!! DLL_NOT_FOUND")
                    Environment.Exit(0)
                Case OpenLibSys.Status.DLL_INCORRECT_VERSION
                    MessageBox.Show("Status Error!! DLL_INCORRECT_VERSION")
                Case OpenLibSys.Status.DLL_INITIALIZE_ERROR
                    MessageBox.Show("Status Error!! DLL_INITIALIZE_ERROR")
            End Select

            ' Each listed status other than OLS_DLL_NO_ERROR shows a message and ends the process
            ' with exit code 0; a value not listed falls through.
            Select Case WinRing0.GetDllStatus()
                Case OpenLibSys.OlsDllStatus.OLS_DLL_NO_ERROR

                Case OpenLibSys.OlsDllStatus.OLS_DRIVER_NOT_LOADED
                    MessageBox.Show("DLL Status Error!! OLS_DRIVER_NOT_LOADED")
                    Environment.Exit(0)

                Case OpenLibSys.OlsDllStatus.OLS_UNSUPPORTED_PLATFORM
                    MessageBox.Show("DLL Status Error!! OLS_UNSUPPORTED_PLATFORM")
                    Environment.Exit(0)

                Case OpenLibSys.OlsDllStatus.OLS_DLL_DRIVER_NOT_FOUND
                    MessageBox.Show("DLL Status Error!! OLS_DLL_DRIVER_NOT_FOUND")
                    Environment.Exit(0)
                Case OpenLibSys.OlsDllStatus.OLS_DLL_DRIVER_UNLOADED
                    MessageBox.Show("DLL Status Error!! OLS_DLL_DRIVER_UNLOADED")
                    Environment.Exit(0)

                Case OpenLibSys.OlsDllStatus.DRIVER_NOT_LOADED_ON_NETWORK
                    MessageBox.Show("DLL Status Error!! DRIVER_NOT_LOADED_ON_NETWORK")
                    Environment.Exit(0)
                Case OpenLibSys.OlsDllStatus.OLS_DLL_UNKNOWN_ERROR
                    MessageBox.Show("DLL Status Error!! OLS_DLL_UNKNOWN_ERROR")
                    Environment.Exit(0)
            End Select

        End If

        ' The scan reads through _PortIO, so it must stay after the assignment above. If the scan
        ' finds &H378 then &H278, PortAddress becomes &H278; if it finds nothing, the &H378
        ' default is kept.
        GetParallelPortAddress()
        If _PortsAddresses.Count > 0 Then
            PortAddress = _PortsAddresses(_PortsAddresses.Count - 1)
        End If
    End Sub

#End Region

#Region " Events "

    Public Event GotError As EventHandler Implements LPTController.IPortIO.GotError

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Runs the helper script hidden and waits for it, then reads C:\Temp\bcdedit.txt. The first
    ''' trimmed, lowercased line starting with "testsigning" decides the result: "testsigning yes"
    ''' gives True, "testsigning no" gives False. It also returns True when no such line exists or
    ''' anything throws, such as a missing file.
    ''' </summary>
    Public Function IsTestSigning() As Boolean
        Try
            Dim bcdeditPath As String = "C:\Temp\bcdedit.txt"

            Shell(Application.StartupPath & "\WinIO\IsTestSigning.cmd", AppWinStyle.Hide, True)

            Dim bcdeditLines As String() = System.IO.File.ReadAllLines(bcdeditPath)

            For Each curLine As String In bcdeditLines
                If curLine Is Nothing Then
                    curLine = ""
                End If
                curLine = LCase(Trim(curLine))
                If curLine.StartsWith("testsigning") Then
                    Return curLine.EndsWith("yes")
                End If
            Next

            Return True
        Catch ex As Exception
            _ErrMsg.ErrMsg(ex)
            Return True
        End Try
    End Function

#End Region

#Region " Public Functions"

    Public Function DriverName() As String
        Return _DriverName
    End Function

    ''' <summary>
    ''' On a 64-bit process (IntPtr.Size = 8) the second name is used. For example,
    ''' IsExists("inpout32", "inpoutx64") then needs both inpoutx64.dll and inpoutx64.sys in the
    ''' startup folder.
    ''' </summary>
    Private Function IsExists(ByVal s32File As String, ByVal s64File As String) As Boolean

        Try
            Dim DllFilePath As String = Application.StartupPath & "\" & If(Not IntPtr.Size = 8, s32File, s64File) '32/64 bits
            Return System.IO.File.Exists(DllFilePath & ".dll") AndAlso _
                System.IO.File.Exists(DllFilePath & ".sys")
        Catch ex As Exception
            _ErrMsg.ErrMsg(ex)
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The branch order sets priority: Win9x gets DirectIO; otherwise InpOut, then WinRing0 if the
    ''' WinIo files are absent or test signing reports on, then WinIO, then VirtualPort. Any
    ''' exception shows its message and ends the process.
    ''' </summary>
    Public Sub New()

        Try

            ' Win ME/98/..
            If MHelper.IsWin9x Then
                SetController(New DirectIO)
                Return
            End If

            If IsExists("inpout32", "inpoutx64") Then
                SetController(New InpOut)
            ElseIf IsExists("WinRing0", "WinRing0x64") AndAlso _
                (Not IsExists("WinIo32", "WinIo64") OrElse Me.IsTestSigning) Then
                SetController(New OpenLibSys.WinRing0)
            ElseIf IsExists("WinIo32", "WinIo64") Then
                ' These branches skip SetController, so no address scan runs and PortAddress keeps
                ' its &H378 default.
                _DriverName = "WinIO"
                _PortIO = New WinIO
            Else
                ' Nothing was found
                MsgBox("No library found; a Virtual Port will be used")
                _DriverName = "VirtualPort"
                _PortIO = New VirtualPort
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error")
            Environment.Exit(0)
        End Try
    End Sub

#End Region

#Region " Port Registers "

    ' PortData:
    ' Read and write the lines, Bits 0 to 7 correspond to D0 to D7.
    ' A read to this port reads the current status of pins D0-D7 at 
    ' the 25-pin connector. A write to this port writes the eight 
    ' bits to the eight data lines.
    ' Info: *http://en.wikipedia.org/wiki/PCI_parallel_port#The_Data_Register
    Public Property PortData() As Byte
        Get
            ' Reads the data register at the base address itself, with no offset.
            Return _PortIO.Inp(New IntPtr(PortAddress))
        End Get
        Set(ByVal Value As Byte)
            Try
                ' Each data write first reads the control register at base+2, and writes it back
                ' when bit 5 was set, before the data byte goes out.
                Dim bDirectionEnabled As Boolean = ControlRegister(BitRegister.Bit5)

                ' Disable input mode 
                If bDirectionEnabled Then
                    SetControlRegister(BitRegister.Bit5, False)
                End If

                _PortIO.Out(New IntPtr(PortAddress), Value)
            Catch ex As Exception
                _ErrMsg.ErrMsg(ex)
            End Try
        End Set
    End Property

    ' Returns true if the register bit is set
    Public Function DataRegister(ByVal Bit As BitRegister) As Boolean
        ' The And keeps only the masked bit, and any nonzero result converts to True. For example,
        ' PortData &H05 And Bit2 (4) gives 4, so the result is True.
        Return Me.PortData And Bit
    End Function

    ' Set the data register.
    Public Sub SetDataRegister(ByVal Bit As BitRegister, ByVal Value As Boolean)
        Try
            If Value Then
                ' Read-modify-write of the whole byte: &H05 Or Bit1 writes &H07. Each call reads
                ' the port, so concurrent writers can overwrite each other's bits.
                PortData = PortData Or Bit
            Else
                PortData = PortData And Not Bit
            End If
        Catch ex As Exception
            _ErrMsg.ErrMsg(ex)
        End Try
    End Sub

    ' PortStatus:
    ' Read only. It should be possible to read the current status of 
    ' pins 10-17, 15, 13, 12, and 10.
    ' Info: *http://en.wikipedia.org/wiki/PCI_parallel_port#The_Status_Register
    Public ReadOnly Property PortStatus() As Byte
        Get
            ' With base &H378 this reads &H379.
            Return _PortIO.Inp(New IntPtr(PortAddress + 1US))
        End Get
    End Property

    ' Returns true if the register bit is set
    Public Function StatusRegister(ByVal Bit As BitRegister) As Boolean
        Return Me.PortStatus And Bit
    End Function

    ' PortControl:
    ' Read and write.
    ' Info: *http://en.wikipedia.org/wiki/PCI_parallel_port#The_Control_Register
    Public Property PortControl() As Byte
        Get
            ' With base &H378 this reads and writes &H37A.
            Return _PortIO.Inp(New IntPtr(PortAddress + 2US))
        End Get

        Set(ByVal Value As Byte)
            _PortIO.Out(New IntPtr(PortAddress + 2US), Value)
        End Set
    End Property

    ' Returns true if the register bit is set
    Public Function ControlRegister(ByVal Bit As BitRegister) As Boolean
        Return Me.PortControl And Bit
    End Function

    ' Set the control register.
    Public Sub SetControlRegister(ByVal Bit As BitRegister, ByVal Value As Boolean)
        Try
            If Value Then
                ' Same read-modify-write as SetDataRegister: clearing Bit5 on &H2C writes &H0C.
                PortControl = PortControl Or Bit
            Else
                PortControl = PortControl And Not Bit
            End If
        Catch ex As Exception
            _ErrMsg.ErrMsg(ex)
        End Try
    End Sub
#End Region

#Region " Admin Functions "

    ' Returns true if the current user has administrator rights
    Public Function IsAdmin() As Boolean
        Try
            Dim osInfo As OperatingSystem = Environment.OSVersion
            ' Win32Windows platforms are treated as admin without any role check.
            If osInfo.Platform = PlatformID.Win32Windows Then
                Return True
            End If

            Dim principal As WindowsPrincipal
            Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent()
            principal = New WindowsPrincipal(identity)
            Return principal.IsInRole(WindowsBuiltInRole.Administrator)
        Catch ex As Exception
            _ErrMsg.ErrMsg(ex)
            Return False
        End Try
    End Function

    ' Starts the given program with administrator rights
    Public Function RunAsAdmin(ByVal sPath As String) As Boolean
        ' Shell execution with the "runas" verb requests elevation. The "runas" argument is passed
        ' to the new process as the marker that RunAsAdminRestart looks for.
        Try
            Dim startInfo As New ProcessStartInfo()
            startInfo.UseShellExecute = True
            startInfo.WorkingDirectory = Environment.CurrentDirectory
            startInfo.FileName = sPath
            startInfo.Verb = "runas"
            startInfo.Arguments = "runas"

            Try
                Process.Start(startInfo)
            Catch
                ' A failed start, for instance when the elevation prompt is declined, returns
                ' False instead of reporting an error.
                Return False
            End Try

            Return True
        Catch ex As Exception
            _ErrMsg.ErrMsg(ex)
            Return False
        End Try
    End Function

    ' Restarts this program with administrator rights, unless already restarted
    Public Function RunAsAdminRestart() As Boolean
        Try
            ' An argument exactly equal to "runas" (case-sensitive) marks this process as the
            ' restarted copy, so no second restart is attempted and no loop occurs.
            Dim args As String() = Environment.GetCommandLineArgs()

            For Each arg As String In args
                If arg.Equals("runas") Then
                    Return False
                End If
            Next

            ' True only means a new process was started; this process keeps running unless the
            ' caller exits it.
            Return RunAsAdmin(System.Reflection.Assembly.GetEntryAssembly().Location)
        Catch ex As Exception
            _ErrMsg.ErrMsg(ex)
            Return False
        End Try
    End Function

#End Region

#Region " Registers Descriptions"

    ' http://en.wikipedia.org/wiki/Parallel_port#Pinouts
    ' http://en.wikipedia.org/wiki/PCI_parallel_port#Registers
    Public Enum BitRegister As Byte
        ''' <summary>
        ''' Each member is a single-bit mask, from Bit0 = 1 to Bit7 = 128, meant for And/Or against
        ''' a register byte.
        ''' </summary>
        Bit0 = 2 ^ 0
        Bit1 = 2 ^ 1
        Bit2 = 2 ^ 2
        Bit3 = 2 ^ 3
        Bit4 = 2 ^ 4
        Bit5 = 2 ^ 5
        Bit6 = 2 ^ 6
        Bit7 = 2 ^ 7
    End Enum

    'If a Parallel port (LPT) base address not linked to earliest 
    'Parallel port (LPT) address: LPT1 is always linked to 888 everything 
    Public Enum CommonAddress As Integer
        ''' <summary>
        ''' H378 is the initial value of PortAddress.
        ''' </summary>
        H378 = &H378 '888
        H278 = &H278 '632
        H3BC = &H3BC '956
    End Enum

#End Region

#Region " Ports Addresses "

    ' Number of Parallel Ports that we may have
    Public Enum ParallelPort
        Port0 = 0
        Port1 = 1
        Port2 = 2
        Port3 = 3
        Port4 = 4
        Port5 = 5
        Port6 = 6
        Port7 = 7
        Port8 = 8
        Port9 = 9
    End Enum

    ' List and c ontrol of the Parallel ports addresses
    Public ReadOnly Property PortsAddresses() As List(Of UShort)

        Get
            ' Returns the live list object. Each scan replaces the list, so a reference taken
            ' earlier keeps the old contents.
            Return _PortsAddresses
        End Get
    End Property

    Dim _PortsAddresses As New List(Of UShort)

    Private Sub GetParallelPortAddress()

        Try
            ' A new list per scan keeps addresses from accumulating across SetController calls.
            _PortsAddresses = New List(Of UShort)()

            ' Entries are two bytes apart: Port0 is read at &H408, Port1 at &H40A, up to Port9 at
            ' &H41A. The loop stops at the first value that is 0 or below, or &HFFF or above, so
            ' at most ten contiguous entries are kept.
            For pp As Integer = 0 To 9
                Dim Address As Integer = _PortIO.InpPhys(New IntPtr(&H408 + 2 * pp)).ToInt32

                If Address <= 0 OrElse Address >= &HFFF Then
                    Exit For
                End If

                _PortsAddresses.Add(CUShort(Address))
            Next
        Catch ex As Exception
            _ErrMsg.ErrMsg(ex)
        End Try
    End Sub

#End Region

#Region " Port Address "
    ' Access the address of the Parallel Port
    Dim _PortAddress As UShort = CommonAddress.H378

    Public Property PortAddress As UShort
        Get
            Return _PortAddress
        End Get
        Set(value As UShort)
            Try
                ' The probe read only matters if it throws; then the message is shown and the
                ' previous address stays. A backend that never throws, such as VirtualPort,
                ' accepts any value.
                Try
                    ' Check whether the port is attainable.
                    _PortIO.Inp(New IntPtr(value))
                Catch
                    MsgBox("Invalid Address")
                    Return
                End Try

                _PortAddress = value
            Catch ex As Exception
                _ErrMsg.ErrMsg(ex)
            End Try
        End Set
    End Property
#End Region

#Region "Ports Management"

    ' Select the current PP to use (if the address is valid)
    Dim _Port As ParallelPort = ParallelPort.Port0

    Protected Property Port() As ParallelPort
        Get
            Return _Port
        End Get
        Set(ByVal value As ParallelPort)
            Try
                ' Get the Parallel Port from enum
                Dim PP As Integer = CInt(Right(System.Enum.GetName(GetType(ParallelPort), value), 1))

                ' An index past the scanned list raises GotError with no event args and leaves
                ' PortAddress unchanged.
                If PP >= _PortsAddresses.Count Then
                    RaiseEvent GotError(Me, Nothing)
                    Return
                End If

                PortAddress = _PortsAddresses.Item(PP)
            Catch ex As Exception
                _ErrMsg.ErrMsg(ex)
            End Try
        End Set
    End Property

    Public Function PortsCount() As Integer
        Return _PortsAddresses.Count
    End Function

#End Region

#Region " Direct Port Functions "

    ''' <summary>
    ''' The direct functions pass addresses straight to the backend, with no base offset added.
    ''' </summary>
    Public Function Inp(ByVal hAddress As IntPtr) As Byte Implements LPTController.IPortIO.Inp
        Return _PortIO.Inp(hAddress)
    End Function

    Public Function InpPhys(ByVal hAddress As IntPtr) As IntPtr Implements LPTController.IPortIO.InpPhys
        Return _PortIO.InpPhys(hAddress)
    End Function

    Public Sub Out(ByVal hAddress As IntPtr, ByVal Value As Byte) Implements LPTController.IPortIO.Out
        _PortIO.Out(hAddress, Value)
    End Sub

#End Region


    ''' <summary>
    ''' Re-raises the backend's error with this wrapper as sender, so listeners only need to
    ''' subscribe here.
    ''' </summary>
    Private Sub _PortIO_GotError(ByVal sender As Object, ByVal e As System.EventArgs) Handles _PortIO.GotError
        RaiseEvent GotError(Me, Nothing)
    End Sub
End Class
