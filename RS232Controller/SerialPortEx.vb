' Wraps SerialPort as a designer-friendly component that sends text and reports both received data
' and echoes of sent text through one DataReaded event. Incoming bytes flow from OnDataReceived,
' either from the DataReceived event or a polling timer under Mono, into OnDataReaded, which
' formats them as text or hex and raises the event. Send opens the port on demand, appends the
' chosen line ending and echoes through the same path. Most base properties are shadowed only to
' route exceptions to _ErrMsg.ErrMsg and to give the designer defaults that match what the
' constructor sets.
Imports System.IO.Ports
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Public Enum DataBits
    _5 = 5
    _6 = 6
    _7 = 7
    _8 = 8
End Enum

Public Enum BaudRate
    _110 = 110
    _300 = 300
    _600 = 600
    _1200 = 1200
    _2400 = 2400
    _4800 = 4800
    _9600 = 9600
    _14400 = 14400
    _19200 = 19200
    _38400 = 38400
    _57600 = 57600
    _115200 = 115200
End Enum

Public Enum AppendToSend
    None
    Cr
    Lf
    CrLf
End Enum

Public Class SerialPortEx
    Inherits SerialPort


#Region "DataReaded"
    ''' <summary>
    ''' Reads exactly the bytes waiting at entry into a buffer of that size, so a zero count gives
    ''' an empty buffer and the early exit below. The Mono timer calls this with Nothing for e,
    ''' which is safe because e is never read.
    ''' </summary>
    Public Sub OnDataReceived(ByVal sender As Object, ByVal e As SerialDataReceivedEventArgs) Handles MyBase.DataReceived
        Try
            Dim buffer() As Byte = New Byte(BytesToRead - 1) {}
            Dim bytesRead As Integer = Read(buffer, 0, buffer.Length)

            If bytesRead = 0 Then Exit Sub

            Dim data As String

            ' ASCII; in hex mode Latin-1, which keeps each byte's value, e.g. &H80 stays "80"
            data = If(HexOutput, System.Text.Encoding.GetEncoding(28591), Encoding).GetString(buffer, 0, bytesRead)

            ' Passes False so received text gets no ">>" prefix.
            OnDataReaded(data, False)
        Catch ex As Exception
            If _ErrMsg.ErrMsg(ex) Then Stop
        End Try
    End Sub
    ''' <summary>
    ''' The formatted text travels in the LinkText of a LinkClickedEventArgs, so subscribers read it
    ''' from there.
    ''' </summary>
    Public Event DataReaded As EventHandler(Of LinkClickedEventArgs)
    ''' <summary>
    ''' Builds the display string for both received data and echoes. In hex mode each character's
    ''' code is written as at least two hex digits and a space, so received bytes 41 0D become "41
    ''' 0D ", and an echoed "A" becomes "&gt;&gt;41 ". In text mode an echo of "a" CrLf "b" becomes
    ''' "&gt;&gt;a" CrLf "&gt;&gt;b", marking every echoed line.
    ''' </summary>
    Public Sub OnDataReaded(ByVal sData As String, ByVal Echo As Boolean)
        Try
            Dim s As String = If(Echo, ">>", "")

            If HexOutput = True Then
                Dim i As Integer
                Dim c As Char
                For i = 0 To sData.Length - 1
                    c = sData(i)
                    s &= String.Format("{0:X2} ", Convert.ToInt32(c))
                Next
            Else
                If Echo Then
                    s &= sData.Replace(vbCrLf, vbCrLf & ">>")
                Else
                    s &= sData
                End If
            End If

            RaiseEvent DataReaded(Me, New LinkClickedEventArgs(s))
        Catch ex As Exception
            If _ErrMsg.ErrMsg(ex) Then Stop
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' DefaultValue matches the 500 set in _New, so the designer treats 500 as unchanged.
    ''' </summary>
    <DefaultValue(500)> _
    Public Shadows Property ReadTimeout() As Integer
        Get
            Try
                Return MyBase.ReadTimeout
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
                ' Nothing converts to 0 for Integer.
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                MyBase.ReadTimeout = value
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
            End Try
        End Set
    End Property
    <DefaultValue(500)> _
    Public Shadows Property WriteTimeout() As Integer
        Get
            Try
                Return MyBase.WriteTimeout
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                MyBase.WriteTimeout = value
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Null or empty text sends nothing and raises no echo.
    ''' </summary>
    Public Sub Send(ByVal sData As String)
        Try
            If String.IsNullOrEmpty(sData) Then Exit Sub

            ' If Open fails, the message is shown and the method carries on: the echo is still
            ' raised, but the IsOpen check below skips the write.
            If IsOpen = False Then
                Try
                    Open()
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If

            Dim s As String
            s = ""
            ' The enum is fully qualified because inside this class the bare name AppendToSend
            ' refers to the property.
            Select Case AppendToSend
                Case RS232Controller.AppendToSend.Cr
                    s = vbCr
                Case RS232Controller.AppendToSend.Lf
                    s = vbLf
                Case RS232Controller.AppendToSend.CrLf
                    s = vbCrLf
            End Select

            ' The echo is raised before writing, so it appears even if Write then throws.
            If SendEcho Then OnDataReaded(sData, True)

            ' Write encodes the text with the current Encoding, ASCII unless changed.
            If IsOpen Then Write(sData & s)
        Catch ex As Exception
            If _ErrMsg.ErrMsg(ex) Then Stop
        End Try
    End Sub
    ''' <summary>
    ''' Snapshot taken once at construction, so ports added later are not listed.
    ''' </summary>
    Private _PortNames As ReadOnlyCollection(Of String)
    Private _MonoReceiver As System.Windows.Forms.Timer
    Public ReadOnly Property PortNames As ReadOnlyCollection(Of String)
        Get
            Return _PortNames
        End Get
    End Property
    Public Sub New(ByVal Container As IContainer)
        MyBase.New(Container)
        _New()
    End Sub
    ''' <summary>
    ''' Shared by both constructors, so either one yields the same encoding, timeouts, port list and
    ''' Mono polling.
    ''' </summary>
    Private Sub _New()
        Try
            Me.Encoding = System.Text.Encoding.ASCII
            MyBase.ReadTimeout = 500
            MyBase.WriteTimeout = 500

            Dim l As New List(Of String)
            ' "-" always comes first, ahead of the real port names.
            l.Add("-")
            l.AddRange(SerialPort.GetPortNames)
            _PortNames = New ReadOnlyCollection(Of String)(l)

            ' Mono never raises DataReceived: this timer, made on the window's thread, reads
            ' waiting bytes there instead.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                ' Polls every 50 ms and reads only while the port is open and holds data, so Tick
                ' handlers run on the UI thread rather than a serial worker thread.
                _MonoReceiver = New System.Windows.Forms.Timer With {.Interval = 50, .Enabled = True}
                AddHandler _MonoReceiver.Tick, Sub() If IsOpen AndAlso BytesToRead > 0 Then OnDataReceived(Me, Nothing)
            End If
        Catch ex As Exception
            If _ErrMsg.ErrMsg(ex) Then Stop
        End Try
    End Sub
    Public Sub New()
        MyBase.New()
        _New()
    End Sub

    ''' <summary>
    ''' Hidden from the property grid.
    ''' </summary>
    <Browsable(False)> _
    Public Shadows Property PortName() As String
        Get
            Try
                Return MyBase.PortName
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
        Set(ByVal value As String)
            Try
                MyBase.PortName = value
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Typed as the DataBits enum so the designer offers only 5 to 8.
    ''' </summary>
    <DefaultValue(GetType(DataBits), "_8")> _
    Public Shadows Property DataBits() As DataBits
        Get
            Try
                Return MyBase.DataBits
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
        Set(ByVal value As DataBits)
            Try
                MyBase.DataBits = value
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Typed as the BaudRate enum so the designer offers only the listed rates; 9600 matches
    ''' SerialPort's own default.
    ''' </summary>
    <DefaultValue(GetType(BaudRate), "_9600")> _
    Public Shadows Property BaudRate() As BaudRate
        Get
            Try
                Return MyBase.BaudRate
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
        Set(ByVal value As BaudRate)
            Try
                MyBase.BaudRate = value
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Chooses the terminator Send appends: none, CR, LF or CR LF.
    ''' </summary>
    <DefaultValue(GetType(AppendToSend), "Cr")> _
    Public Property AppendToSend As AppendToSend = AppendToSend.Cr
    ''' <summary>
    ''' When True, both received data and echoes are shown as hex byte values, and receiving decodes
    ''' with Latin-1 instead of Encoding.
    ''' </summary>
    <DefaultValue(False)> _
    Public Property HexOutput As Boolean
    <DefaultValue(True)> _
    Public Property SendEcho As Boolean = True

    ''' <summary>
    ''' Made visible in the property grid.
    ''' </summary>
    <Browsable(True)> _
    Public Shadows Property Encoding() As System.Text.Encoding
        Get
            Try
                Return MyBase.Encoding
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
        Set(ByVal value As System.Text.Encoding)
            Try
                MyBase.Encoding = value
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Like the other shadowed properties, this forwards to the base and reports any exception to
    ''' _ErrMsg.ErrMsg, stopping when it returns True.
    ''' </summary>
    Public Shadows Property DiscardNull() As Boolean
        Get
            Try
                Return MyBase.DiscardNull
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Boolean)
            Try
                MyBase.DiscardNull = value
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
            End Try
        End Set
    End Property
    Public Shadows Property ParityReplace() As Byte
        Get
            Try
                Return MyBase.ParityReplace
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Byte)
            Try
                MyBase.ParityReplace = value
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
            End Try
        End Set
    End Property
    ''' <summary>
    ''' Forwards to the base threshold, which controls when the base raises DataReceived; the Mono
    ''' timer ignores it and reads whenever any byte is waiting.
    ''' </summary>
    Public Shadows Property ReceivedBytesThreshold() As Integer
        Get
            Try
                Return MyBase.ReceivedBytesThreshold
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
                Return Nothing
            End Try
        End Get
        Set(ByVal value As Integer)
            Try
                MyBase.ReceivedBytesThreshold = value
            Catch ex As Exception
                If _ErrMsg.ErrMsg(ex) Then Stop
            End Try
        End Set
    End Property
End Class
