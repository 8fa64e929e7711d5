''' <summary>
''' Talks to an FTDI USB serial device through the FTD2XX_NET object held in a DeviceParams value:
''' it opens and configures the port, closes it, lists attached devices, and reads and writes device
''' registers. Single registers use 9-character ASCII commands (W, R and Y plus hex digits and a
''' carriage return); multi-register reads use a binary "M" frame, and bulk transfers are started by
''' writing control values to registers 616 to 619 through WriteRegister and ReadRegister. Every
''' register method shares one retry pattern on a failed status: it sleeps 100 ms per failure from
''' the 11th on, closes and reopens the device by Dev.LastDeviceDescr from the 51st, shows a message
''' box at the 81st and disconnects and gives up at the 82nd. Busy-wait delays compare Stopwatch
''' ticks against fixed counts, and the shared sw field serves WriteRegister, the single
''' ReadRegister and ReadRegisterFr.
''' </summary>
Public Class COM_USB2

    Const FT_OK As FTD2XX_NET.FTDI.FT_STATUS = FTD2XX_NET.FTDI.FT_STATUS.FT_OK
    Const FT_OTHER_ERROR As FTD2XX_NET.FTDI.FT_STATUS = FTD2XX_NET.FTDI.FT_STATUS.FT_OTHER_ERROR
    ''' <summary>
    ''' Each wait calls Restart before it measures, so no elapsed time carries over from one wait or
    ''' one method to the next.
    ''' </summary>
    Private sw As New Stopwatch
    ''' <summary>
    ''' Waits compare ElapsedTicks against microSeconds * 1000 = 5000 ticks; the real time depends
    ''' on Stopwatch.Frequency, e.g. 0.5 ms at 10 MHz.
    ''' </summary>
    Private Const microSeconds As Int32 = 5

    ''' <summary>
    ''' When the device is marked as connected, Close is tried until it returns FT_OK or 11 attempts
    ''' have failed; otherwise Close is not called and FT_OTHER_ERROR is returned.
    ''' </summary>
    Public Function Disconnect(ByRef Dev As EPC_User_Interface.DeviceParams) As FTD2XX_NET.FTDI.FT_STATUS
        Dim ftStatus As FTD2XX_NET.FTDI.FT_STATUS = FT_OTHER_ERROR      ' Check status of each operation
        If Dev.IsConnectedByUSB2 = True Then
            Dim counter As Integer = 0
            Do
                ftStatus = Dev.ft2Dev.Close()
                counter = counter + 1
            Loop Until ftStatus = FT_OK Or counter > 10
        End If
        ' The flag is cleared even when every Close attempt failed, so later calls treat the
        ' device as disconnected.
        Dev.IsConnectedByUSB2 = False
        Return ftStatus
    End Function

    ''' <summary>
    ''' Appends the non-empty description of each attached FTDI device to Descr without clearing it,
    ''' and returns the status of the last FTDI call made.
    ''' </summary>
    Function AppendList(ByRef Descr As List(Of String)) As FTD2XX_NET.FTDI.FT_STATUS
        Dim ftStatus As FTD2XX_NET.FTDI.FT_STATUS = FT_OTHER_ERROR      ' Check status of each operation
        Dim DevParams As New EPC_User_Interface.DeviceParams
        Dim ftdiDeviceCount As UInteger = 0
        ftStatus = DevParams.ft2Dev.GetNumberOfDevices(ftdiDeviceCount)
        ' Allocate storage for device info list
        Dim ftdiDeviceList(ftdiDeviceCount) As FTD2XX_NET.FTDI.FT_DEVICE_INFO_NODE
        ' The array above is declared with ftdiDeviceCount as its upper bound, so it has one slot
        ' more than there are devices; when the count query fails or finds none, the list call is
        ' skipped and the array stays all Nothing.
        If ftStatus = FT_OK And ftdiDeviceCount > 0 Then
            ' Populate our device list
            ftStatus = DevParams.ft2Dev.GetDeviceList(ftdiDeviceList)
        End If

        Dim str As String
        For Each device As FTD2XX_NET.FTDI.FT_DEVICE_INFO_NODE In ftdiDeviceList
            ' Skips slots left as Nothing, such as the extra slot: with 2 devices the array has 3
            ' slots.
            If Not IsNothing(device) Then
                str = device.Description
                If str.Length > 0 Then Descr.Add(str)
            End If
        Next
        Return ftStatus
    End Function

    ''' <summary>
    ''' Each setup step runs only if the previous one returned FT_OK, so the first failing step's
    ''' status is returned and later settings are not applied. The device is marked connected only
    ''' when all steps succeed. DevDescr is not stored here, while the retry code in this class
    ''' reconnects with Dev.LastDeviceDescr.
    ''' </summary>
    Public Function Connect(ByRef Dev As EPC_User_Interface.DeviceParams, ByRef DevDescr As String) As FTD2XX_NET.FTDI.FT_STATUS
        Dim ftStatus As FTD2XX_NET.FTDI.FT_STATUS = FT_OTHER_ERROR      ' Check status of each operation
        ftStatus = Dev.ft2Dev.OpenByDescription(DevDescr)
        If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.ResetDevice()
        ' Purging right after the reset discards bytes still queued in both directions.
        If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.Purge(FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_RX Or FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_TX)
        If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.SetBaudRate(230400)
        If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.SetDataCharacteristics(FTD2XX_NET.FTDI.FT_DATA_BITS.FT_DATA_BITS_8, FTD2XX_NET.FTDI.FT_STOP_BITS.FT_STOP_BITS_1, FTD2XX_NET.FTDI.FT_PARITY.FT_PARITY_NONE)
        ' The line runs at 230400 baud, 8 data bits, no parity and 1 stop bit, with RTS/CTS
        ' handshaking.
        If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.SetFlowControl(FTD2XX_NET.FTDI.FT_FLOW_CONTROL.FT_FLOW_RTS_CTS, 0, 0)
        If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.SetRTS(True)
        If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.SetDTR(True)
        ' A 2 ms latency timer makes the chip pass short replies to the host quickly.
        If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.SetLatency(2)
        If ftStatus = FT_OK Then Dev.IsConnectedByUSB2 = True
        Return ftStatus
    End Function

    ''' <summary>
    ''' Builds "W", three hex address digits, four hex data digits and a carriage return, e.g.
    ''' RegAddr 617 (0x269) and RegData 27272 (0x6A88) give "W2696A88" plus CR. Only the Write
    ''' status is checked; no reply is read.
    ''' </summary>
    Function WriteRegister(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal RegAddr As UShort, ByVal RegData As UShort) As FTD2XX_NET.FTDI.FT_STATUS
        Dim ftstatus As FTD2XX_NET.FTDI.FT_STATUS
        Dim NOB As UInteger
        Dim RegA() As Char = {"", "", "", ""}
        Dim RegD() As Char = {"", "", "", "", ""}
        Dim str As String

        ftstatus = FT_OTHER_ERROR
        ' Format the address:
        str = String.Format("{0:X3}", CLng(RegAddr))
        RegA = str.ToCharArray
        str = String.Format("{0:X4}", CLng(RegData))
        RegD = str.ToCharArray
        str = "W" & RegA(0) & RegA(1) & RegA(2) & RegD(0) & RegD(1) & RegD(2) & RegD(3) & vbCr

        Dim counter As Integer = 0
        ' Before each attempt a 5000-tick busy-wait spaces the command from the previous one. The
        ' loop repeats until Write returns FT_OK.
        Do
            sw.Restart()
            Do
            Loop While sw.ElapsedTicks < microSeconds * 1000
            sw.Stop()
            ' Exactly 9 characters are sent; the count written, NOB, is not checked.
            ftstatus = Dev.ft2Dev.Write(str.ToCharArray, 9, NOB)
            If ftstatus <> FT_OK Then
                counter = counter + 1
                ' Escalation by failure count: attempts 1 to 10 retry at once and later ones first
                ' sleep 100 ms. From 51 each failure also closes and reopens the device. Attempt
                ' 81 additionally shows the message box, and attempt 82 disconnects and leaves
                ' with the failed status.
                If counter > 10 Then Threading.Thread.Sleep(100)
                If counter > 81 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(200)
                    Exit Do
                End If
                If counter > 80 Then
                    MsgBox("Connection to USB device '" & Dev.LastDeviceDescr & "' is lost." & vbCr & "Please ensure that the device is connected and powered." & vbCr & "Press OK to resume.")
                End If
                If counter > 50 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(100)
                    Connect(Dev, Dev.LastDeviceDescr)
                    Threading.Thread.Sleep(200)
                End If
                ' Pending window messages are processed between retries, so the user interface
                ' keeps responding during a long retry sequence.
                Application.DoEvents()
            End If
        Loop Until ftstatus = FT_OK

        Return ftstatus
    End Function

    ''' <summary>
    ''' Sends "R" and three hex address digits followed by "0000" and CR, waits for at least 5 reply
    ''' bytes, and parses the first four characters as hex into RegData, e.g. "1A2B" gives 6699.
    ''' Unlike the other methods it returns 1 on success and -3 when the retry pattern gives up.
    ''' </summary>
    Public Function ReadRegister(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal RegAddr As UInt16, ByRef RegData As UInt16) As Integer
        Dim ftStatus As FTD2XX_NET.FTDI.FT_STATUS
        Dim str As String
        Dim NOB As UInteger
        Dim NOBytesRxed As UInteger
        Dim CharArray() As Char = {"", "", "", ""}
        Dim message As String
        Dim rx_str As String

        ftStatus = FT_OTHER_ERROR
        ' Format the address:
        str = String.Format("{0:X3}", RegAddr)
        CharArray = str.ToCharArray
        str = "R" & CharArray(0) & CharArray(1) & CharArray(2) & "0000" & vbCr

        Dim counter As Integer = 0


        ' During the 5000-tick wait before the command, any bytes that arrive cause both buffers
        ' to be purged, so leftovers from an earlier reply are not parsed as this one.
        Do
            sw.Restart()
            Dim notUsed As UInt32 = 0
            While sw.ElapsedTicks < microSeconds * 1000
                ftStatus = Dev.ft2Dev.GetRxBytesAvailable(notUsed)
                If notUsed <> 0 Then
                    ftStatus = Dev.ft2Dev.Purge(FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_RX Or FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_TX)
                End If
            End While
            sw.Stop()

            ftStatus = Dev.ft2Dev.Write(str.ToCharArray, 9, NOB)
            If ftStatus = FT_OK Then
                Dim j As Integer = 0
                ' Check if device responds:
                Do
                    ' Wait a moment
                    sw.Restart()
                    ' Each poll waits microSeconds * 40 = 200 ticks, and up to 100001 polls are
                    ' made before giving up.
                    Do
                    Loop While sw.ElapsedTicks < microSeconds * 40
                    sw.Stop()
                    ftStatus = Dev.ft2Dev.GetRxBytesAvailable(notUsed)
                    ' A failed byte-count query is treated as no bytes, so polling continues.
                    If ftStatus <> FT_OK Then notUsed = 0
                    j = j + 1
                Loop Until notUsed >= 5 Or j > 100000
                ' Fewer than 5 bytes after polling turns into FT_OTHER_ERROR and goes through the
                ' retry block below.
                If notUsed < 5 Then
                    ftStatus = FT_OTHER_ERROR
                End If
            End If
            If ftStatus = FT_OK And notUsed >= 5 Then
                ' The string buffer is sized one character larger than the bytes available, and
                ' all available bytes are read.
                rx_str = Space(notUsed + 1)
                ftStatus = Dev.ft2Dev.Read(rx_str, notUsed, NOBytesRxed)
                If NOBytesRxed >= 5 Then
                    ' Only the first four characters are parsed; text that is not hex makes
                    ' Convert throw, which is mapped to a failed status and RegData 0 and so leads
                    ' to a retry.
                    rx_str = Left(rx_str, 4)
                    Try
                        RegData = System.Convert.ToUInt16(rx_str, 16)
                    Catch ex As Exception
                        ftStatus = FT_OTHER_ERROR
                        RegData = 0
                    End Try
                Else
                    ftStatus = FT_OTHER_ERROR
                    RegData = 0
                End If

            End If

            ' Same escalation as in WriteRegister, but the message box does not name the device.
            If ftStatus <> FT_OK Then
                counter = counter + 1
                If counter > 10 Then Threading.Thread.Sleep(100)
                If counter > 81 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(200)
                    Exit Do
                End If
                If counter > 80 Then
                    MsgBox("Connection to USB device is lost." & vbCr & "Please ensure that the device is connected and powered." & vbCr & "Press OK to resume.")
                End If
                If counter > 50 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(100)
                    Connect(Dev, Dev.LastDeviceDescr)
                    Threading.Thread.Sleep(200)
                End If
                Application.DoEvents()
            End If
        Loop Until ftStatus = FT_OK

        ' ftStatus is FT_OK here unless the loop was left at the 82nd failure.
        If ftStatus = FT_OK Then
            ReadRegister = 1
        Else
            ReadRegister = -3
        End If

    End Function

    ''' <summary>
    ''' Sends one binary frame for all addresses in RegAddr and fills RegData with one 16-bit value
    ''' per address. RegData must have at least RegAddr.Length entries.
    ''' </summary>
    Public Function ReadRegister(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal RegAddr() As UInt16, ByRef RegData() As UInt16) As FTD2XX_NET.FTDI.FT_STATUS
        ' An error (ftstatus <> FT_OK) indicates that the device is not responding, possibly
        ' due to a lost connection. The routine keeps trying to read the registers until the
        ' communication succeeds.
        Dim ftStatus As FTD2XX_NET.FTDI.FT_STATUS
        Dim RegAddrBytes(255) As UInt16
        ' Txbuffer(1) holds NrOfReg in a single byte, so the frame can carry a count of at most
        ' 255.
        Dim NrOfReg As Int32 = RegAddr.Length
        Dim RegAdd() As Char = {"", "", "", ""}
        Dim str As String
        Dim NOB As UInteger
        Dim NOBytesRxed As UInteger
        Dim message As String
        Dim rx_str(100) As Byte

        ftStatus = FT_OTHER_ERROR
        ' Format the addresses:
        str = "M" + Chr(NrOfReg)
        For i As Int32 = 1 To NrOfReg
            str = str + Chr(RegAddr(i - 1) >> 8) ' MSB
            str = str + Chr(RegAddr(i - 1) Mod 256)  ' LSB
        Next i
        ' The frame is "M", the count, and then high and low byte per address, 2 * NrOfReg + 2
        ' bytes in all; the array has one more element than that, and only the frame length is
        ' written.
        Dim Txbuffer(2 * NrOfReg + 2) As Byte
        Txbuffer(0) = Asc("M")
        Txbuffer(1) = NrOfReg
        For i As Int32 = 1 To NrOfReg
            ' For address 617 the high byte is 617 >> 8 = 2 and the low byte is 617 Mod 256 = 105.
            Txbuffer(i * 2) = RegAddr(i - 1) >> 8
            Txbuffer(i * 2 + 1) = RegAddr(i - 1) Mod 256
        Next i

        ' The reply carries 2 bytes per register, e.g. 6 bytes for 3 registers.
        Dim NOBytesExpected As Int32 = 2 * NrOfReg
        Dim counter As Integer = 0
        Do
            ' This local Stopwatch hides the sw field, so this method's waits use their own timer.
            ' The wait grows with the request: 1000 ticks per expected byte, e.g. 6000 ticks for 3
            ' registers, both before the write and between polls.
            Dim sw As New Stopwatch
            Dim ticks2Wait As Int32 = NOBytesExpected
            sw.Start()
            Do
            Loop While sw.ElapsedTicks < 1000 * ticks2Wait
            sw.Stop()


            Dim notUsed As UInt32 = 0
            ' Bytes left from an earlier reply are purged first, so they are not taken as this one.
            Dev.ft2Dev.Purge(FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_RX Or FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_TX)
            ftStatus = Dev.ft2Dev.Write(Txbuffer, 2 * NrOfReg + 2, NOB)
            If ftStatus = FT_OK Then
                Dim j As Integer = 0
                ' Check if device responds:
                Do
                    sw.Restart()
                    Do
                    Loop While sw.ElapsedTicks < 1000 * ticks2Wait
                    sw.Stop()
                    ' Up to 101 polls are made for the expected byte count.
                    ftStatus = Dev.ft2Dev.GetRxBytesAvailable(notUsed)
                    If ftStatus <> FT_OK Then notUsed = 0
                    j = j + 1
                Loop Until notUsed >= NOBytesExpected Or j > 100
                If notUsed < NOBytesExpected Then
                    ftStatus = FT_OTHER_ERROR
                End If
            End If
            ' The buffer is resized to the bytes available, so a longer reply is read whole, but
            ' only the first pairs are used.
            If ftStatus = FT_OK And notUsed >= NOBytesExpected Then
                ' Read the registers
                Array.Resize(rx_str, notUsed)
                ftStatus = Dev.ft2Dev.Read(rx_str, notUsed, NOBytesRxed)
            End If

            ' notUsed / 2 is floating-point division, so with 6 bytes and 3 registers the bound is
            ' 2. Bytes 0x34 and 0x12 give 0x1234 = 4660.
            For i As Int32 = 0 To Math.Min(notUsed / 2, NrOfReg) - 1
                ' The reply is 2 bytes per register, low byte first. Byte pairs past NrOfReg are
                ' not copied.
                RegData(i) = rx_str(2 * i) + rx_str(2 * i + 1) * 256
            Next i

            ' Same escalation as in WriteRegister; an Exit Do at the 82nd failure returns the
            ' failed status.
            If ftStatus <> FT_OK Then
                counter = counter + 1
                If counter > 10 Then Threading.Thread.Sleep(100)
                If counter > 81 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(200)
                    Exit Do
                End If
                If counter > 80 Then
                    MsgBox("Connection to USB device '" & Dev.LastDeviceDescr & "' is lost." & vbCr & "Please ensure that the device is connected and powered." & vbCr & "Press OK to resume.")
                End If
                If counter > 50 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(100)
                    Connect(Dev, Dev.LastDeviceDescr)
                    Threading.Thread.Sleep(200)
                End If
                Application.DoEvents()
            End If
        Loop Until ftStatus = FT_OK

        Return ftStatus
    End Function

    ''' <summary>
    ''' Writes four "Y" commands that set sub-addresses 000 to 003 to the destination address,
    ''' start, stop and initial data value, then collects RegStop - RegStart + 1 words, low byte
    ''' first, into BurstArr starting at index 0. For example, RegStart 0x10 and RegStop 0x1F ask
    ''' for 16 words, which is 32 bytes.
    ''' </summary>
    Public Function ReadRegisterBurst(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal RegAddr As UInt16, RegStart As UInt16, RegStop As UInt16, RegData As UInt16, ByRef BurstArr() As UInt16) As FTD2XX_NET.FTDI.FT_STATUS
        Dim ftStatus As FTD2XX_NET.FTDI.FT_STATUS = FT_OTHER_ERROR
        Dim str As String
        Dim NOB As UInteger
        Dim CharArray() As Char = {"", "", "", "", ""}
        Dim CommandChar As Char = "Y"
        Dim message As String
        Dim counter As Integer = 0

        Do
            ' Set up the burst addressing registers
            ' Note: this works at this point ONLY if the device is in command mode (not already in Burst mode.)
            ' Write the Destination Address:
            str = String.Format("{0:X4}", CLng(RegAddr))
            CharArray = str.ToCharArray
            ' RegAddr 0x0269 gives "Y0000269" plus CR, 9 characters like every command here.
            str = CommandChar & "000" & CharArray(0) & CharArray(1) & CharArray(2) & CharArray(3) & vbCr
            ftStatus = Dev.ft2Dev.Write(str.ToCharArray, 9, NOB)
            ' Write the Start address:
            str = String.Format("{0:X4}", CLng(RegStart))
            CharArray = str.ToCharArray
            str = CommandChar & "001" & CharArray(0) & CharArray(1) & CharArray(2) & CharArray(3) & vbCr
            ' Each later parameter is written only if the previous write succeeded; on a retry all
            ' four are sent again.
            If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.Write(str.ToCharArray, 9, NOB)
            ' Write the Stop address:
            str = String.Format("{0:X4}", CLng(RegStop))
            CharArray = str.ToCharArray
            str = CommandChar & "002" & CharArray(0) & CharArray(1) & CharArray(2) & CharArray(3) & vbCr
            If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.Write(str.ToCharArray, 9, NOB)
            ' Write the Initial Data Value:
            str = String.Format("{0:X4}", CLng(RegData))
            CharArray = str.ToCharArray
            str = CommandChar & "003" & CharArray(0) & CharArray(1) & CharArray(2) & CharArray(3) & vbCr
            If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.Write(str.ToCharArray, 9, NOB)

            ' Get the response to the last write operation:
            Dim counter0 As Integer = 0
            ' These are declared inside the retry loop, so a retry restarts responseWordCount at 0
            ' and overwrites BurstArr from its start.
            Dim CharArray2(100) As Byte  'Storage for the received data
            Dim WordArray(1024) As UInt16
            Dim notUsed As UInt32 = 0
            Dim responseWordCount As Int32 = 0
            Dim NOBytesExpected As Int32 = 2
            Dim NOBytesRxed As UInteger
            If ftStatus = (FT_OK) Then
                Dim cancel As Boolean = False
                ' Reading stops once enough words have arrived or a poll finds fewer than two
                ' bytes.
                While responseWordCount < RegStop - RegStart + 1 And Not cancel
                    ' Read the response
                    If ftStatus = FT_OK Then
                        counter0 = 0
                        ' Polls about once per millisecond, up to 101 times, for at least one
                        ' whole word.
                        Do
                            System.Threading.Thread.Sleep(1)
                            ftStatus = Dev.ft2Dev.GetRxBytesAvailable(notUsed)
                            If ftStatus <> FT_OK Then notUsed = 0
                            counter0 = counter0 + 1
                        Loop Until notUsed >= NOBytesExpected Or counter0 > 100
                        If notUsed < 5 Then
                            ftStatus = FT_OTHER_ERROR
                        End If
                    End If
                    ' When fewer than two bytes have arrived the outer loop ends after this pass,
                    ' so a reply that stops early ends the collection.
                    If notUsed < NOBytesExpected Then cancel = True
                    Do While notUsed >= NOBytesExpected
                        ' Only whole words are read: with 7 bytes available temp is 3, 6 bytes are
                        ' read and the odd byte stays queued for the next pass.
                        Dim temp As Int32 = Math.Floor(notUsed / NOBytesExpected)
                        notUsed = NOBytesExpected * temp 'drops remainder if any.
                        Array.Resize(CharArray2, notUsed)
                        ' WordArray starts with 1025 entries and grows only when one read holds
                        ' more words than that.
                        If temp > 1024 Then Array.Resize(WordArray, temp)

                        ftStatus = Dev.ft2Dev.Read(CharArray2, notUsed, NOBytesRxed)
                        For i As Int32 = 0 To notUsed / 2 - 1
                            WordArray(i) = CharArray2(2 * i) + CharArray2(2 * i + 1) * 256
                        Next i

                        If ftStatus = FT_OK Then
                            ' Words are appended after those already stored, so BurstArr must have
                            ' room for every word received; Array.Copy throws when it does not.
                            Array.Copy(WordArray, 0, BurstArr, responseWordCount, temp)
                            responseWordCount = responseWordCount + temp
                            ' After a full read notUsed becomes 0 and this inner loop ends; a
                            ' short read leaves the difference, which is read on the next pass.
                            notUsed = notUsed - NOBytesRxed
                        Else
                            notUsed = 0
                        End If
                    Loop
                End While
            End If

            ' Same escalation as in WriteRegister.
            If ftStatus <> FT_OK Then
                counter = counter + 1
                If counter > 10 Then Threading.Thread.Sleep(100)
                If counter > 81 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(200)
                    Exit Do
                End If
                If counter > 80 Then
                    MsgBox("Connection to USB device '" & Dev.LastDeviceDescr & "' is lost." & vbCr & "Please ensure that the device is connected and powered." & vbCr & "Press OK to resume.")
                End If
                If counter > 50 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(100)
                    Connect(Dev, Dev.LastDeviceDescr)
                    Threading.Thread.Sleep(200)
                End If
                Application.DoEvents()
            End If
        Loop Until ftStatus = FT_OK
        Return ftStatus
    End Function

    ''' <summary>
    ''' Reads one fixed block of 2048 pixels at 2 bytes each, 4096 bytes, into BurstArr: BlockNr
    ''' goes to register 617, 27272 to register 616, and the method then waits until exactly 4096
    ''' bytes are queued and reads them. BurstArr needs at least 4096 bytes.
    ''' </summary>
    Public Function ReadRegisterFr(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal BlockNr As UInt16, ByRef BurstArr() As Byte) As FTD2XX_NET.FTDI.FT_STATUS
        Dim ftStatus As FTD2XX_NET.FTDI.FT_STATUS = FT_OTHER_ERROR
        Dim BigArray(65536 - 1) As Byte
        Dim Nr_of_Pixels As Integer = 2048
        Dim BytesPerReadOutRowMax As Integer = Math.Min(65536, Nr_of_Pixels * 1 * 2)
        Dim WordsPerReadOutRow As UInt16 = BytesPerReadOutRowMax / 1 / 2
        Dim counter As Integer = 0
        Dim loop_counter2 As Int32 = 0

        Do
            Dim BytesRead As UInteger = 0
            ' 0 is FT_OK, which lets the inner loop start.
            ftStatus = 0
            Dim NOBytesAvailable As UInt32
            Dim NOBytesRxed As UInteger
            Dim T_b_ForLoop As DateTime = Now
            Dim T_a_ForLoop As DateTime = Now
            ' A pass repeats until the block is read, a status fails or 10 passes have failed.
            Do While BytesRead < BytesPerReadOutRowMax And ftStatus = FT_OK And loop_counter2 < 10
                'Purging the buffers to avoid overflow
                ftStatus = Dev.ft2Dev.Purge(FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_RX Or FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_TX)

                ' WriteRegister retries internally, so these normally return FT_OK; only the
                ' status of the second write is kept.
                ftStatus = WriteRegister(Dev, 617, BlockNr)
                ftStatus = WriteRegister(Dev, 616, 27272)

                NOBytesAvailable = 0
                Dim counter2 As Int32 = 0
                ' Up to 200 polls are made, each after a 5000-tick wait, until at least a full
                ' block is queued.
                Do While NOBytesAvailable < BytesPerReadOutRowMax And counter2 < 200
                    sw.Restart()
                    Do
                    Loop While sw.ElapsedTicks < microSeconds * 1000
                    sw.Stop()

                    counter2 = counter2 + 1
                    If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.GetRxBytesAvailable(NOBytesAvailable)
                Loop
                ' Only an exact count of 4096 is read; fewer bytes after 200 polls, or more bytes,
                ' read nothing and count as a failed pass.
                If NOBytesAvailable = BytesPerReadOutRowMax Then
                    ftStatus = Dev.ft2Dev.Read(BigArray, NOBytesAvailable, NOBytesRxed)
                    If ftStatus = FT_OK Then
                        ' A successful read fills the whole block at once, so BytesRead is 0 here
                        ' and the copy always lands at the start of BurstArr.
                        Array.Copy(BigArray, 0, BurstArr, BytesRead, NOBytesAvailable)
                        BytesRead = BytesRead + NOBytesAvailable
                    End If
                End If
                If BytesRead < BytesPerReadOutRowMax Then loop_counter2 = loop_counter2 + 1
            Loop
            ' loop_counter2 is declared outside the retry loop, so all retries in one call share
            ' its 10 failed attempts. Once they are spent the frame is logged and FT_OTHER_ERROR is
            ' returned.
            If loop_counter2 >= 10 Then
                ' The failure is logged with a timestamp before the status is forced to
                ' FT_OTHER_ERROR below.
                EPC_User_Interface.AddToLogFile(EPC_User_Interface.LOGFILE_FULLPATHNAME, vbCr & Date.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr)
                EPC_User_Interface.AddToLogFile(EPC_User_Interface.LOGFILE_FULLPATHNAME, "ReadRegisterHS: Max. sequences reached during transfer of Frame" & vbCr)
            End If

            Dim T_Last As DateTime = Now

            If ftStatus <> FT_OK Then
                counter = counter + 1
                If counter > 10 Then Threading.Thread.Sleep(100)
                If counter > 81 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(200)
                    Exit Do
                End If
                If counter > 80 Then
                    MsgBox("Connection to USB device '" & Dev.LastDeviceDescr & "' is lost." & vbCr & "Please ensure that the device is connected and powered." & vbCr & "Press OK to resume.")
                End If
                If counter > 50 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(100)
                    Connect(Dev, Dev.LastDeviceDescr)
                    Threading.Thread.Sleep(200)
                    ' After a reconnect the status is set to FT_OK, which ends the outer loop
                    ' without another read pass; only loop_counter2 reaching 10 then changes the
                    ' result to FT_OTHER_ERROR.
                    ftStatus = FT_OK
                End If
                Application.DoEvents()
            End If
        Loop Until ftStatus = FT_OK Or loop_counter2 >= 10
        If loop_counter2 >= 10 Then
            ftStatus = FT_OTHER_ERROR
        End If
        Return ftStatus
    End Function


    ''' <summary>
    ''' Reads NumAddr * 8 bytes, capped at 65536, from StartAddr. The low and high 16 bits of
    ''' StartAddr go to registers 617 and 618 and the word count to 619, each checked by reading it
    ''' back, and then 39293 goes to 616 to start the transfer. Each 8 received bytes become 4
    ''' words, low byte first; NumAddr 100 gives 800 bytes and a count of 100.
    ''' </summary>
    Public Function ReadRegisterHS(ByRef Dev As EPC_User_Interface.DeviceParams, ByVal StartAddr As UInt32, ByVal NumAddr As UInt16, ByRef BurstArr() As UInt16) As FTD2XX_NET.FTDI.FT_STATUS
        Dim ftStatus As FTD2XX_NET.FTDI.FT_STATUS = FT_OTHER_ERROR
        Dim BigArray(65536 - 1) As Byte
        Dim BytesPerReadOutRowMax As Integer = Math.Min(65536, NumAddr * 4 * 2)
        Dim WordsPerReadOutRow As UInt16 = BytesPerReadOutRowMax / 4 / 2
        Dim counter As Integer = 0

        Do
            Dim BurstData_Offset As Int32 = 0
            Dim BytesRead As UInteger
            ' Unlike in ReadRegisterFr, this counter is reset on every pass of the outer retry
            ' loop.
            Dim loop_counter2 As Int32 = 0
            ftStatus = 0
            Dim T_b_ForLoop As DateTime = Now
            Dim T_a_ForLoop As DateTime = Now
            Dim STARTaddrMSB As UInt16
            Dim STARTaddrLSB As UInt16
            Dim NumOfAddrMSB As UInt16
            Dim NumOfAddrLSB As UInt16
            Dim NOBytesAvailable As UInt32
            Dim Cancel As Boolean
            Dim Ttest_a As DateTime
            Dim Ttest_b As DateTime
            Do While BurstData_Offset < BytesPerReadOutRowMax And ftStatus = FT_OK And loop_counter2 < 1000
                'Purging the buffers to avoid overflow
                ftStatus = Dev.ft2Dev.Purge(FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_RX Or FTD2XX_NET.FTDI.FT_PURGE.FT_PURGE_TX)
                NumOfAddrLSB = 0
                ' StartAddr 0x12345 gives low part 0x2345 here and high part 0x1 below.
                STARTaddrLSB = StartAddr Mod 65536
                ' Each value is written and read back until the device echoes it. One that is not
                ' echoed when a write fails, or after 10 tries in all for the three, fails this pass.
                Dim echoTries As Integer = 0
                Do
                    ftStatus = WriteRegister(Dev, 617, STARTaddrLSB)
                    ' The Integer result of ReadRegister is ignored; only the value read back is
                    ' compared with the one written.
                    ReadRegister(Dev, 617, NumOfAddrLSB)
                    echoTries += 1
                Loop Until NumOfAddrLSB = STARTaddrLSB Or ftStatus <> FT_OK Or echoTries >= 10
                ' Exit Do leaves the pass loop with FT_OTHER_ERROR, so the retry block below
                ' handles the failure.
                If NumOfAddrLSB <> STARTaddrLSB Then ftStatus = FT_OTHER_ERROR : Exit Do

                NumOfAddrLSB = 0
                STARTaddrMSB = StartAddr >> 16
                Do
                    ftStatus = WriteRegister(Dev, 618, STARTaddrMSB)
                    ReadRegister(Dev, 618, NumOfAddrLSB)
                    echoTries += 1
                Loop Until NumOfAddrLSB = STARTaddrMSB Or ftStatus <> FT_OK Or echoTries >= 10
                If NumOfAddrLSB <> STARTaddrMSB Then ftStatus = FT_OTHER_ERROR : Exit Do
                NumOfAddrLSB = 0
                Do
                    ftStatus = WriteRegister(Dev, 619, WordsPerReadOutRow)
                    ReadRegister(Dev, 619, NumOfAddrLSB)
                    echoTries += 1
                Loop Until NumOfAddrLSB = WordsPerReadOutRow Or ftStatus <> FT_OK Or echoTries >= 10
                If NumOfAddrLSB <> WordsPerReadOutRow Then ftStatus = FT_OTHER_ERROR : Exit Do

                ' The start value is not read back.
                ftStatus = WriteRegister(Dev, 616, 39293)

                NOBytesAvailable = 0
                Ttest_b = Now

                Cancel = False
                ' This loop polls without any delay. The timeout tests the whole-seconds component
                ' of the elapsed time, so 1.9 s gives 1 and continues, while 2.0 s gives 2 and
                ' cancels.
                Do While NOBytesAvailable < BytesPerReadOutRowMax And Not Cancel
                    Ttest_a = Now

                    If TimeSpan.FromTicks(Ttest_a.Ticks - Ttest_b.Ticks).Seconds > 1 Then
                        Cancel = True
                        ftStatus = FT_OTHER_ERROR
                        MsgBox("Timeout reached during ReadRegisterHS.")
                    End If

                    If ftStatus = FT_OK Then ftStatus = Dev.ft2Dev.GetRxBytesAvailable(NOBytesAvailable)
                Loop
                ' Only an exact count equal to the block size is read; any other count leaves this
                ' pass with nothing stored.
                If NOBytesAvailable = BytesPerReadOutRowMax Then

                    ftStatus = Dev.ft2Dev.Read(BigArray, NOBytesAvailable, BytesRead)
                    If ftStatus = FT_OK Then

                        ' BurstData_Offset is 0 on the first successful read, so bytes 01 00 02 00
                        ' at the start give BurstArr(0) = 1 and BurstArr(1) = 2.
                        For i As Int32 = 0 To NOBytesAvailable / 8 - 1
                            BurstArr(BurstData_Offset / 8 + 4 * i) = BigArray(8 * i) + BigArray(8 * i + 1) * 256
                            BurstArr(BurstData_Offset / 8 + 4 * i + 1) = BigArray(8 * i + 2) + BigArray(8 * i + 3) * 256
                            BurstArr(BurstData_Offset / 8 + 4 * i + 2) = BigArray(8 * i + 4) + BigArray(8 * i + 5) * 256
                            BurstArr(BurstData_Offset / 8 + 4 * i + 3) = BigArray(8 * i + 6) + BigArray(8 * i + 7) * 256
                        Next i
                        ' The offset now equals the block size, which ends the pass loop.
                        BurstData_Offset = BurstData_Offset + NOBytesAvailable
                    End If

                End If
                ' Every pass counts, whether or not it stored data.
                loop_counter2 = loop_counter2 + 1
            Loop
            ' After 1000 passes the failure is logged with a timestamp and the file name, and the
            ' status becomes FT_OTHER_ERROR.
            If loop_counter2 >= 1000 Then
                EPC_User_Interface.AddToLogFile(EPC_User_Interface.LOGFILE_FULLPATHNAME, vbCr & Date.Now.ToString("yyyy/MM/dd HH:mm:ss") & vbCr)
                EPC_User_Interface.AddToLogFile(EPC_User_Interface.LOGFILE_FULLPATHNAME, "ReadRegisterHS: Max. sequences reached during transfer of " & EPC_User_Interface.System_Filename & vbCr)
                ftStatus = FT_OTHER_ERROR
            End If

            Dim T_Last As DateTime = Now

            ' Same escalation as in WriteRegister, except that a reconnect ends the loop at once.
            If ftStatus <> FT_OK Then
                counter = counter + 1
                If counter > 10 Then Threading.Thread.Sleep(100)
                If counter > 81 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(200)
                    Exit Do
                End If
                If counter > 80 Then
                    MsgBox("Connection to USB device '" & Dev.LastDeviceDescr & "' is lost." & vbCr & "Please ensure that the device is connected and powered." & vbCr & "Press OK to resume.")
                End If
                If counter > 50 Then
                    Disconnect(Dev)
                    Threading.Thread.Sleep(100)
                    Connect(Dev, Dev.LastDeviceDescr)
                    Threading.Thread.Sleep(200)
                    ' The outer loop ends right after a reconnect, so this call does not request
                    ' the data again, and the failed status is returned.
                    Exit Do
                End If
                Application.DoEvents()
            End If
        Loop Until ftStatus = FT_OK
        Return ftStatus
    End Function
End Class
