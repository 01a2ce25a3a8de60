''' <summary>
''' Simulates port I/O in memory: a dictionary keyed by the address's 64-bit value keeps the last
''' byte written, and reads return it, or 0 for an address never written. InpPhys always returns
''' zero, so an address scan finds no ports, and GotError is never raised here.
''' </summary>
Public Class VirtualPort
    Implements IPortIO

    Public Event GotError As EventHandler Implements IPortIO.GotError

    Dim _Data As New Dictionary(Of Long, Byte)

    Public Function Inp(ByVal hAddress As System.IntPtr) As Byte Implements IPortIO.Inp
        Try
            If _Data.ContainsKey(hAddress.ToInt64) Then
                Return _Data(hAddress.ToInt64)
            End If
            Return 0
        Catch ex As Exception
            _ErrMsg.ErrMsg(ex)
            Return 0
        End Try
    End Function

    Public Function InpPhys(ByVal hAddress As System.IntPtr) As System.IntPtr Implements IPortIO.InpPhys
        Return IntPtr.Zero
    End Function

    Public Sub Out(ByVal hAddress As System.IntPtr, ByVal Value As Byte) Implements IPortIO.Out
        Try
            If _Data.ContainsKey(hAddress.ToInt64) Then
                _Data(hAddress.ToInt64) = Value
            Else
                _Data.Add(hAddress.ToInt64, Value)
            End If
        Catch ex As Exception
            _ErrMsg.ErrMsg(ex)
        End Try
    End Sub
End Class
