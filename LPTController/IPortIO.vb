''' <summary>
''' A driver for port input and output: VirtualPort, WinIO, InpOut, DirectIO, WinRing0 and PortIO.
''' </summary>
Public Interface IPortIO
    Event GotError As EventHandler
    Function Inp(ByVal hAddress As IntPtr) As Byte
    Function InpPhys(ByVal hAddress As IntPtr) As IntPtr
    Sub Out(ByVal hAddress As IntPtr, ByVal Value As Byte)
End Interface
