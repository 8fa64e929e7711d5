''' <summary>
''' Talks to the device over TCP port 5025 using single command bytes followed by 16-bit addresses
''' and values, high byte first. Connect builds a fresh socket, sends an identification request
''' through ReadRegister_RAW, and accepts the device only if the ASCII reply starts with one of two
''' prefixes. Every register call reuses the socket the caller keeps in DeviceParams.lanDev. The
''' burst, block and HS reads arm a transfer by writing control registers 0x268 to 0x26B, then poll
''' Available until enough bytes have arrived, retrying in rounds. ReadRegisterHS splits large reads
''' into chunks handled by ReadRegisterHSLAN_requestpackets.
''' </summary>
Public Class COM_LAN
  ''' <summary>
  ''' An existing socket is shut down and closed first, with any exception text appended to ResStr,
  ''' so a reconnect never reuses the old socket. The result is 1 only for an identified device;
  ''' every failure path returns 0 through the function's default value.
  ''' </summary>
  Public Function Connect(ByRef LocalSocket As Net.Sockets.Socket, IP As String, ByRef ResStr As String) As Integer
    Dim Res As Integer

    Connect = 0
    If LocalSocket IsNot Nothing Then
      Try
        LocalSocket.Shutdown(Net.Sockets.SocketShutdown.Both)
      Catch ex As Exception
        ResStr += ex.ToString
      End Try
      Try
        LocalSocket.Close()
      Catch ex As Exception
        ResStr += ex.ToString
      End Try
    End If

    ' The 4 s send and receive timeouts bound every later blocking call on this socket. A
    ' timed-out Receive inside ReadRegister_RAW is swallowed there and counts as 0 bytes.
    LocalSocket = New Net.Sockets.Socket(Net.Sockets.AddressFamily.InterNetwork, Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
    LocalSocket.ReceiveTimeout = 4000
    LocalSocket.SendTimeout = 4000
    LocalSocket.NoDelay = True
    LocalSocket.ReceiveBufferSize = 2 ^ 15

    Dim LanDev As New Net.IPEndPoint(Net.IPAddress.Parse(IP), 5025)

    ' BeginConnect only bounds the wait to 2 s. On timeout the new socket stays in LocalSocket, so
    ' the next Connect or Disconnect closes it.
    If Not LocalSocket.BeginConnect(LanDev, Nothing, Nothing).AsyncWaitHandle.WaitOne(2000, False) Then
      ResStr = ResStr & "Handle not received."
      MsgBox("Timeout connecting to " & IP)
      Return Connect
    End If

    Dim sendBuffer(33) As Byte
    ' recBuffer is 32 bytes, so Receive stores at most 32, and anything shorter is rejected below.
    Dim recBuffer(31) As Byte
    sendBuffer = New Byte() {&H4D, &H10, 0, &H60, 0, &H61, 0, &H62, 0, &H63, 0, &H64, 0, &H65, 0, &H66, 0, &H67, 0, &H68, 0, &H69, 0, &H6A, 0, &H6B, 0, &H6C, 0, &H6D, 0, &H6E, 0, &H6F}
    Dim bytesRec1 As Integer

    bytesRec1 = ReadRegister_RAW(LocalSocket, sendBuffer, recBuffer)

    If (bytesRec1 < 32) Then
      Res = 0
      Dim strmsg As String = "Cannot read from Device: " & bytesRec1
      MsgBox(strmsg)
      Return Connect
    End If
    If (bytesRec1 <> 32) Then
      MsgBox("bytesRec1 (32) = " & bytesRec1)
    End If

    ' Spaces are removed from the decoded reply before the prefix test, so padding inside the ID
    ' does not affect the match.
    Dim enc = New System.Text.ASCIIEncoding
    Dim DevID As String = enc.GetString(recBuffer)
    DevID = DevID.Replace(" ", "")

    If DevID.StartsWith("EPC") Or (DevID.StartsWith("EPX")) Then
      Res = 1
    Else
      Res = 0
      Dim strmsg As String = "Device is not an EPC/EPX: " & DevID
      MsgBox(strmsg)
      Return Connect
    End If
    Return Res
  End Function

  ''' <summary>
  ''' Returns 1 if Shutdown or Close succeeds and 0 only if both throw; ResStr is reset and then
  ''' collects each exception text. A socket that is Nothing makes both calls throw, giving 0.
  ''' </summary>
  Public Function Disconnect(ByRef LanDev As System.Net.Sockets.Socket, ByRef ResStr As String) As Integer
    Disconnect = 0
    ResStr = ""
    Try
      LanDev.Shutdown(Net.Sockets.SocketShutdown.Both)
      Disconnect = 1
    Catch ex As Exception
      ResStr += ex.ToString & vbCr
    End Try
    Try
      LanDev.Close()
      Disconnect = 1
    Catch ex As Exception
      ResStr += ex.ToString & vbCr
    End Try
  End Function

  ''' <summary>
  ''' Example: address 0x0269 with value 0x1234 sends 57 02 69 12 34. No reply is read, so 1 only
  ''' means Send returned.
  ''' </summary>
  Public Function WriteRegister(ByRef Dev As System.Net.Sockets.Socket, ByVal RegAddr As UInt16, ByVal RegData As UInt16) As Integer
    Dim sendBuffer(4) As Byte
    sendBuffer(0) = &H57S
    sendBuffer(1) = RegAddr >> 8
    sendBuffer(2) = RegAddr Mod 256
    sendBuffer(3) = RegData >> 8
    sendBuffer(4) = RegData Mod 256
    Dev.Send(sendBuffer)
    WriteRegister = 1
  End Function

  ''' <summary>
  ''' Expects exactly two reply bytes, high byte first; a reply of 0x12 0x34 gives 0x1234, which is
  ''' 4660. The raw byte count is returned for callers to compare with 2.
  ''' </summary>
  Public Function ReadRegister(ByRef Dev As System.Net.Sockets.Socket, ByVal RegAddr As UInt16, ByRef RegData As UInt16) As Integer
    Dim bytesRec As Integer
    Dim readdata(1023) As Byte
    Dim sendBuffer(2) As Byte
    sendBuffer(0) = &H52S
    sendBuffer(1) = RegAddr >> 8
    sendBuffer(2) = RegAddr Mod 256

    bytesRec = ReadRegister_RAW(Dev, sendBuffer, readdata)
    If bytesRec < 2 Then
      RegData = 0
    Else
      If bytesRec > 2 Then
        MsgBox("bytesRec3(2) = " & bytesRec)
      End If
      RegData = readdata(0) * 256 + readdata(1)
    End If

    ReadRegister = bytesRec
  End Function

  'read register form a list of analog and state registers
  Public Function ReadRegister(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal RegAddr() As UInt16, ByRef RegData() As UInt16) As Integer
    Dim bytesRec As Integer
    Dim readdata(1023) As Byte

    Dim NrRegs As Integer = RegAddr.Length
    Dim sendBuffer(2 * NrRegs + 1) As Byte

    sendBuffer(0) = &H4DS
    sendBuffer(1) = NrRegs

    For i = 1 To NrRegs
      sendBuffer(i * 2) = RegAddr(i - 1) >> 8
      sendBuffer(i * 2 + 1) = RegAddr(i - 1) Mod 256
    Next

    Dim trycnt As Integer = 0
    bytesRec = 0
    ' trycnt < 1 allows exactly one attempt.
    While (bytesRec = 0 And trycnt < 1)
      bytesRec = ReadRegister_RAW(Dev.lanDev, sendBuffer, readdata)
      trycnt += 1
    End While

    ' With no reply the socket is closed and 0 is returned. RegData becomes RegAddr.Length + 1
    ' zeros, because ReDim takes an upper bound. The DeviceParams connection flag is left as it
    ' was.
    If bytesRec = 0 Then
      Dim resstr As String = ""
      Disconnect(Dev.lanDev, resstr)
      ReDim RegData(RegAddr.Length)
      Return 0
    End If

    Dim numreg As Integer = RegAddr.Count * 2
    If bytesRec <> numreg Then
      MsgBox("bytesRec4 (" & numreg & ") = " & bytesRec)
    End If

    ' RegData is sized from what actually arrived: 7 bytes give 3 words, and the odd trailing byte
    ' is dropped by integer division.
    ReDim RegData(bytesRec \ 2 - 1)
    For i = 1 To bytesRec \ 2
      RegData(i - 1) = readdata((i - 1) * 2) * 256 + readdata((i - 1) * 2 + 1)
    Next

    Return bytesRec
  End Function

  'read register burst, i.e. sequence of registers
  Public Function ReadRegisterBurst(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal RegAddr As UInt16, ByVal RegStart As UInt16, ByVal RegStop As UInt16, ByVal RegData As UInt16, ByRef BurstArr() As UInt16) As Integer
    Dim Res As Integer = -2

    ' Two bytes per register, counting both ends: RegStart 0 and RegStop 99 give 200 bytes.
    Dim BurstCntByte As Integer = ((RegStop - RegStart) + 1) * 2
    Dim readdata(4095) As Byte
    Dim tryserial As Integer = 0
    Do
      Dim bytesRec As Integer = 0
      Dim trys As Integer = 0
      ' Up to 1000 attempts per pass and up to 11 passes. Each attempt rewrites start, count and
      ' FIFO select, then polls about 2 s (2000 × 1 ms) for the whole burst. An attempt that gets
      ' no byte at all ends the pass.
      While (bytesRec < BurstCntByte And trys < 1000)

        ' Leftover bytes from an earlier attempt are drained before the transfer is re-armed, so
        ' they are not taken as burst data.
        If Dev.lanDev.Available > 0 Then
          Dev.lanDev.Receive(readdata)
        End If

        'Write Start Address
        WriteRegister(Dev.lanDev, &H269, RegStart)
        'Number of samples to send
        System.Threading.Thread.Sleep(10)
        WriteRegister(Dev.lanDev, &H26B, RegStop)
        'Start HS transfer
        System.Threading.Thread.Sleep(10)
        'Select FIFO
        If RegData = &H2E7 Then
          WriteRegister(Dev.lanDev, &H268, &H6A8B)
        ElseIf RegData = &H2E5 Then
          WriteRegister(Dev.lanDev, &H268, &H6A8C)
        End If

        Dim trycnt As Integer = 0
        While Dev.lanDev.Available < BurstCntByte And trycnt < 2000
          trycnt += 1
          System.Threading.Thread.Sleep(1)
        End While
        If Dev.lanDev.Available = 0 Then Exit While

        ' Words are assembled low byte first here, unlike the single reads. readdata holds 4096
        ' bytes, so a burst of more than 2048 registers indexes past it and throws.
        If Dev.lanDev.Available >= BurstCntByte Then
          bytesRec = Dev.lanDev.Receive(readdata)
          For i = 0 To RegStop - RegStart
            BurstArr(i) = readdata(2 * i) + readdata(2 * i + 1) * 256
          Next

          Res = 1
        End If

        trys += 1
      End While

      If trys >= 1000 Then
        EPC_User_Interface.AddToLogFile(EPC_User_Interface.LOGFILE_FULLPATHNAME, vbCr + Date.Now.ToString("yyyy/MM/dd HH:mm:ss") + vbCr)
        EPC_User_Interface.AddToLogFile(EPC_User_Interface.LOGFILE_FULLPATHNAME, "ReadRegisterBurst: Max. sequences reached during transfer of Frame" + vbCr)
      End If

      ' Application.DoEvents lets pending window messages run between passes. Res stays -2 unless
      ' some attempt received the whole burst.
      If Res = 1 Then
        Exit Do
      Else
        tryserial += 1
        If tryserial > 10 Then
          Exit Do
        Else
          System.Windows.Forms.Application.DoEvents()
        End If
      End If
    Loop While Res <> 1

    Return Res
  End Function

  'read register HighSpeed {0 ... 131071} 
  Public Function ReadRegisterFr(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal BlockNr As UInt16, ByRef BurstArr() As Byte) As Integer
    Dim Res As Integer = -2

    ' 512 * 8 = 4096 bytes per block, the size of readdata, so a single Receive can return at most
    ' one block.
    Dim BurstCntByte As Integer = 512 * 8
    Dim readdata(4095) As Byte
    ReDim BurstArr(4095)
    Dim tryserial As Integer = 0
    Do
      Dim bytesRec As Integer = 0
      Dim trys As Integer = 0
      While (bytesRec < BurstCntByte And trys < 1000)

        If Dev.lanDev.Available > 0 Then
          Dev.lanDev.Receive(readdata)
        End If

        'Write Start Address
        WriteRegister(Dev.lanDev, &H269, BlockNr)
        System.Threading.Thread.Sleep(10)
        'Select FIFO
        WriteRegister(Dev.lanDev, &H268, &H6AC9)
        Dim trycnt As Integer = 0

        While Dev.lanDev.Available < BurstCntByte And trycnt < 2000
          trycnt += 1
          System.Threading.Thread.Sleep(1)
        End While
        If Dev.lanDev.Available = 0 Then Exit While

        If Dev.lanDev.Available >= BurstCntByte Then
          bytesRec = Dev.lanDev.Receive(readdata)
          ' BurstArr now refers to readdata itself. The ReDim above only matters when every
          ' attempt fails, leaving 4096 zero bytes.
          BurstArr = readdata
          Res = 1
        End If

        trys += 1
      End While

      If trys >= 1000 Then
        EPC_User_Interface.AddToLogFile(EPC_User_Interface.LOGFILE_FULLPATHNAME, vbCr + Date.Now.ToString("yyyy/MM/dd HH:mm:ss") + vbCr)
        EPC_User_Interface.AddToLogFile(EPC_User_Interface.LOGFILE_FULLPATHNAME, "ReadRegisterHS: Max. sequences reached during transfer of Frame" + vbCr)
      End If

      If Res = 1 Then
        Exit Do
      Else
        tryserial += 1
        If tryserial > 10 Then
          Exit Do
        Else
          System.Windows.Forms.Application.DoEvents()
        End If
      End If
    Loop While Res <> 1

    Return Res
  End Function

  'read register HighSpeed {0 ... 131071} 
  Public Function ReadRegisterHS(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal StartAddr As UInt32, ByVal NumAddr As UInt16, ByRef BurstArr() As UInt16) As Integer
    ' Reads in chunks of at most 2048 packets. Each packet is 8 bytes and becomes four big-endian
    ' 16-bit words, so BurstArr needs 4 * NumAddr elements. 2048 * 8 = 16384 bytes, the size of
    ' ResArr. A chunk that fails ends the read with its result.
    Dim Res As Integer = -2

    Dim PacketsinThisSequence As Integer
    Const MAXPACKETSINREQUEST As Integer = 2048 'maximum packets in request - depens on available memory in Tulip
    Dim SeqStart As Integer = 0
    Dim ResArr(16383) As Byte

    While (SeqStart < NumAddr)

      PacketsinThisSequence = Math.Min(MAXPACKETSINREQUEST, NumAddr - SeqStart)

      ' SeqStart counts packets, so each chunk starts SeqStart packets after StartAddr.
      Res = ReadRegisterHSLAN_requestpackets(Dev, StartAddr + SeqStart, PacketsinThisSequence, ResArr)
      ' Example: NumAddr 5000 gives chunks of 2048, 2048 and 904 packets. Packet i of the second
      ' chunk fills BurstArr(8192 + 4i) to BurstArr(8195 + 4i).
      For i = 0 To PacketsinThisSequence - 1
        BurstArr(4 * SeqStart + 4 * i) = ResArr(8 * i) * 256 + ResArr(8 * i + 1)
        BurstArr(4 * SeqStart + 4 * i + 1) = ResArr(8 * i + 2) * 256 + ResArr(8 * i + 3)
        BurstArr(4 * SeqStart + 4 * i + 2) = ResArr(8 * i + 4) * 256 + ResArr(8 * i + 5)
        BurstArr(4 * SeqStart + 4 * i + 3) = ResArr(8 * i + 6) * 256 + ResArr(8 * i + 7)
      Next
      If Res <> 1 Then Exit While
      SeqStart += PacketsinThisSequence
    End While

    Return Res
  End Function

  ''' <summary>
  ''' Sends four register writes as one 20-byte packet. 0x269 gets the low 16 bits of startaddrseq,
  ''' 0x26A the bits above them, 0x26B the packet count, and 0x268 a fixed value, written last. For
  ''' example, startaddrseq 0x12345 writes 0x2345 and block 1. Replies are gathered until
  ''' PacketsinthisSequence * 8 bytes arrive, and the result is 1 then, or -1 if fewer came.
  ''' </summary>
  Private Function ReadRegisterHSLAN_requestpackets(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal startaddrseq As UInt32, ByVal PacketsinthisSequence As Integer, ByRef Res() As Byte) As Integer
    Dim ResTemp(65535) As Byte

    Dim Res1 As Integer = -1
    Dim stepcnt As Integer = 0
    Dim total As Integer = 0
    Dim recBuffLen As Integer
    Dim TSRR1 As UInt16 = &H269
    Dim TSRR2 As UInt16 = &H26A
    Dim TSRR3 As UInt16 = &H26B
    Dim TSRR4 As UInt16 = &H268

    Dim startaddr As UInt16 = startaddrseq And &HFFFFUL
    Dim blockno As UInt16 = (startaddrseq >> 16) + stepcnt * 4096
    Dim numtransfers As UInt16 = PacketsinthisSequence / 2 ^ stepcnt
    Dim para1 As UInt16 = &H997E

    Dim sendBuffer() As Byte = {&H57S, TSRR1 >> 8, TSRR1 Mod 256, startaddr >> 8, startaddr Mod 256,
      &H57S, TSRR2 >> 8, TSRR2 Mod 256, blockno >> 8, blockno Mod 256,
      &H57S, TSRR3 >> 8, TSRR3 Mod 256, numtransfers >> 8, numtransfers Mod 256,
      &H57S, TSRR4 >> 8, TSRR4 Mod 256, para1 >> 8, para1 Mod 256}


    Dev.lanDev.Send(sendBuffer)
    Res1 = 1

    Dim TimeOut As Integer = 0

    ' TimeOut grows only while waiting for data, so the roughly 2 s budget covers the whole chunk,
    ' not each Receive.
    While (total < PacketsinthisSequence * 8 And TimeOut < 2000)

      While (Dev.lanDev.Available = 0 And TimeOut < 2000)
        TimeOut += 1
        System.Threading.Thread.Sleep(1)
      End While

      recBuffLen = 0
      If Dev.lanDev.Available > 0 Then
        recBuffLen = Dev.lanDev.Receive(ResTemp)
        Res1 = 1
      End If

      ' recBuffLen is 0 after a timed-out wait, so the copy adds nothing and the loop then ends on
      ' TimeOut.
      Array.Copy(ResTemp, 0, Res, total, recBuffLen)
      total += recBuffLen

    End While

    If total < PacketsinthisSequence * 8 Then Res1 = -1
    Return Res1
  End Function

  ''' <summary>
  ''' Unread bytes are first received into ANS and so discarded, after a message box reports their
  ''' count. Send and Receive exceptions are swallowed, so a timeout or closed socket returns mrec's
  ''' default of 0, which callers treat as no reply. ANS's length caps the answer size.
  ''' </summary>
  Private Function ReadRegister_RAW(ByRef LocalSocket As System.Net.Sockets.Socket, ByVal REQ() As Byte, ByRef ANS() As Byte) As Integer
    Dim mrec As Integer

    If LocalSocket.Available > 0 Then
      MsgBox("LocalSocket.Available = " & LocalSocket.Available)
      LocalSocket.Receive(ANS)
    End If

    Try
      LocalSocket.Send(REQ)
    Catch ex As Exception
    End Try
    Try
      mrec = LocalSocket.Receive(ANS)
    Catch ex As Exception
    End Try
    ReadRegister_RAW = mrec
  End Function

End Class
