Imports System.Runtime.InteropServices
Imports System
Imports System.Text
Imports System.IO


Module _ErrMsg

    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Function GetModuleFileName(<[In]> hModule As IntPtr, <Out> lpFilename As StringBuilder,
                                       <[In], MarshalAs(UnmanagedType.U4)> nSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' Always returns False, so every "If ... Then Stop" that depends on it never breaks.
    ''' </summary>
    Public Function DebugInVisualStudio() As Boolean
        Try
            Return False
        Catch ex As Exception
            If ErrMsg(ex) Then Stop
            Return False
        End Try
    End Function

    Private Sub BreakIfRunningInVisualStudio()
        If DebugInVisualStudio() Then
            Stop
        End If
    End Sub

    Private Function RunningInVisualStudio() As Boolean
        Try
            Dim sb As New StringBuilder(1024)
            GetModuleFileName(IntPtr.Zero, sb, sb.Capacity)
            Return Not (Application.ExecutablePath = sb.ToString().ToLower())
        Catch ex As Exception
            If ErrMsg(ex) Then Stop
            Return False
        End Try
    End Function

    Private ErrSaveFile As String
    Public Sub ErrMsg(sMsg As String,
                      Optional bShow As Boolean = False,
                      Optional LogFileName As String = "",
                      Optional LogOnce As Boolean = False)
        Try
            ' Static, so the list of logged messages lasts for the whole process and grows by one
            ' entry for each distinct message.
            Static lstErrors As List(Of String) = New List(Of String)
            LogFileName = Trim(LogFileName)
            ' Duplicate messages are dropped, except when the text starts with "<" and LogOnce is
            ' True. Those are written every time.
            If Not (Left(sMsg, 1) = "<" And LogOnce) Then
                If lstErrors.Contains(sMsg) Then Exit Sub
                lstErrors.Add(sMsg)
            End If

            Dim i As Integer
            Dim sFile As String = ""

            ' FreeFile returns an unused file number. It is fetched again before the second open
            ' because the first handle may have been closed by then.
            i = FreeFile()

            If Not (Directory.Exists("C:\Temp")) Then
                MkDir("C:\Temp")
            End If
            If LogFileName <> "" Then
                sFile = "C:\Temp\" & LogFileName & ".txt"
            Else
                sFile = "C:\Temp\Errors.txt"
            End If
            If String.IsNullOrEmpty(ErrSaveFile) Then ErrSaveFile = sFile

            ' When the target file changes, the previous file gets a closing date stamp before the
            ' switch. If that file is over 102400 bytes (100 KB), it is deleted first, so the
            ' stamp starts a new file.
            If ErrSaveFile <> sFile Then
                If (File.Exists(ErrSaveFile) AndAlso FileLen(ErrSaveFile) > 102400) Then
                    Kill(ErrSaveFile)
                End If
                FileOpen(i, ErrSaveFile, OpenMode.Append, OpenAccess.Write)
                Print(i, vbCrLf & vbCrLf & "Date: " & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCrLf)
                FileClose(i)
                ErrSaveFile = sFile
            End If
            i = FreeFile()
            FileOpen(i, ErrSaveFile, OpenMode.Append, OpenAccess.Write)
            Print(i, vbCrLf & vbCrLf & "Date: " & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCrLf)
            Print(i, sMsg)
            FileClose(i)

            ' Console output is wrapped in its own Try so that a console failure cannot stop the
            ' message box from showing.
            Try
                Console.WriteLine()
                Console.WriteLine(sMsg)
                Console.WriteLine()
            Catch ex As Exception
            End Try

            If bShow Then
                MsgBox(sMsg)
            End If
        Catch ex As Exception
            ' Logging failures are swallowed here rather than passed to ErrMsg, which would call
            ' this Sub again.
            If DebugInVisualStudio() Then Stop
        End Try
    End Sub
    ''' <summary>
    ''' Logs the message with its stack trace, never shows it, and returns DebugInVisualStudio's
    ''' result so callers can write "If ErrMsg(ex) Then Stop".
    ''' </summary>
    Public Function ErrMsg(ex As Exception) As Boolean
        If ex Is Nothing Then Return False
        ErrMsg(ex.Message & vbCrLf & ex.StackTrace & vbCrLf)
        Return DebugInVisualStudio()
    End Function

End Module


    ''' <summary>
    ''' Treats the address as a pointer into this process's memory, so it must already be mapped
    ''' there. Nothing is caught, and GotError is never raised.
    ''' </summary>
    Public Class DirectIO
        Implements IPortIO

        ''' <summary>
        ''' Reads a pointer-sized value, which is 4 or 8 bytes depending on the process.
        ''' </summary>
        Public Function InpPhys(hAddress As System.IntPtr) As System.IntPtr Implements IPortIO.InpPhys
            Return Marshal.ReadIntPtr(hAddress)
        End Function

        Public Function Inp(hAddress As System.IntPtr) As Byte Implements IPortIO.Inp
            Return Marshal.ReadByte(hAddress)
        End Function

        Public Event GotError As EventHandler Implements IPortIO.GotError

        Public Sub Out(hAddress As IntPtr, Value As Byte) Implements IPortIO.Out
            Marshal.WriteByte(hAddress, Value)
        End Sub
    End Class

    Public Class InpOut
        Implements IPortIO

        Private Class InpOut32
            Private Const DllFile As String = "InpOut32.dll"
            Public Declare Auto Function Inp32 Lib "InpOut32.dll" (ByVal PortAddress As UShort) As Short
            Public Declare Auto Sub Out32 Lib "InpOut32.dll" (ByVal PortAddress As UShort, ByVal Data As Short)
            Public Declare Auto Function IsInpOutDriverOpen Lib "InpOut32.dll" () As UInteger
            Public Declare Auto Function IsXP64Bit Lib "InpOut32.dll" () As UInteger

            Public Declare Auto Function DlPortReadPortUchar Lib "InpOut32.dll" (ByVal PortAddress As UShort) As Byte
            Public Declare Auto Sub DlPortWritePortUchar Lib "InpOut32.dll" (ByVal PortAddress As UShort, ByVal Data As Byte)

            Public Declare Auto Function DlPortReadPortUshort Lib "InpOut32.dll" (ByVal PortAddress As Ushort) As UShort
            Public Declare Auto Sub DlPortWritePortUshort Lib "InpOut32.dll" (ByVal PortAddress As Ushort, ByVal Data As UInt16)

            Public Declare Auto Function DlPortReadPortUlong Lib "InpOut32.dll" (ByVal PortAddress As UInteger) As UInteger
            Public Declare Auto Sub DlPortWritePortUlong Lib "InpOut32.dll" (ByVal PortAddress As UInteger, ByVal Data As UInteger)

            Public Declare Auto Function GetPhysLong Lib "InpOut32.dll" (ByVal pbPhysAddr As System.IntPtr, ByRef pdwPhysVal As UInteger) As Boolean
            Public Declare Auto Function SetPhysLong Lib "InpOut32.dll" (ByVal pbPhysAddr As System.IntPtr, ByVal pdwPhysVal As UInteger) As Boolean
        End Class

        Private Class InpOut64
            Private Const DllFile As String = "InpOutx64.dll"
            Public Declare Auto Function Inp32 Lib "InpOutx64.dll" (ByVal PortAddress As UShort) As Short
            Public Declare Auto Sub Out32 Lib "InpOutx64.dll" (ByVal PortAddress As UShort, ByVal Data As Short)
            Public Declare Auto Function IsInpOutDriverOpen Lib "InpOutx64.dll" () As UInteger
            Public Declare Auto Function IsXP64Bit Lib "InpOutx64.dll" () As UInteger

            Public Declare Auto Function DlPortReadPortUchar Lib "InpOutx64.dll" (ByVal PortAddress As UShort) As Byte
            Public Declare Auto Sub DlPortWritePortUchar Lib "InpOutx64.dll" (ByVal PortAddress As UShort, ByVal Data As Byte)

            Public Declare Auto Function DlPortReadPortUshort Lib "InpOutx64.dll" (ByVal PortAddress As Ushort) As UShort
            Public Declare Auto Sub DlPortWritePortUshort Lib "InpOutx64.dll" (ByVal PortAddress As Ushort, ByVal Data As UInt16)

            Public Declare Auto Function DlPortReadPortUlong Lib "InpOutx64.dll" (ByVal PortAddress As UInteger) As UInteger
            Public Declare Auto Sub DlPortWritePortUlong Lib "InpOutx64.dll" (ByVal PortAddress As UInteger, ByVal Data As UInteger)

            Public Declare Auto Function GetPhysLong Lib "InpOutx64.dll" (ByVal pbPhysAddr As System.IntPtr, ByRef pdwPhysVal As UInteger) As Boolean
            Public Declare Auto Function SetPhysLong Lib "InpOutx64.dll" (ByVal pbPhysAddr As System.IntPtr, ByVal pdwPhysVal As UInteger) As Boolean

        End Class

        Public Event GotError As EventHandler Implements IPortIO.GotError

        ''' <summary>
        ''' An 8-byte IntPtr means a 64-bit process, which can only load InpOutx64.dll. A 32-bit
        ''' process needs InpOut32.dll.
        ''' </summary>
        Private Function Is64() As Boolean
            Return IntPtr.Size = 8
        End Function

        Public Function Inp(hAddress As IntPtr) As Byte Implements IPortIO.Inp
            Try
                If Is64() Then
                    ' CUShort throws for addresses above 65535, and CByte throws for results
                    ' outside 0 to 255. Either exception is logged, and 0 is returned.
                    Return CByte(InpOut64.Inp32(CUShort(hAddress.ToInt32)))
                End If
                Return CByte(InpOut32.Inp32(CUShort(hAddress.ToInt32)))
            Catch ex As Exception
                ErrMsg(ex)
                Return 0
            End Try
        End Function

        Public Function InpPhys(hAddress As IntPtr) As IntPtr Implements IPortIO.InpPhys
            Try
                Dim d As UInteger
                Dim bRead As Boolean
                If Is64() Then
                    bRead = InpOut64.GetPhysLong(hAddress, d)
                Else
                    bRead = InpOut32.GetPhysLong(hAddress, d)
                End If
                ' A failed read raises GotError and returns 0.
                If Not bRead Then RaiseEvent GotError(Me, Nothing)
                Return New IntPtr(d)
            Catch ex As Exception
                ErrMsg(ex)
            End Try
            Return IntPtr.Zero
        End Function

        Public Sub Out(hAddress As IntPtr, Value As Byte) Implements IPortIO.Out
            Try
                If Is64() Then
                    ' The byte is widened to Short for Out32. An address that does not fit CUShort
                    ' is logged, and nothing is written.
                    InpOut64.Out32(CUShort(hAddress.ToInt32), Value)
                Else
                    InpOut32.Out32(CUShort(hAddress.ToInt32), Value)
                End If
            Catch ex As Exception
                ErrMsg(ex)
            End Try
        End Sub
    End Class
