' Wraps the native WinIo library to read and write I/O ports and physical memory behind the
' IPortIO interface. The constructor loads the 32- or 64-bit DLL that matches the process, binds
' each export to a delegate field through GetDelegate, and calls InitializeWinIo. If that fails,
' it either relaunches elevated or installs the driver and retries. Inp, Out and InpPhys call
' through those delegate fields. If loading failed, the fields are Nothing and those calls end in
' their Catch blocks. Failures raise GotError and exceptions go to ErrMsg; hMod is the module
' handle shared by the constructor and GetDelegate.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Security.Permissions
Imports System.Security.Principal
Imports Microsoft.Win32
Imports System.Reflection


Public Class WinIO
    Implements IPortIO


#Region "DLL Imports"

    ''' <summary>
    ''' Kernel32 loading functions let the DLL name be chosen at run time by bitness instead of
    ''' being fixed in a DllImport attribute.
    ''' </summary>
    <DllImport("kernel32.dll")> _
    Private Shared Function LoadLibrary(ByVal DllName As String) As IntPtr
    End Function

    <DllImport("kernel32.dll")> _
    Private Shared Function GetProcAddress(ByVal hModule As IntPtr, ByVal ProcName As String) As IntPtr
    End Function

    <DllImport("kernel32.dll")> _
    Private Shared Function FreeLibrary(ByVal hModule As IntPtr) As Boolean
    End Function

#End Region

#Region "WinIoDll function prototypes"

    ''' <summary>
    ''' Each delegate signature and its StdCall convention must match the corresponding WinIo
    ''' export, or the marshalled call corrupts the stack or its arguments.
    ''' </summary>
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Function InstallWinIoDriverType(ByVal pszWinIoDriverPath As String, ByVal IsDemandLoaded As Boolean) As Boolean

    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Sub RemoveWinIoDriverType()

    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Function InitializeWinIoType() As Boolean
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Function ShutdownWinIoType() As Boolean

    ''' <summary>
    ''' Size is the width of the transfer in bytes; Inp and Out always pass 1, and the value travels
    ''' in a UInt32 either way.
    ''' </summary>
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Function GetPortValType(ByVal PortAddr As UInt16, ByRef pPortVal As UInt32, ByVal Size As UInt16) As Boolean
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Private Delegate Function SetPortValType(ByVal PortAddr As UInt16, ByVal PortVal As UInt32, ByVal Size As UInt16) As Boolean

    ''' <summary>
    ''' These types are Public because the GetPhysLong and SetPhysLong fields below are Public and
    ''' callable from outside the class.
    ''' </summary>
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Public Delegate Function GetPhysLongType(ByVal hAddress As IntPtr, ByRef pPhysVal As UInt32) As Boolean
    <UnmanagedFunctionPointer(CallingConvention.StdCall)> Public Delegate Function SetPhysLongType(ByVal hAddress As IntPtr, ByVal PhysVal As UInt32) As Boolean

#End Region


#Region "delegates"

    Private InstallWinIoDriver As InstallWinIoDriverType
    Private RemoveWinIoDriver As RemoveWinIoDriverType
    Private InitializeWinIo As InitializeWinIoType
    Private ShutdownWinIo As ShutdownWinIoType
    Private GetPortVal As GetPortValType
    Private SetPortVal As SetPortValType
    Public GetPhysLong As GetPhysLongType
    Public SetPhysLong As SetPhysLongType

#End Region


#Region "internal class members"
    ''' <summary>
    ''' Module handle returned by LoadLibrary; it stays IntPtr.Zero when neither DLL loaded, and
    ''' GetDelegate resolves every export against it.
    ''' </summary>
    Private hMod As IntPtr


#End Region

#Region "events"
    ''' <summary>
    ''' Every raise passes Nothing as the EventArgs, so handlers learn only that something failed,
    ''' not what.
    ''' </summary>
    Public Event GotError As EventHandler Implements IPortIO.GotError
