Namespace OpenLibSys

    ''' <summary>
    ''' Outcome of construction, kept in _Status and read through GetStatus. The constructor sets
    ''' DLL_INITIALIZE_ERROR when the DLL loads but refuses to start, and DLL_NOT_FOUND when the
    ''' call throws; otherwise it stays NO_ERROR.
    ''' </summary>
    Public Enum Status
        NO_ERROR
        DLL_NOT_FOUND
        DLL_INCORRECT_VERSION
        DLL_INITIALIZE_ERROR
    End Enum

    ' The codes of the WinRing0 DLL's GetDllStatus.
    Public Enum OlsDllStatus
        ''' <summary>
        ''' GetDllStatus casts the DLL's raw UInteger straight to this enum, so a code not listed
        ''' here comes through as a bare number. OLS_DLL_UNKNOWN_ERROR is also what GetDllStatus
        ''' returns when the call itself throws.
        ''' </summary>
        OLS_DLL_NO_ERROR = 0
        OLS_UNSUPPORTED_PLATFORM = 1
        OLS_DRIVER_NOT_LOADED = 2
        OLS_DLL_DRIVER_NOT_FOUND = 3
        OLS_DLL_DRIVER_UNLOADED = 4
        DRIVER_NOT_LOADED_ON_NETWORK = 5
        OLS_DLL_UNKNOWN_ERROR = 9
    End Enum

    ''' <summary>
    ''' Port access through WinRing0.dll, or WinRing0x64.dll in a 64-bit process.
    ''' </summary>
    Public Class WinRing0
        Implements IPortIO

        ''' <summary>
        ''' Declare binds on first call, so a missing WinRing0.dll surfaces as an exception at that
        ''' call, which every method below catches.
        ''' </summary>
        Private Class Ols32
            Public Declare Auto Function InitializeOls Lib "WinRing0.dll" () As Boolean
            Public Declare Auto Function GetDllStatus Lib "WinRing0.dll" () As UInteger
            Public Declare Auto Function ReadIoPortByte Lib "WinRing0.dll" (ByVal Port As UShort) As Byte
            Public Declare Auto Sub WriteIoPortByte Lib "WinRing0.dll" (ByVal Port As UShort, ByVal Value As Byte)
            Public Declare Auto Function ReadPhysicalMemory Lib "WinRing0.dll" (ByVal Address As UIntPtr, ByVal Buffer As Byte(), ByVal Count As UInteger, ByVal UnitSize As UInteger) As UInteger
        End Class

        ''' <summary>
        ''' Same entry points in the 64-bit DLL. A process can only load the DLL matching its
        ''' bitness, so each call chooses between the two classes through Is64.
        ''' </summary>
        Private Class Ols64
            Public Declare Auto Function InitializeOls Lib "WinRing0x64.dll" () As Boolean
            Public Declare Auto Function GetDllStatus Lib "WinRing0x64.dll" () As UInteger
            Public Declare Auto Function ReadIoPortByte Lib "WinRing0x64.dll" (ByVal Port As UShort) As Byte
            Public Declare Auto Sub WriteIoPortByte Lib "WinRing0x64.dll" (ByVal Port As UShort, ByVal Value As Byte)
            Public Declare Auto Function ReadPhysicalMemory Lib "WinRing0x64.dll" (ByVal Address As UIntPtr, ByVal Buffer As Byte(), ByVal Count As UInteger, ByVal UnitSize As UInteger) As UInteger
        End Class

        Public Event GotError As EventHandler Implements IPortIO.GotError

        ''' <summary>
        ''' Changed only by the constructor. Later read or write failures raise GotError but leave
        ''' it unchanged.
        ''' </summary>
        Private _Status As Status = Status.NO_ERROR

        Private Function Is64() As Boolean
            Return IntPtr.Size = 8
        End Function

        ''' <summary>
        ''' Loads and initializes the DLL; GetStatus tells the outcome.
        ''' </summary>
        Public Sub New()
            ' A missing DLL throws and lands in the Catch, giving DLL_NOT_FOUND. A DLL that loads
            ' but whose InitializeOls returns False gives DLL_INITIALIZE_ERROR.
            Try
                If Not If(Is64(), Ols64.InitializeOls(), Ols32.InitializeOls()) Then
                    _Status = Status.DLL_INITIALIZE_ERROR
                    RaiseEvent GotError(Me, Nothing)
                End If
            Catch ex As Exception
                _Status = Status.DLL_NOT_FOUND
                RaiseEvent GotError(Me, Nothing)
                ErrMsg(ex)
            End Try
        End Sub

        Public Function GetStatus() As Status
            Return _Status
        End Function

        Public Function GetDllStatus() As OlsDllStatus
            Try
                Return CType(If(Is64(), Ols64.GetDllStatus(), Ols32.GetDllStatus()), OlsDllStatus)
            Catch ex As Exception
                RaiseEvent GotError(Me, Nothing)
                ErrMsg(ex)
                Return OlsDllStatus.OLS_DLL_UNKNOWN_ERROR
            End Try
        End Function

        Public Function Inp(ByVal hAddress As IntPtr) As Byte Implements IPortIO.Inp
            Try
                ' The address is narrowed to Int32 and then to UShort, so only ports 0 to 65535
                ' work. A larger value throws, is logged, raises GotError and reads as 0.
                Return If(Is64(), Ols64.ReadIoPortByte(CUShort(hAddress.ToInt32)), Ols32.ReadIoPortByte(CUShort(hAddress.ToInt32)))
            Catch ex As Exception
                RaiseEvent GotError(Me, Nothing)
                ErrMsg(ex)
                ' A failed read and a real zero both return 0, and only GotError tells them apart.
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Reads four bytes of physical memory, returned as an IntPtr.
        ''' </summary>
        Public Function InpPhys(ByVal hAddress As IntPtr) As IntPtr Implements IPortIO.InpPhys
            Try
                Dim Buffer(3) As Byte
                Dim Address As New UIntPtr(CULng(hAddress.ToInt64))
                ' Requests 4 units of 1 byte each. The DLL returns how many bytes it actually
                ' read.
                Dim Read As UInteger = If(Is64(), Ols64.ReadPhysicalMemory(Address, Buffer, 4, 1), Ols32.ReadPhysicalMemory(Address, Buffer, 4, 1))
                ' BitConverter uses the machine's byte order. Bytes 78 56 34 12 on a little-endian
                ' machine become &H12345678. A short read falls through to GotError and
                ' IntPtr.Zero.
                If Read = 4 Then Return New IntPtr(BitConverter.ToUInt32(Buffer, 0))
                RaiseEvent GotError(Me, Nothing)
            Catch ex As Exception
                RaiseEvent GotError(Me, Nothing)
                ErrMsg(ex)
            End Try
            Return IntPtr.Zero
        End Function

        Public Sub Out(ByVal hAddress As IntPtr, ByVal Value As Byte) Implements IPortIO.Out
            Try
                ' Narrowed the same way as in Inp. On failure the exception is logged, GotError is
                ' raised and nothing is written.
                If Is64() Then
                    Ols64.WriteIoPortByte(CUShort(hAddress.ToInt32), Value)
                Else
                    Ols32.WriteIoPortByte(CUShort(hAddress.ToInt32), Value)
                End If
            Catch ex As Exception
                RaiseEvent GotError(Me, Nothing)
                ErrMsg(ex)
            End Try
        End Sub
    End Class
End Namespace
