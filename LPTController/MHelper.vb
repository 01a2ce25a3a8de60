Module MHelper
    ' True on Windows 9x/ME.
    Public Function IsWin9x() As Boolean
        Return Environment.OSVersion.Platform = PlatformID.Win32Windows
    End Function
End Module
