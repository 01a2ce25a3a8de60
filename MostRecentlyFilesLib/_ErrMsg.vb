' Logs error messages to text files under C:\Temp, echoes them to the console and can show a
' message box. Each distinct message is written once per session unless the caller asks otherwise.
' The ErrMsg(ex) overload formats an exception's message and stack trace, logs them, and returns
' DebugInVisualStudio's answer. The calling classes use that answer to decide whether to Stop.
Option Compare Text
Option Strict On : Option Explicit On
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.IO
Imports System.Diagnostics
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

Friend Module _ErrMsg

    Dim sLastFileName As String
    Private Declare Auto Function GetModuleFileName Lib "kernel32.dll" (ByVal hModule As IntPtr, ByVal lpFilename As StringBuilder, ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Returns False in every path, so ErrMsg(ex) returns False and the callers' Stop and Break
    ''' branches don't run.
    ''' </summary>
    Public Function DebugInVisualStudio() As Boolean
        Try
            Return False

        Catch ex As Exception
            If ErrMsg(ex) Then System.Diagnostics.Debugger.Break()
            Return False
        End Try 'TryEnd

    End Function 'DebugInVisualStudio

    Private Sub BreakIfRunningInVisualStudio()
        If DebugInVisualStudio() Then System.Diagnostics.Debugger.Break()
    End Sub

    Private Function RunningInVisualStudio() As Boolean
        Try
Dim RunningPath As String

      Dim fileNameBuilder = New StringBuilder(1024)
      ' With a zero module handle, GetModuleFileName writes the current process's executable path
      ' into the buffer.
      GetModuleFileName(IntPtr.Zero,
                        fileNameBuilder,
                        fileNameBuilder.Capacity)
      RunningPath = Application.ExecutablePath

      ' Under Option Compare Text this comparison ignores case, so the ToLower makes no difference
      ' to it.
      Return Not RunningPath = fileNameBuilder.ToString.ToLower


        Catch ex As Exception
            If ErrMsg(ex) Then System.Diagnostics.Debugger.Break()
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Messages already logged in this process, used to skip repeats.
    ''' </summary>
    Private lstErrors As New List(Of String)
    Public Sub ErrMsg(ByVal sMsg As String, Optional ByVal bShow As Boolean = False, Optional ByVal LogFileName As String = "", Optional ByVal LogOnce As Boolean = False)

        Try
            LogFileName = Trim(LogFileName)
            ' Messages are deduplicated unless they begin with "<" and LogOnce is True; those are
            ' logged every time.
            If Left(sMsg, 1) <> "<" OrElse LogOnce = False Then
                If lstErrors.Contains(sMsg) Then Return
                lstErrors.Add(sMsg)
            End If


            Dim iError As Integer
            Dim sFileName As String = ""
            iError = FreeFile()
            If Not Directory.Exists("C:\Temp") Then MkDir("C:\Temp")
            If LogFileName <> "" Then
                sFileName = "C:\Temp\" & LogFileName & ".txt"
            Else
                sFileName = "C:\Temp\Errors.txt"
            End If


            ' When the target log changes, the previous file is deleted if it has grown past
            ' 102400 bytes. A date line is then written to it, which recreates it if it was
            ' deleted, before the switch.
            If String.IsNullOrEmpty(sLastFileName) Then sLastFileName = sFileName
            If sLastFileName <> sFileName Then
                If System.IO.File.Exists(sLastFileName) Then
                    If FileLen(sLastFileName) > 102400 Then
                        Kill(sLastFileName)
                    End If
                End If

                FileOpen(iError, sLastFileName, OpenMode.Append, OpenAccess.Write)
                Print(iError, vbCrLf & vbCrLf & "Date: " & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCrLf)
                FileClose(iError)
                sLastFileName = sFileName

            End If
            ' A fresh file number is needed because the previous one was closed.
            iError = FreeFile()
            FileOpen(iError, sLastFileName, OpenMode.Append, OpenAccess.Write)
            Print(iError, vbCrLf & vbCrLf & "Date: " & Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCrLf)
            Print(iError, sMsg)
            FileClose(iError)

            ' This has its own Try so that a console failure does not skip the message box.
            Try
                Console.WriteLine()
                Console.WriteLine(sMsg)
                Console.WriteLine()
            Catch
            End Try

            If bShow Then MsgBox(sMsg)

        Catch Exc As Exception
            If DebugInVisualStudio() Then System.Diagnostics.Debugger.Break()

        End Try 'TryEnd

    End Sub

    Public Function ErrMsg(ByVal ex As Exception) As Boolean
        ' Nothing is not logged, and False is returned.
        If ex Is Nothing Then Return False

        ErrMsg(ex.Message & vbCrLf & ex.StackTrace & vbCrLf)
        Return DebugInVisualStudio()
    End Function
End Module