#End Region

    Public Function Inp(ByVal hAddress As System.IntPtr) As Byte Implements IPortIO.Inp
        Try
            ' Port addresses are 16-bit, so anything outside 0 to &HFFFF, e.g. &H10000, is
            ' rejected before the narrowing CType to UInt16 could throw.
            If hAddress.ToInt64 > &HFFFFL OrElse hAddress.ToInt64 < 0 Then
                RaiseEvent GotError(Me, Nothing)
                Return 0
            End If

            Dim tmp_val As UInt32
            ' With Size 1 only the low byte is meaningful, so tmp_val is narrowed to Byte for the
            ' result.
            If GetPortVal(CType(hAddress.ToInt32, UInt16), tmp_val, 1) = True Then
                Return CType(tmp_val, Byte)
            Else
                RaiseEvent GotError(Me, Nothing)
                Return 0
            End If
        Catch ex As Exception
            ' Exceptions here both raise GotError and go to ErrMsg; the caller gets 0, the same
            ' value as a failed read.
            RaiseEvent GotError(Me, Nothing)
            ErrMsg(ex)
            Return 0
        End Try
    End Function

    Public Sub Out(ByVal hAddress As System.IntPtr, ByVal Value As Byte) Implements IPortIO.Out
        Try
            If hAddress.ToInt64 > &HFFFFL OrElse hAddress.ToInt64 < 0 Then
                RaiseEvent GotError(Me, Nothing)
                Return
            End If

            ' The Byte widens implicitly to the UInt32 parameter; Size 1 writes just that byte.
            If SetPortVal(CType(hAddress.ToInt32, UInt16), Value, 1) = False Then
                RaiseEvent GotError(Me, Nothing)
            End If

        Catch ex As Exception
            ' Unlike Inp, an exception in Out is only passed to ErrMsg and GotError is not raised.
            ErrMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Get address of an exported function from a DLL and return it as a delegate
    ''' </summary>
    ''' <param name="procName">exported function name</param>
    ''' <param name="delegateType">type of delegate to be returned.
    ''' Note that this type <b>MUST MATCH</b> the UnmanagedFunctionPointer
    ''' attribute of the actual unmanaged function.
    ''' </param>
    ''' <returns>A Delegate object representing the unmanaged function</returns>
    Private Function GetDelegate(ByVal procName As String, ByVal delegateType As Type) As [Delegate]
        Try
            ' The lookup uses the exact export name, so a misspelled name yields IntPtr.Zero and
            ' takes the Else branch.
            Dim pProc As IntPtr = GetProcAddress(hMod, procName)
            If pProc <> IntPtr.Zero Then
                Return Marshal.GetDelegateForFunctionPointer(pProc, delegateType)
            Else
                ' The exception is thrown into the local Catch, so callers never see it: ErrMsg
                ' reports it and Nothing is returned.
                Dim hr As Integer = Marshal.GetHRForLastWin32Error()
                Throw Marshal.GetExceptionForHR(hr)
            End If
        Catch ex As Exception
            ErrMsg(ex)
            Return Nothing
        End Try
    End Function

    Private Function GetDelegate(Of delegateType)(ByVal procName As String) As delegateType
        ' A Nothing from a failed lookup passes through the conversion unchanged, leaving the
        ' target delegate field Nothing.
        Return CType(CObj(GetDelegate(procName, GetType(delegateType))), delegateType)
    End Function

    ''' <summary>
    ''' Call this before accessing the ports 
    ''' </summary>
    Public Sub New()
        Try
            'load the library and get the installDriver and initialize function 
            If IntPtr.Size = 4 Then
                ' IntPtr.Size is 4 in a 32-bit process and 8 in a 64-bit one; the DLL must match
                ' the process bitness to load at all.
                hMod = LoadLibrary("WinIo32.dll")
            ElseIf IntPtr.Size = 8 Then
                hMod = LoadLibrary("WinIo64.dll")
            End If
            If hMod = IntPtr.Zero Then
                MessageBox.Show("Can't find WinIo dll." & vbLf & _
                "Make sure the WinIo library files are located in the same directory as your executable file.", _
                "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Returning here leaves every delegate field Nothing.
                Return
            End If

            ' All exports are bound before InitializeWinIo is first called.
            InitializeWinIo = GetDelegate(Of InitializeWinIoType)("InitializeWinIo")
            GetPortVal = GetDelegate(Of GetPortValType)("GetPortVal")
            SetPortVal = GetDelegate(Of SetPortValType)("SetPortVal")
            ShutdownWinIo = GetDelegate(Of ShutdownWinIoType)("ShutdownWinIo")
            InstallWinIoDriver = GetDelegate(Of InstallWinIoDriverType)("InstallWinIoDriver")
            RemoveWinIoDriver = GetDelegate(Of RemoveWinIoDriverType)("RemoveWinIoDriver")
            GetPhysLong = GetDelegate(Of GetPhysLongType)("GetPhysLong")
            SetPhysLong = GetDelegate(Of SetPhysLongType)("SetPhysLong")
            Dim bSuccess As Boolean = InitializeWinIo()

            If bSuccess = False Then

                ' A non-admin process relaunches elevated and then exits. RunAsAdminRestart starts
                ' nothing when "runas" is already among the arguments, but the exit still happens.
                If Me.IsAdmin = False Then
                    MsgBox("Program will restart as admin")
                    Me.RunAsAdminRestart()
                    RaiseEvent GotError(Me, Nothing)
                    Environment.Exit(0)
                    Return

                ElseIf IntPtr.Size = 8 Then
                    ' Only the 64-bit path asks about test mode; cancelling ends the process.
                    Dim okpress As MsgBoxResult = MsgBox("your PC should be in test mode; do you want to swich to test mode now", MsgBoxStyle.OkCancel)
                    If okpress <> MsgBoxResult.Ok Then
                        RaiseEvent GotError(Me, Nothing)
                        Environment.Exit(0)
                        Return
                    End If
                    ' Process.Start does not wait, so the driver install below runs while
                    ' TestModeOn.cmd may still be executing.
                    Me.RunAsAdmin(Application.StartupPath & "\TestModeOn.cmd")
                End If
                ' Installs the driver file of matching bitness from the startup folder, passing
                ' True for IsDemandLoaded, then retries InitializeWinIo once.
                Dim bInstall As Boolean = InstallWinIoDriver(Application.StartupPath & If(IntPtr.Size = 8, "\WinIo64.sys", "\WinIo32.sys"), True)
                If bInstall = True Then

                    bSuccess = InitializeWinIo()

                    If bSuccess = False Then
                        RaiseEvent GotError(Me, Nothing)
                        MsgBox("Error raised; maybe this will solved if you reboot your PC")
                    End If
                Else
                    RaiseEvent GotError(Me, Nothing)
                    MsgBox("Please reboot your PC")
                    Return

                End If
            End If
        Catch ex As Exception
            ErrMsg(ex)
        End Try
    End Sub

    Public Function InpPhys(ByVal hAddress As System.IntPtr) As System.IntPtr Implements IPortIO.InpPhys
        Try

            Dim tmp_val As UInt32
            ' No range check is done on the physical address; the 32-bit value read is returned
            ' wrapped in an IntPtr.
            If GetPhysLong(hAddress, tmp_val) = True Then
                Return New IntPtr(tmp_val)
            Else
                RaiseEvent GotError(Me, Nothing)
                Return IntPtr.Zero
            End If
        Catch ex As Exception
            ErrMsg(ex)
            ' Nothing for the IntPtr structure is IntPtr.Zero, so an exception and a failed read
            ' return the same value.
            Return Nothing
        End Try
    End Function

    Public Function IsAdmin() As Boolean
        Try
            Dim osVersion As OperatingSystem = Environment.OSVersion
            ' The Win32Windows platform has no administrator role, so it is treated as admin.
            If osVersion.Platform = PlatformID.Win32Windows Then
                Return True
            End If
            Dim identity As WindowsIdentity = WindowsIdentity.GetCurrent
            Dim principle As New WindowsPrincipal(identity)
            ' With UAC active, a non-elevated token of an administrator account still returns
            ' False here.
            Return principle.IsInRole(WindowsBuiltInRole.Administrator)
        Catch ex As Exception
            ErrMsg(ex)
            Return False
        End Try
    End Function

    Public Function RunAsAdmin(ByVal sPath As String) As Boolean
        Try
            Dim processInfo As New ProcessStartInfo
            ' The runas verb only triggers the elevation prompt through the shell, which requires
            ' UseShellExecute to be True.
            processInfo.UseShellExecute = True
            processInfo.WorkingDirectory = Environment.CurrentDirectory
            processInfo.FileName = sPath
            processInfo.Verb = "runas"
            ' The argument "runas" marks the relaunched process so RunAsAdminRestart can recognise
            ' it and avoid relaunching again.
            processInfo.Arguments = "runas"
            Try
                Process.Start(processInfo)
            Catch
                Return False
            End Try
            Return True
        Catch ex As Exception
            ErrMsg(ex)
            Return False
        End Try
    End Function

    Public Function RunAsAdminRestart() As Boolean
        Try
            'If the process has been elevated, a commandline argument is passed
            'Look to see if there is an arg, if so, return
            For Each arg As String In Environment.GetCommandLineArgs
                If arg.Equals("runas") Then
                    Return False
                End If
            Next
            ' Relaunches the entry assembly's own file elevated, with "runas" as its argument.
            Return RunAsAdmin(Assembly.GetEntryAssembly().Location)
        Catch ex As Exception
            ErrMsg(ex)
            Return False
        End Try
    End Function

End Class
