' Stand-in for the EPC unit, the controller board: a device that can't be had here. One register
' file serves several clients at once on 127.0.0.1: LAN frames on port 5025 and, on port 5026, the
' USB serial stream that the D2XX stand-in carries. Its power-on registers let every control of the
' main form work, and the writes that name an action do it.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Public Module Unit
    Public Const Description As String = "EPC stand-in"
    Public ReadOnly Registers(4095) As Integer
    ''' <summary>
    ''' The 1024 histogram bins, 48-bit counts of feedback samples taken while recording.
    ''' </summary>
    Public ReadOnly Bins(1023) As Long
    Public Recording As Boolean
    Private ReadOnly Factory(4095) As Integer
    Private ReadOnly Saved(4095) As Integer
    Private ReadOnly ControlRegisters() As Integer = {1, 4, 8, 32, 33, 34, 35, 36, 37}

    ' Address and value. Capabilities &H16B: phase controls (3), optical switch (8), three
    ' detection modes (&H60), LAN settings (&H100). Harmonics present: &H70 below 8.
    Private ReadOnly PowerOnValues(,) As Integer = {
        {1, 2}, {4, 0}, {8, 0}, {16, &H1061}, {21, 0}, {22, 1234}, {23, 42}, {24, &H16B},
        {32, 5}, {33, 3}, {34, 100}, {35, 30}, {36, 30}, {37, 100},
        {48, 2048}, {49, 1024}, {64, 16384}, {65, 12000},
        {&H70, 0}, {&H72, 21845}, {&H73, 21845}, {&H74, 21845}, {&H7C, 7000}, {&H7D, 11000}, {&H7E, 14700},
        {331, 127}, {332, 0}, {333, 0}, {334, 1}, {335, 127}, {336, 0}, {337, 0}, {338, 1}, {339, 8},
        {340, &H56}, {341, &H34}, {342, &H12}, {343, 0}, {344, 0}, {345, 2}}

    Sub Main()
        Start()
        Console.WriteLine("EPC unit stand-in: LAN on 127.0.0.1:5025, USB stream on 127.0.0.1:5026")
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Start()
        For i = 0 To PowerOnValues.GetLength(0) - 1
            Factory(PowerOnValues(i, 0)) = PowerOnValues(i, 1)
        Next
        ' The module name, two characters a register, high byte first.
        Dim Name As String = Description.PadRight(32)
        For i = 0 To 15
            Factory(96 + i) = Asc(Name(2 * i)) * 256 + Asc(Name(2 * i + 1))
        Next
        Factory.CopyTo(Saved, 0)
        PowerOn()
        Serve(5025, AddressOf ServeLan)
        Serve(5026, AddressOf ServeUsb)
        Background(AddressOf Sample)
    End Sub

    ''' <summary>
    ''' At power-on and reset the unit takes the control settings saved on the board.
    ''' </summary>
    Private Sub PowerOn()
        Factory.CopyTo(Registers, 0)
        For Each R In ControlRegisters
            Registers(R) = Saved(R)
        Next
    End Sub

    Public Function Read(ByVal Address As Integer) As Integer
        SyncLock Registers
            If Address = 305 Then
                ' Register 263 selects the bin (low 10 bits) and the word (&H0000, &H4000, &H8000).
                Dim Selected As Integer = Registers(263)
                Return (Bins(Selected And &H3FF) >> (16 * (Selected >> 14))) And &HFFFF
            End If
            Return Registers(Address) And &HFFFF
        End SyncLock
    End Function

    Public Sub Write(ByVal Address As Integer, ByVal Value As Integer)
        SyncLock Registers
            Registers(Address) = Value
            Select Case Address
                Case 2 ' Swap channels: the photocurrents change places.
                    Dim First As Integer = Registers(48)
                    Registers(48) = Registers(49)
                    Registers(49) = First
                Case 3 ' Module reset.
                    If Value = 1 Then PowerOn()
                Case 80 ' Board memory: 4 restore defaults, 1 save, 2 load.
                    For Each R In ControlRegisters
                        If Value = 4 Then Registers(R) = Factory(R)
                        If Value = 1 Then Saved(R) = Registers(R)
                        If Value = 2 Then Registers(R) = Saved(R)
                    Next
                Case 272 ' Histogram start.
                    If Value = 1 Then Array.Clear(Bins, 0, Bins.Length) : Recording = True
                Case 273 ' Histogram stop.
                    If Value = 1 Then Recording = False
            End Select
        End SyncLock
    End Sub

    ''' <summary>
    ''' About once a millisecond, while recording, the feedback less the offset (register 274) is
    ''' counted into its bin, 32 feedback steps a bin.
    ''' </summary>
    Private Sub Sample()
        Do
            Thread.Sleep(1)
            SyncLock Registers
                If Recording Then Bins(Math.Min(1023, Math.Max(0, (Registers(64) - Registers(274)) \ 32))) += 1
            End SyncLock
        Loop
    End Sub

    ''' <summary>
    ''' Frames: 87, address (2 bytes), data (2 bytes) writes; 77, n, then n addresses (2 bytes
    ''' each) reads, answered in one send by 77, n and the n values, high byte first.
    ''' </summary>
    Private Sub ServeLan(ByVal Connection As TcpClient)
        Dim Link As NetworkStream = Connection.GetStream()
        Do
            Dim Frame() As Byte = Take(Link, 2)
            ' Like a device's own network stack, the unit acknowledges each frame at once
            ' (TCP_QUICKACK): the form's read frame that follows a write frame waits for that.
            setsockopt(Connection.Client.Handle, 6, 12, 1, 4)
            If Frame(0) = 87 Then
                Dim Rest() As Byte = Take(Link, 3)
                Write(Frame(1) * 256 + Rest(0), Rest(1) * 256 + Rest(2))
            ElseIf Frame(0) = 77 Then
                Dim Addresses() As Byte = Take(Link, 2 * Frame(1))
                Dim Reply(1 + 2 * Frame(1)) As Byte
                Reply(0) = 77
                Reply(1) = Frame(1)
                For i = 0 To Frame(1) - 1
                    Dim Value As Integer = Read(Addresses(2 * i) * 256 + Addresses(2 * i + 1))
                    Reply(2 + 2 * i) = Value >> 8
                    Reply(3 + 2 * i) = Value And &HFF
                Next
                Link.Write(Reply, 0, Reply.Length)
            Else
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Commands of 8 characters and a CR: W, 3 hex address, 4 hex data; R, 3 hex address, 0000,
    ''' answered by 4 hex and a CR; Y, slot 000 to 003, 4 hex: address register, first and last
    ''' address, data register. Y003 sends the words, two bytes each, low byte first.
    ''' </summary>
    Private Sub ServeUsb(ByVal Connection As TcpClient)
        Dim Link As NetworkStream = Connection.GetStream()
        Send(Link, Text.Encoding.ASCII.GetBytes(Description & vbCr))
        Dim Burst(3) As Integer
        Do
            Dim Line As String = ""
            Dim C As Byte = Take(Link, 1)(0)
            Do Until C = 13
                Line &= Chr(C)
                C = Take(Link, 1)(0)
            Loop
            Dim Address As Integer = Convert.ToInt32(Line.Substring(1, 3), 16)
            Dim Value As Integer = Convert.ToInt32(Line.Substring(4, 4), 16)
            Select Case Line(0)
                Case "W"c
                    Write(Address, Value)
                Case "R"c
                    Send(Link, Text.Encoding.ASCII.GetBytes(Read(Address).ToString("X4") & vbCr))
                Case "Y"c
                    Burst(Address) = Value
                    If Address = 3 Then
                        Dim Words As New List(Of Byte)
                        For K = Burst(1) To Burst(2)
                            Write(Burst(0), K)
                            Words.AddRange(BitConverter.GetBytes(CUShort(Read(Burst(3)))))
                        Next
                        Send(Link, Words.ToArray())
                    End If
            End Select
        Loop
    End Sub

    Private Sub Send(ByVal Link As NetworkStream, ByVal Bytes() As Byte)
        Link.Write(Bytes, 0, Bytes.Length)
    End Sub

    Private Function Take(ByVal Link As NetworkStream, ByVal Count As Integer) As Byte()
        Dim Bytes(Count - 1) As Byte
        Dim Got As Integer = 0
        Do While Got < Count
            Dim Arrived As Integer = Link.Read(Bytes, Got, Count - Got)
            If Arrived = 0 Then Throw New IO.IOException("The client went away.")
            Got += Arrived
        Loop
        Return Bytes
    End Function

    Private Sub Serve(ByVal Port As Integer, ByVal Client As Action(Of TcpClient))
        Dim Listener As New TcpListener(IPAddress.Loopback, Port)
        Listener.Start()
        Background(Sub()
                       Do
                           Dim Connection As TcpClient = Listener.AcceptTcpClient()
                           Connection.NoDelay = True
                           Background(Sub()
                                          Try
                                              Client(Connection)
                                          Catch ex As Exception
                                          End Try
                                          Connection.Close()
                                      End Sub)
                       Loop
                   End Sub)
    End Sub

    Private Declare Function setsockopt Lib "libc" (ByVal Socket As IntPtr, ByVal Level As Integer, ByVal Name As Integer, ByRef Value As Integer, ByVal Length As Integer) As Integer

    Private Sub Background(ByVal Work As ThreadStart)
        Dim Worker As New Thread(Work) With {.IsBackground = True}
        Worker.Start()
    End Sub
End Module
