' Stand-in for FTDI's D2XX unit over FTD2XX.DLL, a Windows USB driver that can't be had here.
' It is the USB-serial cable to the EPC device stand-in: the serial stream runs over TCP to the
' address in the setting EPC_USB_UNIT (an environment variable, by default 127.0.0.1:5026, this
' machine). On connecting, the unit sends its USB description and a CR. Only the members the main
' form calls are here.
Imports System.Net.Sockets

Public Module D2XX_Unit_NET
    Public Const FT_OK As Integer = 0
    Private Const FT_INVALID_HANDLE As Integer = 1
    Private Const FT_DEVICE_NOT_FOUND As Integer = 2
    Private Const FT_IO_ERROR As Integer = 4
    Public Const FT_OPEN_BY_DESCRIPTION As Integer = 2
    Public Const FT_PURGE_RX As Integer = 1
    Public Const FT_PURGE_TX As Integer = 2
    Public Const FT_BAUD_230400 As Integer = 230400
    Public Const FT_DATA_BITS_8 As Integer = 8
    Public Const FT_STOP_BITS_1 As Integer = 0
    Public Const FT_PARITY_NONE As Integer = 0
    Public Const FT_FLOW_RTS_CTS As Integer = &H100

    Public FT_Status As Integer
    Public FT_Handle As Integer
    Public FT_Description As String
    Public FT_RxQ_Bytes As Integer

    Private Cable As TcpClient
    Private Listed As String

    ''' <summary>
    ''' Connects to the unit and reads the description it announces; Nothing when it is unreachable.
    ''' </summary>
    Private Function Plug(ByRef Description As String) As TcpClient
        Dim Address() As String = If(Environment.GetEnvironmentVariable("EPC_USB_UNIT"), "127.0.0.1:5026").Split(":"c)
        Try
            Dim Client As New TcpClient With {.NoDelay = True, .ReceiveTimeout = 2000}
            Client.Connect(Address(0), CInt(Address(1)))
            Description = ""
            Dim B As Integer = Client.GetStream().ReadByte()
            Do While B >= 32
                Description &= Chr(B)
                B = Client.GetStream().ReadByte()
            Loop
            Return Client
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function Opened(ByVal Handle As Integer) As Integer
        Return If(Cable IsNot Nothing And Handle = 1, FT_OK, FT_INVALID_HANDLE)
    End Function

    Private Function Take(ByVal Count As Integer) As Byte()
        Dim Bytes(Count - 1) As Byte
        Dim Got As Integer = 0
        Do While Got < Count
            Got += Cable.GetStream().Read(Bytes, Got, Count - Got)
        Loop
        Return Bytes
    End Function

    ''' <summary>
    ''' At most one device is ever counted here, unlike the real driver, which counts each one
    ''' attached.
    ''' </summary>
    Public Function FT_GetNumberOfDevices(ByRef NumDevs As Integer, ByVal Buffer As String, ByVal Flags As Integer) As Integer
        Dim Client As TcpClient = Plug(Listed)
        NumDevs = If(Client Is Nothing, 0, 1)
        If Client IsNot Nothing Then Client.Close()
        Return FT_OK
    End Function

    Public Function FT_GetDeviceString(ByVal Index As Integer, ByRef Buffer As String, ByVal Flags As Integer) As Integer
        If Index <> 0 Or Listed Is Nothing Then Return FT_DEVICE_NOT_FOUND
        Buffer = Listed & Chr(0)
        Return FT_OK
    End Function

    Public Function FT_OpenByDescription(ByVal Description As String, ByVal Flags As Integer, ByRef Handle As Integer) As Integer
        Dim Announced As String = Nothing
        Cable = Plug(Announced)
        If Cable Is Nothing OrElse Announced <> Description Then
            If Cable IsNot Nothing Then Cable.Close()
            Cable = Nothing
            Return FT_DEVICE_NOT_FOUND
        End If
        Handle = 1
        Return FT_OK
    End Function

    Public Function FT_Close(ByVal Handle As Integer) As Integer
        If Opened(Handle) <> FT_OK Then Return FT_INVALID_HANDLE
        Cable.Close()
        Cable = Nothing
        Return FT_OK
    End Function

    ''' <summary>
    ''' Only the handle is checked here; the real driver also resets the device.
    ''' </summary>
    Public Function FT_ResetDevice(ByVal Handle As Integer) As Integer
        Return Opened(Handle)
    End Function

    ''' <summary>
    ''' Only a receive purge does anything here; the real driver also empties its transmit buffer
    ''' when FT_PURGE_TX is set.
    ''' </summary>
    Public Function FT_Purge(ByVal Handle As Integer, ByVal Mask As Integer) As Integer
        If Opened(Handle) = FT_OK And (Mask And FT_PURGE_RX) <> 0 Then Take(Cable.Available)
        Return Opened(Handle)
    End Function

    ''' <summary>
    ''' The rate is ignored here, as are the line, flow, RTS, DTR and latency settings below; the
    ''' real driver applies each of them to the device.
    ''' </summary>
    Public Function FT_SetBaudRate(ByVal Handle As Integer, ByVal BaudRate As Integer) As Integer
        Return Opened(Handle)
    End Function

    Public Function FT_SetDataCharacteristics(ByVal Handle As Integer, ByVal WordLength As Integer, ByVal StopBits As Integer, ByVal Parity As Integer) As Integer
        Return Opened(Handle)
    End Function

    Public Function FT_SetFlowControl(ByVal Handle As Integer, ByVal FlowControl As Integer, ByVal Xon As Byte, ByVal Xoff As Byte) As Integer
        Return Opened(Handle)
    End Function

    Public Function FT_SetRts(ByVal Handle As Integer) As Integer
        Return Opened(Handle)
    End Function

    Public Function FT_SetDtr(ByVal Handle As Integer) As Integer
        Return Opened(Handle)
    End Function

    Public Function FT_SetLatencyTimer(ByVal Handle As Integer, ByVal Timer As Byte) As Integer
        Return Opened(Handle)
    End Function

    Public Function FT_Write_String(ByVal Handle As Integer, ByVal Data As String, ByVal Count As Integer, ByRef Written As Integer) As Integer
        If Opened(Handle) <> FT_OK Then Return FT_INVALID_HANDLE
        Try
            Cable.GetStream().Write(Text.Encoding.ASCII.GetBytes(Data.Substring(0, Count)), 0, Count)
            Written = Count
            Return FT_OK
        Catch ex As Exception
            Return FT_IO_ERROR
        End Try
    End Function

    Public Function FT_GetQueueStatus(ByVal Handle As Integer, ByRef RxBytes As Integer) As Integer
        If Opened(Handle) <> FT_OK Then Return FT_INVALID_HANDLE
        RxBytes = Cable.Available
        Return FT_OK
    End Function

    ''' <summary>
    ''' Like the driver filling a caller's buffer, the first Count characters are replaced and the
    ''' buffer keeps its length.
    ''' </summary>
    Public Function FT_Read_String(ByVal Handle As Integer, ByRef Buffer As String, ByVal Count As Integer, ByRef Returned As Integer) As Integer
        If Opened(Handle) <> FT_OK Then Return FT_INVALID_HANDLE
        Buffer = Text.Encoding.ASCII.GetString(Take(Count)) & Mid(Buffer, Count + 1)
        Returned = Count
        Return FT_OK
    End Function

    ''' <summary>
    ''' Reads Count bytes into 16-bit words, low byte first, as they lie in the caller's memory.
    ''' </summary>
    Public Function FT_Read_Words(ByVal Handle As Integer, ByVal Words() As UInt16, ByVal Count As Integer, ByRef Returned As Integer) As Integer
        If Opened(Handle) <> FT_OK Then Return FT_INVALID_HANDLE
        Dim Bytes() As Byte = Take(Count)
        Buffer.BlockCopy(Bytes, 0, Words, 0, Count)
        Returned = Count
        Return FT_OK
    End Function

    Public Sub Sleep(ByVal Milliseconds As Integer)
        Threading.Thread.Sleep(Milliseconds)
    End Sub
End Module
