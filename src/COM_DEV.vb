''' <summary>
''' Routes every device operation to a LAN or a USB2 transport according to the connection flags on
''' the DeviceParams passed in, so callers use one set of calls whatever link is open. Register
''' calls test IsConnectedByLAN before IsConnectedByUSB2, so a device flagged for both is served
''' over LAN. With neither flag set they show a message box and return -3. A connect call must
''' succeed first because it sets or relies on those flags, and LAN_Disconnect clears the LAN flag
''' again.
''' </summary>
Public Class COM_DEV

  ''' <summary>
  ''' Both transport objects live as long as this instance and serve every device. Per-device LAN
  ''' state is kept in DeviceParams.lanDev, not here.
  ''' </summary>
  Dim USB2 As New COM_USB2
  Dim LAN As New COM_LAN

#Region "Utilities"

  Private Sub AddToLog(ByVal LogStr As String)
    'Via EPC_User_Interface.tblLog.AppendText wer kann auf den UI Thread zugreifen, COM_DEV hier 
    'greift auf zwei Threads zu
  End Sub

  Private Sub AddToDebugFile(ByVal filename As String, ByVal LogString As String)
  End Sub

#End Region

  ''' <summary>
  ''' Returns 0 when USB2.AppendList returns 0, otherwise -3. A driver exception is shown in a
  ''' message box and also ends in -3, because StatusUSB2 keeps its initial value. The caller's list
  ''' is touched only on success.
  ''' </summary>
  Function USB_CreateList(ByRef DevDesc As List(Of String)) As Integer
    USB_CreateList = -3

    Dim StatusUSB2 As Integer = -3
    Dim LocalDevDesc As New List(Of String)

    AddToDebugFile("comdebug.txt", " ")
    'add USB2 devices to list
    AddToDebugFile("comdebug.txt", "call USB2.AppendList")
    Try
      StatusUSB2 = USB2.AppendList(LocalDevDesc)
    Catch ex As Exception
      MsgBox("Can't access FT2 driver: " & vbCrLf & ex.Message)
    End Try

    AddToDebugFile("comdebug.txt", "StatusUSB2=" & StatusUSB2)

    If StatusUSB2 = 0 Then
      USB_CreateList = 0
      AddToDebugFile("comdebug.txt", "Copy DevList")
      ' DevDesc is ByRef, so the caller's variable now refers to the local list itself rather than
      ' receiving copied items.
      DevDesc = LocalDevDesc
      For Each s As String In DevDesc
        AddToDebugFile("comdebug.txt", s)
      Next
      AddToDebugFile("comdebug.txt", "End")
    Else
      AddToDebugFile("comdebug.txt", "Error: No List")
    End If

    AddToDebugFile("comdebug.txt", " ")

  End Function

  ''' <summary>
  ''' Returns the USB2 disconnect status as an Integer, or -3 when the USB2 flag is not set. The LAN
  ''' socket is not affected here.
  ''' </summary>
  Function USB_Disconnect(ByRef Dev As EPC_User_Interface.DeviceParams) As Integer
    Dim ftStatus As FTD2XX_NET.FTDI.FT_STATUS = -3
    USB_Disconnect = -3
    If Dev.IsConnectedByUSB2 Then
      ftStatus = USB2.Disconnect(Dev)
      USB_Disconnect = ftStatus
    End If
    If Dev.IsConnectedByUSB3 Then
    End If
  End Function

  ''' <summary>
  ''' IsConnectedByLAN is set only for a positive result. LAN.Connect returns 1 for an identified
  ''' device and 0 on every failure, and that value is passed back unchanged.
  ''' </summary>
  Function LAN_Connect(ByRef Dev As EPC_User_Interface.DeviceParams) As Integer
    AddToLog(Now.ToString)
    AddToLog("LAN_Connect to " & Dev.LastDeviceIP)

    Dim lanRes As Integer
    Dim strmsg As String = ""


    lanRes = LAN.Connect(Dev.lanDev, Dev.LastDeviceIP, strmsg)

    If lanRes > 0 Then
      AddToLog("Successfully connected to device.")
      Dev.IsConnectedByLAN = True
    Else
      AddToLog("Could not connect device.")
      AddToLog(strmsg)
    End If

    LAN_Connect = lanRes

  End Function

  ''' <summary>
  ''' IsConnectedByLAN is cleared whatever LAN.Disconnect reports, and the result is 1 in every
  ''' case. The collected error text is logged only when lanRes is 0, which happens when both
  ''' Shutdown and Close threw.
  ''' </summary>
  Function LAN_Disconnect(ByRef Dev As EPC_User_Interface.DeviceParams) As Integer
    AddToLog(Now.ToString)
    AddToLog("LAN_Disconnect. ")
    Dim lanRes As Integer
    Dim strmsg As String = ""
    lanRes = LAN.Disconnect(Dev.lanDev, strmsg)
    Dev.IsConnectedByLAN = False

    If lanRes = 0 Then
      AddToLog(strmsg)
    End If
    Return 1
  End Function

  ''' <summary>
  ''' Returns the FT_STATUS from USB2.Connect as an Integer. If the driver call throws, a message
  ''' box is shown and -3 is returned.
  ''' </summary>
  Function USB_Connect(ByRef Dev As EPC_User_Interface.DeviceParams, ByRef DevDescr As String) As Integer
    AddToDebugFile("comdebug.txt", "USB_Connect ")

    Dim ftStatus As FTD2XX_NET.FTDI.FT_STATUS = -3
    Try
      ftStatus = USB2.Connect(Dev, DevDescr)
    Catch ex As Exception
      MsgBox("Can't access FT2 driver: " & vbCrLf & ex.Message)
    End Try

    If (ftStatus <> FTD2XX_NET.FTDI.FT_STATUS.FT_OK) Then
    End If
    AddToDebugFile("comdebug.txt", "  connected to " & DevDescr)
    AddToDebugFile("comdebug.txt", "  ")
    USB_Connect = ftStatus
  End Function

  ''' <summary>
  ''' A LAN write returns 1 as soon as its five bytes are sent, with no reply checked. A USB2 write
  ''' returns whatever USB2.WriteRegister returns. -3 remains when no transport flag is set.
  ''' </summary>
  Function WriteRegister(ByRef LocalDev As EPC_User_Interface.DeviceParams, ByVal RegAddr As UInt16, ByVal RegData As UInt16) As Integer

    WriteRegister = -3
    If LocalDev.IsConnectedByLAN Then
      WriteRegister = LAN.WriteRegister(LocalDev.lanDev, RegAddr, RegData)
    ElseIf LocalDev.IsConnectedByUSB2 Then
      AddToDebugFile("comdebug.txt", "USB2.WriteRegister(" & LocalDev.LastDeviceDescr & ", " & RegAddr & ", " & RegData & ")")
      WriteRegister = USB2.WriteRegister(LocalDev, RegAddr, RegData)
      AddToDebugFile("comdebug.txt", "     ok")
    ElseIf LocalDev.IsConnectedByUSB3 Then
    Else
      MsgBox("Device not connected.")
    End If
  End Function

  ''' <summary>
  ''' Over LAN a read counts only when exactly two bytes arrive, and success is reported as 1, not
  ''' as the byte count. The steps escalate: read, read again, then close and reopen the socket to
  ''' LastDeviceIP and read once more. If that also fails, the socket is closed, IsConnectedByLAN is
  ''' cleared so later calls treat the device as disconnected, and -3 is returned. RegData is 0 when
  ''' fewer than two bytes arrived.
  ''' </summary>
  Function ReadRegister(ByRef LocalDev As EPC_User_Interface.DeviceParams, ByVal RegAddr As UInt16, ByRef RegData As UInt16) As Integer

    ReadRegister = -3
    If LocalDev.IsConnectedByLAN Then
      If LAN.ReadRegister(LocalDev.lanDev, RegAddr, RegData) = 2 Then
        ReadRegister = 1
      Else
        If LAN.ReadRegister(LocalDev.lanDev, RegAddr, RegData) = 2 Then
          ReadRegister = 1
        Else
          AddToLog("Error at LAN.ReadRegister. Try to reconnect")

          Dim packetlengthbytes As Integer
          Dim resstr As String = ""
          packetlengthbytes = LAN.Disconnect(LocalDev.lanDev, resstr)

          Dim connectres As Integer
          ' The reconnect result is not examined; the read that follows decides success.
          connectres = LAN.Connect(LocalDev.lanDev, LocalDev.LastDeviceIP, resstr)

          If LAN.ReadRegister(LocalDev.lanDev, RegAddr, RegData) = 2 Then
            ReadRegister = 1
            AddToLog("Reconnect succeeded.")
          Else
            packetlengthbytes = LAN.Disconnect(LocalDev.lanDev, resstr)
            AddToLog("Reconnect failed. End communication.")
            LocalDev.IsConnectedByLAN = False
            ReadRegister = -3
          End If
        End If
      End If
    ElseIf LocalDev.IsConnectedByUSB2 Then
      AddToDebugFile("comdebug.txt", "USB2.ReadRegister(" & LocalDev.LastDeviceDescr & ", " & RegAddr & ")")
      ReadRegister = USB2.ReadRegister(LocalDev, RegAddr, RegData)
      AddToDebugFile("comdebug.txt", "     ok, " & RegData)
    Else
      MsgBox("Device not connected.")
    End If
  End Function

  ''' <summary>
  ''' Over LAN the result is the received byte count, two per register, or 0 after the socket has
  ''' been closed for lack of reply. RegData is resized by the LAN code to match what arrived.
  ''' </summary>
  Function ReadRegister(ByRef LocalDev As EPC_User_Interface.DeviceParams, ByVal RegAddr() As UInt16, ByRef RegData() As UInt16) As Integer
    ReadRegister = -3
    If LocalDev.IsConnectedByLAN Then
      ReadRegister = LAN.ReadRegister(LocalDev, RegAddr, RegData)
    ElseIf LocalDev.IsConnectedByUSB2 Then
      ReadRegister = USB2.ReadRegister(LocalDev, RegAddr, RegData)
    Else
      MsgBox("Device not connected.")
    End If
  End Function

  ''' <summary>
  ''' Over LAN, RegData picks the FIFO selector and is not written to the device. BurstArr must
  ''' already hold RegStop - RegStart + 1 elements, because the LAN code fills it without resizing.
  ''' The result is 1 on success or -2 after all retries.
  ''' </summary>
  Function ReadRegisterBurst(ByRef LocalDev As EPC_User_Interface.DeviceParams, ByVal RegAddr As UInt16, ByVal RegStart As UInt16, ByVal RegStop As UInt16, ByVal RegData As UInt16, ByRef BurstArr() As UInt16) As Integer
    ReadRegisterBurst = -3
    If LocalDev.IsConnectedByLAN Then
      ReadRegisterBurst = LAN.ReadRegisterBurst(LocalDev, RegAddr, RegStart, RegStop, RegData, BurstArr)
    ElseIf LocalDev.IsConnectedByUSB2 Then
      ReadRegisterBurst = USB2.ReadRegisterBurst(LocalDev, RegAddr, RegStart, RegStop, RegData, BurstArr)
    Else
      MsgBox("Device not connected.")
    End If
  End Function

  'read register HighSpeed {0 ... 6655} 
  Function ReadRegisterFr(ByRef LocalDev As EPC_User_Interface.DeviceParams, ByVal BlockNr As UInt16, ByRef BurstArr() As Byte) As Integer

    ReadRegisterFr = -3
    If LocalDev.IsConnectedByLAN Then
      ReadRegisterFr = LAN.ReadRegisterFr(LocalDev, BlockNr, BurstArr)
    ElseIf LocalDev.IsConnectedByUSB2 Then
      ReadRegisterFr = USB2.ReadRegisterFr(LocalDev, BlockNr, BurstArr)
    Else
      MsgBox("Device not connected.")
    End If
  End Function

  'read register HighSpeed {0 ... 65535} 
  Function ReadRegisterHS(ByRef LocalDev As EPC_User_Interface.DeviceParams, ByVal StartAddr As UInt32, ByVal NumAddr As UInt16, ByRef BurstArr() As UInt16) As Integer

    ReadRegisterHS = -3
    If LocalDev.IsConnectedByLAN Then
      ReadRegisterHS = LAN.ReadRegisterHS(LocalDev, StartAddr, NumAddr, BurstArr)
    ElseIf LocalDev.IsConnectedByUSB2 Then
      ReadRegisterHS = USB2.ReadRegisterHS(LocalDev, StartAddr, NumAddr, BurstArr)
    Else
      MsgBox("Device not connected:")
    End If

  End Function
End Class
