' Runs a Windows Forms control panel for a device reached either over USB, through the D2XX
' driver, or over TCP, and keeps the form and the device's registers in step. The connect routines
' set IsConnectedByUSB or IsConnectedByLAN. ReadRegister and WriteRegister use those flags to send
' either hex text commands over USB or binary frames over the socket. After a connect, BGW_Init
' reads identity, capability and network registers once, and its completion handler enables the
' controls and starts Timer1, which launches the BGW poll every 100 ms whenever the previous poll
' has finished. Apart from the module reset button, the control handlers only change GUI_ copies
' or set one-shot flags; the poll does the register writes, runs queued jobs such as the diagnosis
' file and histogram readout, and its completion handler pushes device values back into the
' controls. Long jobs report through shared Progress fields, which Transfer_Timer and
' Histogram_Timer display on the window's thread.
Imports System.Net
Imports System.Net.Sockets
Imports System.ComponentModel

Public Class EPC_User_Interface
    Public SoftwareVersion As String = "1.0.6.5"

    'Variables for connection over USB or LAN. 
    Private IsConnectedByLAN As Boolean = False 'Type of connection to EPC.
    ''' <summary>
    ''' ReadRegister and WriteRegister test this flag before IsConnectedByLAN, so USB is used if
    ''' both are set; clearing it first in USB_Disconnect makes later register calls return 0
    ''' instead of touching the closed handle.
    ''' </summary>
    Private IsConnectedByUSB As Boolean = False
    ''' <summary>
    ''' Replaced by a new Socket on every LAN_Connect and is Nothing before the first one, which is
    ''' why every Shutdown and Close on it is wrapped in Try.
    ''' </summary>
    Private TcpSocket As Socket 'Socket used for connection to EPC over LAN.
    Private SpaceCount As Byte = 0
    Private LookUpTable As String = "0123456789ABCDEF"
    Private AscLookUpArray() As Byte = {48, 49, 50, 51, 52, 53, 54, 55, 56, 57, 65, 66, 67, 68, 69, 70}

    Private RXArray(2047) As Char
    Private RXInteger As Integer
    Private RXNewInteger As Integer
    Private RXCnt As Integer

    Private EPCEnable As Boolean = False
    Private IntensityBarActive As Boolean = False
    Private ReadErrorOccured As Boolean = False

    'Variables for Device Information.
    Private Module_Type As String
    Private Serial_Number As String

    ''' <summary>
    ''' Read from register 16 by BGW_Init; its four hex nibbles, highest first, become the dotted
    ''' version text, and the completion handler compares the raw value against thresholds such as
    ''' &amp;H1040 and &amp;H1061.
    ''' </summary>
    Private EPC_FirmwareVersion As UInt16
    ''' <summary>
    ''' Bit fields used by BGW_Init_RunWorkerCompleted: bits 0-2 must equal 3 for the phase
    ''' controls, bits 3-4 must be nonzero for the optical switch box, and bits 5-7 give the number
    ''' of detection modes.
    ''' </summary>
    Private EPC_Capabilities As UInt16  '"CAPABILITIES"
    Private Firmware_Version_String As String
    Private LiNbO3_Device As String

    Private System_Filename As String

    ''' <summary>
    ''' Every setting below comes as a GUI_ copy, changed by the form's handlers, and an EPC_ copy,
    ''' holding the last value known to be on the device; BGW_DoWork compares the two to decide
    ''' whether to write or to adopt.
    ''' </summary>
    Private GUI_Control_Gain As UInt16 = 0
    Private EPC_Control_Gain As UInt16 = 0
    Private GUI_Phase_Control_Gain As UInt16 = 0
    Private EPC_Phase_Control_Gain As UInt16 = 0
    Private GUI_Control_Speed As Integer = 0
    Private EPC_Control_Speed As Integer = 0
    Private GUI_Dither_Amplitude As UInt16 = 0
    Private EPC_Dither_Amplitude As UInt16 = 0
    Private GUI_Signal_Delay As UInt16 = 0
    Private GUI_Phase_Delay As UInt16 = 0
    Private EPC_Signal_Delay As UInt16 = 0
    Private EPC_Phase_Delay As UInt16 = 0
    Private GUI_Control_Enable As Byte = 0
    Private EPC_Control_Enable As Byte = 0
    Private GUI_Control_Maximize As Byte = 0
    Private EPC_Control_Maximize As Byte = 0
    ''' <summary>
    ''' Raw feedback word from register 64, refreshed by each successful poll and scaled against
    ''' 32768 for the intensity bar.
    ''' </summary>
    Private Feedback_Sample As Integer = 0
    ''' <summary>
    ''' Photo currents from registers 48 and 49; the completion handler only shows values below
    ''' 4096.
    ''' </summary>
    Private PhotoCurrent1 As UInt16 = 0
    Private PhotoCurrent2 As UInt16 = 0
    ''' <summary>
    ''' One-shot request flags: a button sets 1, and the next poll clears the flag and performs the
    ''' matching register write, so a request made while no link is open is still pending when
    ''' polling resumes.
    ''' </summary>
    Private Swap_Channels As Integer = 0
    Private Module_Reset As Integer = 0
    Private Restore_Defaults As Integer = 0
    Public Save_On_Board As Integer = 0
    Private Load_From_Board As Integer = 0
    ''' <summary>
    ''' Detector mode, kept in bits 0-1 of register 8.
    ''' </summary>
    Private GUI_DetectorSW As UInt16 = 0
    Private EPC_DetectorSW As UInt16 = 0
    ''' <summary>
    ''' Holds either 0 or &amp;H100, set by the checkbox or masked from register 8, so it can be
    ''' added straight to the detector mode when register 8 is written.
    ''' </summary>
    Private GUI_OpticalSW As UInt16 = 0
    Private EPC_OpticalSW As UInt16 = 0
    ''' <summary>
    ''' Set once firmware is &amp;H1040 or newer; Histogramload then uses ReadRegisterBurst on USB
    ''' instead of three single reads per bin.
    ''' </summary>
    Private EPC_SupportBurstTransfer As Boolean = False
    ''' <summary>
    ''' Set by the diagnosis menu item and consumed by the next poll, which runs
    ''' Create_Diagnosis_File inside its own pass.
    ''' </summary>
    Private Trigger_Save_Diagnosis_File As Byte = 0
    ''' <summary>
    ''' Recording time in whole seconds, compared with HistogramProgressCounter by Histogram_Timer.
    ''' </summary>
    Private Histogram_Duration As Integer = 0
    ''' <summary>
    ''' Written to register 274 by the poll just before the histogram start pulse.
    ''' </summary>
    Public Histogram_Offset_FPGA As Integer = 0
    Private Trigger_Histogram_Recording As Byte = 0
    Private Trigger_Histogram_Stop As Byte = 0
    ''' <summary>
    ''' Seconds elapsed since recording started, one step per Histogram_Timer tick.
    ''' </summary>
    Private HistogramProgressCounter As Integer = 0
    ''' <summary>
    ''' One entry per bin for 1024 bins; each combines three 16-bit words into up to 48 bits, which
    ''' is why Long is used.
    ''' </summary>
    Private HistogramDataArray(1023) As Long

    Private Const MINCONTROLGAIN As Integer = 10
    Private Const MAXCONTROLGAIN As Integer = 999
    Private Const MINCONTROLSPEED As Integer = 0
    Private Const MAXCONTROLSPEED As Integer = 17
    Private Const MINDITHERAMPLITUDE As Integer = 1
    Private Const MAXDITHERAMPLITUDE As Integer = 7
    Private Const MINSIGNALDELAY As Integer = 20
    Private Const MAXSIGNALDELAY As Integer = 100

    ''' <summary>
    ''' Shared between a worker that performs a long read and the timers on the window's thread.
    ''' Progress is a percentage from 0 to 100, and Progress_Current out of Progress_Max is a
    ''' one-based address count.
    ''' </summary>
    Private Progress As Integer = 0
    Private Progress_Current As Integer = 0
    Private Progress_Max As Integer = 0
    ''' <summary>
    ''' Set by the poll after a diagnosis or histogram file has been written; Transfer_Timer then
    ''' closes the progress form and resets the flag.
    ''' </summary>
    Private Transfer_Complete As Boolean = False
    Private GUI_Initialize As Byte = 0
    ''' <summary>
    ''' Starts True; when register 37 reads &amp;HFFFF the poll clears it, and from then on phase
    ''' gain and phase delay are neither read nor written and their controls are disabled on each
    ''' completion.
    ''' </summary>
    Private EN_3DOF As Boolean = True

    'Register Address Definitions
    Private Const RegControlEnable As Integer = 1
    ''' <summary>
    ''' Register numbers as used by both transports: USB formats an address as three hex digits, LAN
    ''' sends it as a high byte and a low byte.
    ''' </summary>
    Private Const RegFeedbackSample As Integer = 64
    Private Const RegModuleReset As Integer = 3
    Private Const RegSwapChannels As Integer = 2
    Private Const RegMaximizeFeedback As Integer = 4
    Private Const RegDetectorSW1 As Integer = 8
    Private Const RegDetectorSW2 As Integer = 9
    Private Const RegControlSpeed As Integer = 32
    Private Const RegDitherAmplitude As Integer = 33
    Private Const RegControlGain As Integer = 34
    Private Const RegPhaseControlGain As Integer = 37
    Private Const RegErrorSignalDelay As Integer = 35
    Private Const RegPhaseErrorDelay As Integer = 36
    ''' <summary>
    ''' First of sixteen registers, 96 to 111, each holding two characters of the module name with
    ''' the high byte first.
    ''' </summary>
    Private Const RegModuleType As Integer = 96
    Private Const RegSerialNumber As Integer = 23
    Private Const RegFirmwareVersion As Integer = 16
    Private Const RegLiNbO3Device As Integer = 21
    ''' <summary>
    ''' Histogram access is indirect: a bin index, plus &amp;H4000 or &amp;H8000 for the middle and
    ''' upper 16 bits, is written to 263 and the word is then read from 305.
    ''' </summary>
    Private Const HistogramAddrReg As Integer = 263
    Private Const HistogramDataReg As Integer = 305
    Private Const HistogramOffsetReg As Integer = 274
    ''' <summary>
    ''' The poll writes 4, 1 or 2 here for the restore-defaults, save-on-board and load-from-board
    ''' requests respectively.
    ''' </summary>
    Private Const RegBoardMemory As Integer = 80
    Private Const RegHistogramStop As Integer = 273
    Private Const RegHistogramStart As Integer = 272

    Private RegAddr As Integer
    Private RegData As Integer
    ''' <summary>
    ''' Updated at each step of the Load handler; the Application.DoEvents call after each update
    ''' lets pending window messages run.
    ''' </summary>
    Public Load_Status As String = "Initialize..."

    ''' <summary>
    ''' BGW runs the periodic poll, BGW2 performs a single register write from a WorkerArgs
    ''' argument, and BGW_Init reads the device once after connecting; all three run their DoWork on
    ''' pool threads.
    ''' </summary>
    Private WithEvents BGW As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
    Private WithEvents BGW2 As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
    Private WithEvents BGW_Init As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}

    Private myWrapper As New WorkerArgs
    ''' <summary>
    ''' Holds device defaults until BGW_Init overwrites them with registers 331 to 345; the poll
    ''' writes the address, gateway and mask index back when WriteLANSettings is set.
    ''' </summary>
    Public LANSettings As New LANSettingsClass
    ''' <summary>
    ''' One-shot flag: the next poll writes the nine network registers and clears it.
    ''' </summary>
    Public WriteLANSettings As Boolean = False

    ''' <summary>
    ''' Fills the device list and primes the setting copies but does not connect directly; setting
    ''' ComPortsBox.SelectedIndex raises SelectedIndexChanged, which runs ConnectUsbDeviceButton, so
    ''' index 1 connects and index 0 only closes the drop-down.
    ''' </summary>
    Private Sub EPC_User_InterfaceLoad(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim NumberOfDevices As Integer
        Dim TmpStr As String


        Dim Count As Integer
        Dim COMString As String
        COMString = Chr(0)

        Load_Status = "Looking for driver..."
        Application.DoEvents()

        ' Without the driver library at this fixed path the form closes at once, before any D2XX
        ' call is made.
        If Not My.Computer.FileSystem.FileExists("C:\WINDOWS\System32\FTD2XX.DLL") Then
            MsgBox("ERROR: Driver not installed or device not connected.")
            Me.Close()
            Exit Sub
        End If

        Load_Status = "Get number of devices..."
        Application.DoEvents()

        ' The driver's status is kept in the shared D2XX_Unit_NET.FT_Status; if counting fails,
        ' the list stays empty and none of the priming below runs.
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetNumberOfDevices(NumberOfDevices, COMString, Int32.MinValue)

        If (D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OK) Then
            Load_Status = "Looking for compatible devices..."
            Application.DoEvents()
            ' Index 0 is a placeholder; selecting it anywhere else in the form acts as a USB
            ' disconnect, because its text lacks a device prefix.
            ComPortsBox.Items.Add("Please select device...")

            For Count = 1 To NumberOfDevices
                ' The driver fills a 64-character buffer for the zero-based device index Count -
                ' 1, and the description is taken as the text before the first Chr(0).
                TmpStr = Space(64)
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_GetDeviceString(Count - 1, TmpStr, &H40000002)

                If (D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OK) Then
                    D2XX_Unit_NET.FT_Description = Strings.Left(TmpStr, InStr(1, TmpStr, Chr(0)) - 1)
                    ' Only descriptions starting with "EPC" or "EPX" are offered, and
                    ' ConnectUsbDeviceButton applies the same prefix test before opening.
                    If (D2XX_Unit_NET.FT_Description.StartsWith("EPC") Or D2XX_Unit_NET.FT_Description.StartsWith("EPX")) Then
                        ComPortsBox.Items.Add(D2XX_Unit_NET.FT_Description)
                    End If
                End If
            Next

            ComPortsBox.Text = "Please select device..."

            TextBoxLanDevice.Text = My.Settings.LastIpAddress
            RadioButtonLanDevice.Enabled = True


            ' A LAN preference only checks the radio button; the actual LAN connect waits for the
            ' Connect button.
            If My.Settings.LastConnectedByLAN Then
                RadioButtonLanDevice.Checked = True
            Else
                ' A count of 2 means the placeholder plus exactly one matching device, which is
                ' selected and therefore connected automatically.
                If ComPortsBox.Items.Count = 2 Then
                    Load_Status = "Auto-select device..."
                    ComPortsBox.SelectedIndex = 1
                Else
                    ComPortsBox.SelectedIndex = 0
                End If
            End If

            ' Stays disabled until BGW_Init_RunWorkerCompleted runs, so the handlers cannot change
            ' GUI_ copies before the device has been read.
            GroupBoxControls.Enabled = False

            ' GUI and EPC copies get the same starting value, so the first poll sees no pending
            ' user change and adopts whatever the device reports instead of overwriting it.
            GUI_Control_Gain = CType(NumericUpDownControlGain.Value, UInt16)
            GUI_Phase_Control_Gain = CType(NumericUpDownPhaseControlGain.Value, UInt16)
            EPC_Control_Gain = CType(NumericUpDownControlGain.Value, UInt16)
            EPC_Phase_Control_Gain = CType(NumericUpDownPhaseControlGain.Value, UInt16)

            GUI_Dither_Amplitude = CType(NumericUpDownDitherAmplitude.Value, UInt16)
            EPC_Dither_Amplitude = CType(NumericUpDownDitherAmplitude.Value, UInt16)

            GUI_Signal_Delay = CType(NumericUpDownErrorSignalDelay.Value, UInt16)
            GUI_Phase_Delay = CType(NumericUpDownErrorSignalDelay.Value, UInt16)
            EPC_Signal_Delay = CType(NumericUpDownErrorSignalDelay.Value, UInt16)
            EPC_Phase_Delay = CType(NumericUpDownErrorSignalDelay.Value, UInt16)

            GUI_Control_Speed = CType(NumericUpDownControlSpeed.Value, Int32)
            EPC_Control_Speed = CType(NumericUpDownControlSpeed.Value, Int32)
        End If
    End Sub
    ''' <summary>
    ''' Clears the USB flag first, waits 500 ms, then calls FT_Close until it returns 0, at most 11
    ''' times since the loop stops once Count exceeds 10.
    ''' </summary>
    Private Sub USB_Disconnect()
        Dim Status As Integer = -2

        Const MAXCOUNT As Integer = 10

        IsConnectedByUSB = False
        D2XX_Unit_NET.Sleep(500)

        Dim Count As Integer = 0
        Do
            Status = D2XX_Unit_NET.FT_Close(D2XX_Unit_NET.FT_Handle)
            Count = Count + 1
        Loop Until Status = 0 Or Count > MAXCOUNT

        USBDescriptor.Text = "Status: Not Connected"
    End Sub
    ''' <summary>
    ''' Each D2XX setup step runs only if the previous one returned FT_OK, and the first failure
    ''' ends the chain. The port is set to 230400 baud, 8N1, RTS/CTS flow control, with the latency
    ''' timer at 2 ms. Returns FT_OK only if every step succeeded; otherwise -1 is returned, and a
    ''' device that opened is closed again.
    ''' </summary>
    Private Function USB_Connect() As Integer
        Dim Status As Integer = -1

        ' Opens by FT_Description, which ConnectUsbDeviceButton has just set from the selected
        ' list text.
        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OpenByDescription(D2XX_Unit_NET.FT_Description, D2XX_Unit_NET.FT_OPEN_BY_DESCRIPTION, D2XX_Unit_NET.FT_Handle)
        If (D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK) Then
            ' ConnectUsbDeviceButton shows its own message for any failure, so an open failure
            ' produces two messages.
            MsgBox("Failed to open device.")

        Else
            D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_ResetDevice(D2XX_Unit_NET.FT_Handle)

            If (D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OK) Then
                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_Purge(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_PURGE_RX Or D2XX_Unit_NET.FT_PURGE_TX)

                If (D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OK) Then
                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetBaudRate(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_BAUD_230400)

                    If (D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OK) Then
                        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetDataCharacteristics(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_DATA_BITS_8, D2XX_Unit_NET.FT_STOP_BITS_1, D2XX_Unit_NET.FT_PARITY_NONE)

                        If (D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OK) Then
                            D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetFlowControl(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_FLOW_RTS_CTS, 0, 0)

                            If (D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OK) Then
                                D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetRts(D2XX_Unit_NET.FT_Handle)

                                If (D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OK) Then
                                    D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetDtr(D2XX_Unit_NET.FT_Handle)

                                    If (D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_OK) Then
                                        D2XX_Unit_NET.FT_Status = D2XX_Unit_NET.FT_SetLatencyTimer(D2XX_Unit_NET.FT_Handle, 2)
                                        If (D2XX_Unit_NET.FT_Status <> D2XX_Unit_NET.FT_OK) Then
                                            MsgBox("FT_SetLatencyTimer ERROR")
                                        Else
                                            IsConnectedByUSB = True
                                            Status = D2XX_Unit_NET.FT_Status
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            If Status <> D2XX_Unit_NET.FT_OK Then D2XX_Unit_NET.FT_Close(D2XX_Unit_NET.FT_Handle)
        End If

        USB_Connect = Status
    End Function
    ''' <summary>
    ''' Returns 1 on success and -1 on any failure. The socket uses port 5025, a 2 s connect wait
    ''' and 4 s send/receive timeouts. Shutdown and Close are wrapped because TcpSocket is Nothing
    ''' before the first connect or may already be closed.
    ''' </summary>
    Private Function LAN_Connect(ByVal IP_Address As String)
        'Connect to device over Ethernet. 

        LAN_Connect = -1

        'Close any old TCP connections
        Try
            TcpSocket.Shutdown(SocketShutdown.Both)
        Catch ex As Exception

        End Try

        Try
            TcpSocket.Close()
        Catch ex As Exception

        End Try

        TcpSocket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
        Dim Address As IPAddress = Nothing
        Me.Cursor = Cursors.WaitCursor
        ' A bad address short-circuits before BeginConnect; otherwise the attempt gets 2000 ms,
        ' and a WaitOne result of False is treated as failure.
        If Not IPAddress.TryParse(IP_Address, Address) OrElse TcpSocket.BeginConnect(New IPEndPoint(Address, 5025), Nothing, Nothing).AsyncWaitHandle.WaitOne(2000, False) = False Then
            Me.Cursor = Cursors.Default
            MsgBox("TCP Connection to " + IP_Address + " failed.")
            Exit Function
        End If

        TcpSocket.ReceiveTimeout = 4000
        TcpSocket.SendTimeout = 4000

        If TcpSocket.Handle = 0 Then
            MsgBox(0)
        End If

        Dim ReadCommandBytes(35) As Byte
        Dim ReceivedBytes(33) As Byte
        Dim RegValue As Integer

        ' A single-register read of register 23 goes out first; its answer lands in ReceivedBytes
        ' and is overwritten by the next request.
        ReadCommandBytes = New Byte() {82, 0, RegSerialNumber}
        ReadRegisterLAN_RAW(ReadCommandBytes, ReceivedBytes)

        'Read Module_Type.
        ReadCommandBytes = New Byte() {77, 16, 0, 96, 0, 97, 0, 98, 0, 99, 0, 100, 0, 101, 0, 102, 0, 103, 0, 104, 0, 105, 0, 106, 0, 107, 0, 108, 0, 109, 0, 110, 0, 111}

        ' Multi-read frame: 77, a count of 16, then the addresses 96 to 111 as zero high bytes and
        ' low bytes. A full reply has 2 + 4 × 16 = 66 bytes, so RegValue is 33; anything below 32
        ' counts as no answer.
        RegValue = ReadRegisterLAN_RAW(ReadCommandBytes, ReceivedBytes)
        Me.Cursor = Cursors.Default

        If (RegValue < 32) Then
            MsgBox("Cannot read from Device")
            Exit Function
        End If

        ' The first 32 bytes hold the module name, two characters per register with the high byte
        ' first, so the prefix test sees the name directly.
        Dim ModuleId As String = New System.Text.ASCIIEncoding().GetString(ReceivedBytes)

        If (ModuleId.StartsWith("EPC") Or ModuleId.StartsWith("EPX")) Then
            ' Register 91 is read before the connection is marked; ReceivedBytes is not examined
            ' afterwards.
            ReadCommandBytes = New Byte() {82, 0, 91}

            ReadRegisterLAN_RAW(ReadCommandBytes, ReceivedBytes)

            ' Only this branch sets IsConnectedByLAN; starting BGW_Init, and through it Timer1, is
            ' left to ButtonLanDeviceConnectClick.
            IsConnectedByLAN = True
            LabelModuleType.Text = "Status: Connected"
            ButtonLanDeviceConnect.Enabled = False
            LAN_Connect = 1
        Else
            MsgBox("Device is not an EPC/EPX")
        End If
    End Function

    Private Sub EPC_User_Interface_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Stops new polls from being started while the form closes.
        Timer1.Stop()
    End Sub

    ''' <summary>
    ''' Runs once on a worker thread after a connect and only fills fields;
    ''' BGW_Init_RunWorkerCompleted applies them to the form on the window's thread and starts
    ''' polling.
    ''' </summary>
    Private Sub BGW_Init_DoWork(sender As Object, e As DoWorkEventArgs) Handles BGW_Init.DoWork
        Dim ReceivedData As UInt16
        Dim ReceivedHighWord As UInt32
        Dim ReceivedLowWord As UInt32
        Dim ReceivedHarmonicsData As UInt16
        Module_Type = ""

        ' Reads from register 111 down to 96 and inserts the low character, then the high
        ' character, at the front, so the finished string follows ascending register order with
        ' each register's high byte first.
        For i = 0 To 15
            ReadRegister(RegModuleType + 15 - i, ReceivedData)
            Module_Type = Module_Type.Insert(0, Chr(ReceivedData And &HFF))
            Module_Type = Module_Type.Insert(0, Chr(ReceivedData >> 8 And &HFF))
        Next
        ' Unused name positions are padded with spaces, which are trimmed here.
        Module_Type = Module_Type.TrimEnd(" "c)

        ReadRegister(RegSerialNumber, ReceivedData)
        ' Five-digit zero padding: a register value of 42 becomes "S/N 00042".
        Serial_Number = Format(ReceivedData, "00000")
        Serial_Number = Serial_Number.Insert(0, "S/N ")

        ReadRegister(RegFirmwareVersion, EPC_FirmwareVersion)
        Firmware_Version_String = EPC_FirmwareVersion And &HF
        Firmware_Version_String = Firmware_Version_String.Insert(0, ".")
        Firmware_Version_String = Firmware_Version_String.Insert(0, EPC_FirmwareVersion >> 4 And &HF)
        Firmware_Version_String = Firmware_Version_String.Insert(0, ".")
        Firmware_Version_String = Firmware_Version_String.Insert(0, EPC_FirmwareVersion >> 8 And &HF)
        Firmware_Version_String = Firmware_Version_String.Insert(0, ".")
        Firmware_Version_String = Firmware_Version_String.Insert(0, EPC_FirmwareVersion >> 12 And &HF)
        Firmware_Version_String = Firmware_Version_String.Insert(0, "Firmware Version: ")

        ReadRegister(RegLiNbO3Device, ReceivedHighWord)
        ReadRegister(RegLiNbO3Device + 1, ReceivedLowWord)
        ' The two words form one 32-bit number shown in decimal, e.g. high word 1 and low word 2
        ' give 65538 and "Device 65538".
        LiNbO3_Device = ((ReceivedHighWord << 16) + ReceivedLowWord)
        LiNbO3_Device = LiNbO3_Device.Insert(0, "Device ")

        'Harmonics detection controls.
        ReadRegister(RegHarmonicsDetectionEnable, ReceivedHarmonicsData)
        ' A value below 8 can only have bits 0-2 set, and those three bits map to detection
        ' enable, BNC output and selection; e.g. 5 gives enable 1, BNC 0, selection 1. Any other
        ' value leaves Harmonics_Detection_Possible at 0, and the menu item refuses.
        If ReceivedHarmonicsData < 8 Then
            Harmonics_Detection_Possible = 1
            GUI_Harmonics_Detection_Enable = ReceivedHarmonicsData And 1
            GUI_BNC_Output_Enable = (ReceivedHarmonicsData >> 1) And 1
            GUI_Harmonics_Selection234 = (ReceivedHarmonicsData >> 2) And 1

            ReadRegister(RegHarmonicsExtWeight0, ReceivedHarmonicsData)
            GUI_Harmonics_Ext_Weight0 = ReceivedHarmonicsData
            ReadRegister(RegHarmonicsExtWeight1, ReceivedHarmonicsData)
            GUI_Harmonics_Ext_Weight1 = ReceivedHarmonicsData
            ReadRegister(RegHarmonicsExtWeight2, ReceivedHarmonicsData)
            GUI_Harmonics_Ext_Weight2 = ReceivedHarmonicsData
        End If

        'Read capabilities.
        ReadRegister(24, EPC_Capabilities)

        'Read Network Configuration Parameters. 
        ReadRegister(331, ReceivedData)
        ' Registers 331 to 334 hold the IP address, 335 to 338 the gateway, 339 the mask index and
        ' 340 to 345 the MAC address, one byte per register; only the low byte of each word is
        ' kept.
        LANSettings.IP_Addr(0) = ReceivedData And &HFF
        ReadRegister(332, ReceivedData)
        LANSettings.IP_Addr(1) = ReceivedData And &HFF
        ReadRegister(333, ReceivedData)
        LANSettings.IP_Addr(2) = ReceivedData And &HFF
        ReadRegister(334, ReceivedData)
        LANSettings.IP_Addr(3) = ReceivedData And &HFF
        ReadRegister(335, ReceivedData)
        LANSettings.Gateway(0) = ReceivedData And &HFF
        ReadRegister(336, ReceivedData)
        LANSettings.Gateway(1) = ReceivedData And &HFF
        ReadRegister(337, ReceivedData)
        LANSettings.Gateway(2) = ReceivedData And &HFF
        ReadRegister(338, ReceivedData)
        LANSettings.Gateway(3) = ReceivedData And &HFF
        ReadRegister(339, ReceivedData)
        LANSettings.Subnetmaskindex = ReceivedData And &HFF

        ReadRegister(340, ReceivedData) 'Byte0=LSB. 
        LANSettings.MACAddr(0) = ReceivedData And &HFF
        ReadRegister(341, ReceivedData)
        LANSettings.MACAddr(1) = ReceivedData And &HFF
        ReadRegister(342, ReceivedData)
        LANSettings.MACAddr(2) = ReceivedData And &HFF
        ReadRegister(343, ReceivedData)
        LANSettings.MACAddr(3) = ReceivedData And &HFF
        ReadRegister(344, ReceivedData)
        LANSettings.MACAddr(4) = ReceivedData And &HFF
        ReadRegister(345, ReceivedData)
        LANSettings.MACAddr(5) = ReceivedData And &HFF
    End Sub

    Private Sub BGW_Init_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BGW_Init.ProgressChanged

    End Sub

    ''' <summary>
    ''' Runs on the window's thread after BGW_Init, so the fields it read are complete here;
    ''' enabling the controls and starting Timer1 happen only at this point.
    ''' </summary>
    Private Sub BGW_Init_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BGW_Init.RunWorkerCompleted

        GroupBoxControls.Enabled = True

        If EPC_FirmwareVersion >= &H1040 Then
            EPC_SupportBurstTransfer = True
        End If

        If EPC_FirmwareVersion >= &H1061 Then
            ButtonModuleReset.Enabled = True
        Else
            ButtonModuleReset.Enabled = False
        End If

        ' Bits 0-2 must equal exactly 3: capabilities &H0B pass, while &H07 give 7 and disable the
        ' phase controls.
        If Not (EPC_Capabilities And &H7) = 3 Then
            Label8.Enabled = False
            NumericUpDownPhaseErrorDelay.Enabled = False
            Label9.Enabled = False
            NumericUpDownPhaseControlGain.Enabled = False
        Else
            Label8.Enabled = True
            NumericUpDownPhaseErrorDelay.Enabled = True
            Label9.Enabled = True
            NumericUpDownPhaseControlGain.Enabled = True
        End If

        ' The optical switch box is only ever disabled here, never re-enabled.
        If ((EPC_Capabilities >> 3) And &H3) = 0 Then
            CheckBoxOpticalSw.Enabled = False
        End If

        If EPC_Capabilities And &H100 Then
            EditLANSettingsToolStripMenuItem.Enabled = True
        Else
            EditLANSettingsToolStripMenuItem.Enabled = False
            EditLANSettingsToolStripMenuItem.Enabled = True
        End If

        ' Bits 5-7 give the mode count; e.g. 3 allows modes 0 to 2, and 0 gives a maximum of 0 and
        ' disables the control, while 7 leaves the control unchanged. Value is reset to 0 first,
        ' which also sets GUI_DetectorSW to 0 through ValueChanged.
        Dim NumberOfDetectionModes As Integer = ((EPC_Capabilities >> 5) And &H7)
        If NumberOfDetectionModes < 7 Then
            NumericUpDownDetectionMode.Value = 0
            NumericUpDownDetectionMode.Maximum = Math.Max(0, NumberOfDetectionModes - 1)

            If NumberOfDetectionModes = 0 Then
                NumericUpDownDetectionMode.Enabled = False
            End If
        End If

        CreateDiagnosisFileToolStripMenuItem.Enabled = True
        DisconnectToolStripMenuItem.Enabled = True

        If IsConnectedByUSB Then
            USBDescriptor.Text = D2XX_Unit_NET.FT_Description
        ElseIf IsConnectedByLAN Then
            USBDescriptor.Text = "Network device"
        End If

        LabelModuleType.Text = Module_Type
        LabelSerialNumber.Text = Serial_Number
        LabelFirmwareVersion.Text = Firmware_Version_String
        ' The first poll starts on the first tick, about 100 ms from now.
        Timer1.Interval = 100
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Choosing LAN drops a USB link by selecting the placeholder, which runs
    ''' ConnectUsbDeviceButton; leaving LAN closes the socket.
    ''' </summary>
    Private Sub RadioButtonLanDevice_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonLanDevice.CheckedChanged
        ButtonLanDeviceConnect.Enabled = RadioButtonLanDevice.Checked
        If RadioButtonLanDevice.Checked Then
            TextBoxLanDevice.Enabled = True

            If IsConnectedByUSB Then ComPortsBox.SelectedIndex = 0
        Else
            TextBoxLanDevice.Enabled = False
            If IsConnectedByLAN Then LAN_Disconnect()
        End If
    End Sub

    Private Sub RadioButtonUsbDevice_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButtonUsbDevice.CheckedChanged
        If (RadioButtonUsbDevice.Checked) Then
            ComPortsBox.Enabled = True
        Else
            ComPortsBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Runs on every ComPortsBox selection change, including ones set in code. Any USB link is
    ''' closed first, and the selected text is then opened only if it carries a device prefix, so
    ''' selecting index 0 works as a plain disconnect.
    ''' </summary>
    Private Sub ConnectUsbDeviceButton()
        If IsConnectedByUSB Then USB_Disconnect()

        ' FT_Description is shared state: USB_Connect opens by it, and the lost-connection
        ' messages in the register routines show it.
        D2XX_Unit_NET.FT_Description = ComPortsBox.Text

        If (D2XX_Unit_NET.FT_Description.StartsWith("EPC") Or D2XX_Unit_NET.FT_Description.StartsWith("EPX")) Then

            'Connect to device
            If USB_Connect() <> D2XX_Unit_NET.FT_OK Then
                MsgBox("Failed to open device: " & D2XX_Unit_NET.FT_Description)
                ' Resetting to index 0 re-enters this method through SelectedIndexChanged; with no
                ' USB link open, that pass only closes the drop-down.
                ComPortsBox.SelectedIndex = 0
            Else
                My.Settings.LastConnectedByLAN = False
                My.Settings.Save()
                ' If an earlier init is still running, no second one is started; that earlier
                ' run's completion handler then starts Timer1.
                If Not BGW_Init.IsBusy Then BGW_Init.RunWorkerAsync()
            End If
        End If

        ToolStripDevice.HideDropDown()
    End Sub

    Private Sub ComPortsBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComPortsBox.SelectedIndexChanged
        ConnectUsbDeviceButton()
    End Sub

    ''' <summary>
    ''' The address and LAN preference are saved even when the connect fails; BGW_Init starts only
    ''' if LAN_Connect set IsConnectedByLAN.
    ''' </summary>
    Private Sub ButtonLanDeviceConnectClick()
        Dim IpAddress = TextBoxLanDevice.Text
        LAN_Connect(IpAddress)
        My.Settings.LastConnectedByLAN = True
        My.Settings.LastIpAddress = IpAddress
        My.Settings.Save()
        If IsConnectedByLAN Then
            If Not BGW_Init.IsBusy Then
                BGW_Init.RunWorkerAsync()
            End If
        End If
    End Sub
    Private Sub ButtonLanDeviceConnect_Click(sender As Object, e As EventArgs) Handles ButtonLanDeviceConnect.Click
        ButtonLanDeviceConnectClick()
    End Sub
    ''' <summary>
    ''' Mirrors USB_Disconnect: the flag is cleared first and the socket is shut down after 500 ms,
    ''' with errors from an unopened or closed socket ignored.
    ''' </summary>
    Private Sub LAN_Disconnect()
        IsConnectedByLAN = False
        D2XX_Unit_NET.Sleep(500)

        'Close any old TCP connections
        Try
            TcpSocket.Shutdown(SocketShutdown.Both)
        Catch ex As Exception

        End Try

        Try
            TcpSocket.Close()
        Catch ex As Exception

        End Try

        USBDescriptor.Text = "Status: Not Connected"
    End Sub

    ''' <summary>
    ''' Runs on the window's thread every 100 ms. A poll starts only when the previous one has
    ''' finished, so polls never overlap and a slow link simply skips ticks.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If Not IsConnectedByLAN And Not IsConnectedByUSB Then
            LabelStatus.Text = "Status: Not connected"
        ElseIf Not BGW.IsBusy Then
            BGW.RunWorkerAsync()
        End If

        If IsConnectedByLAN Then
            ButtonLanDeviceConnect.Enabled = False
        ElseIf RadioButtonLanDevice.Checked Then
            ButtonLanDeviceConnect.Enabled = True
        Else
            ButtonLanDeviceConnect.Enabled = False
        End If

        ' Once neither link is open, the timer stops itself and the form returns to its
        ' unconnected state; selecting index 0 also runs ConnectUsbDeviceButton, which finds
        ' nothing to close.
        If Not IsConnectedByLAN And Not IsConnectedByUSB Then
            Timer1.Stop()
            LabelStatus.Text = "Status: Not Connected"
            GroupBoxControls.Enabled = False
            CreateDiagnosisFileToolStripMenuItem.Enabled = False
            DisconnectToolStripMenuItem.Enabled = True
            USBDescriptor.Text = ""
            LabelModuleType.Text = ""
            LabelSerialNumber.Text = ""
            LabelFirmwareVersion.Text = ""

            ComPortsBox.SelectedIndex = 0
        Else
            LabelStatus.Text = "Status: Connected"
        End If
    End Sub

    ''' <summary>
    ''' Main poll, run by Timer1 on a worker thread. Each setting is kept as two copies: GUI_x is
    ''' what the form shows or the user entered, and EPC_x is the last value known to be on
    ''' the device. If the two differ, the user changed it and GUI_x is written. Otherwise a
    ''' differing device value means the front panel changed it, and it is adopted into both copies.
    ''' A user change made between polls therefore wins over a front-panel change in the same poll.
    ''' </summary>
    Private Sub BGW_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGW.DoWork
        Dim Status As Integer
        Dim ReceivedData As UInt16
        Dim ReceivedControlSpeed As Integer
        Dim ReceivedDitherAmplitude As UInt16
        Dim ReceivedSignalDelay As UInt16
        Dim ReceivedControlEnable As Byte
        Dim ReceivedControlMaximize As Byte
        Dim ReceivedOpticalSW As UInt16
        Dim ReceivedDetectorSW As UInt16

        ' ReadRegister returns 1 or 0, so a failed read leaves the last displayed value in place.
        Status = ReadRegister(RegFeedbackSample, ReceivedData)

        If Status > 0 Then
            Feedback_Sample = ReceivedData
        End If

        Status = ReadRegister(48, ReceivedData)

        If Status > 0 Then
            PhotoCurrent1 = ReceivedData
        End If

        Status = ReadRegister(49, ReceivedData)

        If Status > 0 Then
            PhotoCurrent2 = ReceivedData
        End If

        ' The diagnosis file is produced within this poll's own sequence of register accesses; the
        ' poll does not finish until all 1024 reads are done, and Transfer_Complete then tells
        ' Transfer_Timer.
        If Trigger_Save_Diagnosis_File > 0 Then
            Create_Diagnosis_File()
            Trigger_Save_Diagnosis_File = 0
            Transfer_Complete = True
        End If

        ' Writes the offset, then pulses the stop register 1 then 0 before pulsing the start
        ' register 1 then 0; the flag is cleared so the start is issued only once.
        If Trigger_Histogram_Recording > 0 Then
            WriteRegister(HistogramOffsetReg, Histogram_Offset_FPGA)
            WriteRegister(RegHistogramStop, 1)
            WriteRegister(RegHistogramStop, 0)
            WriteRegister(RegHistogramStart, 1)
            WriteRegister(RegHistogramStart, 0)

            Trigger_Histogram_Recording = 0
        End If

        ' After the stop pulse, Histogramload reads all 1024 bins and writes the file, all inside
        ' this poll.
        If Trigger_Histogram_Stop > 0 Then
            WriteRegister(RegHistogramStop, 1)
            WriteRegister(RegHistogramStop, 0)

            Trigger_Histogram_Stop = 0
            Histogramload()
            Transfer_Complete = True
        End If

        If Swap_Channels = 1 Then
            Swap_Channels = 0
            ' A swap request is sent by writing 0 to register 2.
            Status = WriteRegister(RegSwapChannels, 0)
        End If

        If Module_Reset = 1 Then
            Module_Reset = 0
            Status = WriteRegister(RegModuleReset, 1)
        End If

        ReceivedData = 0
        Status = ReadRegister(RegControlGain, ReceivedData)

        ' Status is 1 or 0, so this test matches the Status > 0 tests used for the other settings.
        If Status Then

            'Check if value changed by GUI or by EPC's front panel.
            If GUI_Control_Gain <> EPC_Control_Gain Then
                Status = WriteRegister(RegControlGain, GUI_Control_Gain)
                EPC_Control_Gain = GUI_Control_Gain
            Else
                If (ReceivedData <> GUI_Control_Gain) Then
                    GUI_Control_Gain = ReceivedData
                    EPC_Control_Gain = ReceivedData
                End If
            End If
        End If

        If EN_3DOF Then
            ReceivedData = 0
            Status = ReadRegister(RegPhaseControlGain, ReceivedData)

            If (Status <> 0) Then

                ' &HFFFF from the phase gain register clears EN_3DOF; nothing is written in that
                ' poll, and later polls skip both phase registers.
                If ReceivedData = &HFFFF Then
                    EN_3DOF = False
                Else
                    If GUI_Phase_Control_Gain <> EPC_Phase_Control_Gain Then
                        Status = WriteRegister(RegPhaseControlGain, GUI_Phase_Control_Gain)
                        EPC_Phase_Control_Gain = GUI_Phase_Control_Gain
                    Else
                        If (ReceivedData <> GUI_Phase_Control_Gain) Then
                            GUI_Phase_Control_Gain = ReceivedData
                            EPC_Phase_Control_Gain = ReceivedData
                        End If
                    End If
                End If
            End If
        End If

        If EN_3DOF Then
            ReceivedData = 0
            Status = ReadRegister(RegPhaseErrorDelay, ReceivedData)

            If Status > 0 Then

                'Check if value changed by GUI or by EPC's front panel.
                If GUI_Phase_Delay <> EPC_Phase_Delay Then
                    Status = WriteRegister(RegPhaseErrorDelay, GUI_Phase_Delay)
                    EPC_Phase_Delay = GUI_Phase_Delay
                Else
                    If (ReceivedData <> GUI_Phase_Delay) Then
                        GUI_Phase_Delay = ReceivedData
                        EPC_Phase_Delay = ReceivedData
                    End If
                End If
            End If
        End If

        ReceivedControlSpeed = 0
        ' Control speed is read into an Integer, matching the Integer GUI and EPC copies.
        Status = ReadRegister(RegControlSpeed, ReceivedControlSpeed)

        If Status > 0 Then

            'Check if value changed by GUI or by EPC's front panel.
            If GUI_Control_Speed <> EPC_Control_Speed Then
                WriteRegister(RegControlSpeed, GUI_Control_Speed)
                EPC_Control_Speed = GUI_Control_Speed
            Else
                If (ReceivedControlSpeed <> GUI_Control_Speed) Then
                    GUI_Control_Speed = ReceivedControlSpeed
                    EPC_Control_Speed = ReceivedControlSpeed
                End If
            End If
        End If

        ReceivedDitherAmplitude = 0
        Status = ReadRegister(RegDitherAmplitude, ReceivedDitherAmplitude)

        If Status > 0 Then

            'Check if value changed by GUI or by EPC's front panel.
            If GUI_Dither_Amplitude <> EPC_Dither_Amplitude Then
                Status = WriteRegister(RegDitherAmplitude, GUI_Dither_Amplitude)
                EPC_Dither_Amplitude = GUI_Dither_Amplitude
            Else
                If (ReceivedDitherAmplitude <> GUI_Dither_Amplitude) Then
                    GUI_Dither_Amplitude = ReceivedDitherAmplitude
                    EPC_Dither_Amplitude = ReceivedDitherAmplitude
                End If
            End If
        End If

        ReceivedSignalDelay = 0
        Status = ReadRegister(RegErrorSignalDelay, ReceivedSignalDelay)

        If Status > 0 Then

            'Check if value changed by GUI or by EPC's front panel.
            If GUI_Signal_Delay <> EPC_Signal_Delay Then
                Status = WriteRegister(RegErrorSignalDelay, GUI_Signal_Delay)
                EPC_Signal_Delay = GUI_Signal_Delay
            Else
                If (ReceivedSignalDelay <> GUI_Signal_Delay) Then
                    GUI_Signal_Delay = ReceivedSignalDelay
                    EPC_Signal_Delay = ReceivedSignalDelay
                End If
            End If
        End If

        ReceivedControlEnable = 0
        Status = ReadRegister(RegControlEnable, ReceivedControlEnable)

        ' The checkbox stores 3 or 2, and the whole value is compared here; the display uses only
        ' bit 0, so a device value of 3 checks the box and 2 clears it.
        If Status > 0 Then

            'Check if value changed by GUI or by EPC's front panel.
            If GUI_Control_Enable <> EPC_Control_Enable Then
                Status = WriteRegister(RegControlEnable, GUI_Control_Enable)
                EPC_Control_Enable = GUI_Control_Enable
            Else
                If (ReceivedControlEnable <> GUI_Control_Enable) Then
                    GUI_Control_Enable = ReceivedControlEnable
                    EPC_Control_Enable = ReceivedControlEnable
                End If
            End If
        End If

        ReceivedControlMaximize = 0
        Status = ReadRegister(RegMaximizeFeedback, ReceivedControlMaximize)

        If Status > 0 Then

            'Check if value changed by GUI or by EPC's front panel.
            If GUI_Control_Maximize <> EPC_Control_Maximize Then
                Status = WriteRegister(RegMaximizeFeedback, GUI_Control_Maximize)
                EPC_Control_Maximize = GUI_Control_Maximize
            Else
                If (ReceivedControlMaximize <> GUI_Control_Maximize) Then
                    GUI_Control_Maximize = ReceivedControlMaximize
                    EPC_Control_Maximize = ReceivedControlMaximize
                End If
            End If
        End If

        ' Register 8 holds the detector mode in bits 0-1 and the optical switch in bit 8. Both go
        ' back in one write as their sum: switch on with mode 2 gives &H102.
        ReceivedOpticalSW = 0
        ReceivedDetectorSW = 0
        Status = ReadRegister(RegDetectorSW1, ReceivedDetectorSW)

        If Status > 0 Then
            ' Any bits other than 0-1 and 8 are dropped, e.g. a read of &H103 becomes optical
            ' &H100 and mode 3, so a later write sends only those bits.
            ReceivedOpticalSW = ReceivedDetectorSW And &H100
            ReceivedDetectorSW = ReceivedDetectorSW And &H3

            'Check if value changed by GUI or by EPC's front panel.
            If (GUI_DetectorSW <> EPC_DetectorSW) Or (GUI_OpticalSW <> EPC_OpticalSW) Then
                WriteRegister(RegDetectorSW1, GUI_OpticalSW + GUI_DetectorSW)
                EPC_DetectorSW = GUI_DetectorSW
                EPC_OpticalSW = GUI_OpticalSW
            Else
                If (ReceivedDetectorSW <> GUI_DetectorSW) Or (ReceivedOpticalSW <> GUI_OpticalSW) Then
                    GUI_DetectorSW = ReceivedDetectorSW
                    EPC_DetectorSW = ReceivedDetectorSW
                    GUI_OpticalSW = ReceivedOpticalSW
                    EPC_OpticalSW = ReceivedOpticalSW
                End If
            End If
        End If

        ' Only address, gateway and mask index are written; the MAC bytes read at init are never
        ' sent back. Each byte is widened to a 16-bit register value.
        If WriteLANSettings Then
            WriteRegister(331, CUShort(LANSettings.IP_Addr(0)))
            WriteRegister(332, CUShort(LANSettings.IP_Addr(1)))
            WriteRegister(333, CUShort(LANSettings.IP_Addr(2)))
            WriteRegister(334, CUShort(LANSettings.IP_Addr(3)))
            WriteRegister(335, CUShort(LANSettings.Gateway(0)))
            WriteRegister(336, CUShort(LANSettings.Gateway(1)))
            WriteRegister(337, CUShort(LANSettings.Gateway(2)))
            WriteRegister(338, CUShort(LANSettings.Gateway(3)))
            WriteRegister(339, CUShort(LANSettings.Subnetmaskindex))
            WriteLANSettings = False
        End If

        ' HarmonicsDetectionFormStatus is set to 1 when the harmonics form is opened. The four
        ' setting registers are written once per change flag, while the feedback and Prelest
        ' registers are read on every poll.
        If HarmonicsDetectionFormStatus = 1 Then
            'File for harmonic data

            If GUI_Harmonics_Value_Has_Changed Then
                GUI_Harmonics_Value_Has_Changed = False
                ' Packs the three flags as the mirror of the decoding in BGW_Init: selection 1,
                ' BNC 0, enable 1 gives 4 + 0 + 1 = 5.
                WriteRegister(RegHarmonicsDetectionEnable, (4 * GUI_Harmonics_Selection234) + (2 * GUI_BNC_Output_Enable) + GUI_Harmonics_Detection_Enable)
                WriteRegister(RegHarmonicsExtWeight0, GUI_Harmonics_Ext_Weight0)
                WriteRegister(RegHarmonicsExtWeight1, GUI_Harmonics_Ext_Weight1)
                WriteRegister(RegHarmonicsExtWeight2, GUI_Harmonics_Ext_Weight2)
            End If

            ReadRegister(RegHarmonicsFeedbackSample, Bessel_Feedback_Sample)
            ReadRegister(RegHarmonicsPrelest1, GUI_Harmonics_Prelest1)
            ReadRegister(RegHarmonicsPrelest2, GUI_Harmonics_Prelest2)
            ReadRegister(RegHarmonicsPrelest3, GUI_Harmonics_Prelest3)
        End If

        ' Each board-memory request is handled independently, so if several are pending in one
        ' poll they run in the order restore, save, load.
        If Restore_Defaults = 1 Then
            Restore_Defaults = 0
            WriteRegister(RegBoardMemory, &H4)
        End If

        If Save_On_Board = 1 Then
            Save_On_Board = 0
            WriteRegister(RegBoardMemory, &H1)
        End If

        If Load_From_Board = 1 Then
            Load_From_Board = 0
            WriteRegister(RegBoardMemory, &H2)
        End If
    End Sub

    ''' <summary>
    ''' Runs on the window's thread after each poll and only displays values; assigning the controls
    ''' raises their change events, which copy the shown values back into the GUI_ fields.
    ''' </summary>
    Private Sub BGW_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BGW.RunWorkerCompleted
        ' Scaled against 32768: a sample of 16384 gives a 280-pixel bar, "050.0 %" and "(16384)".
        If Feedback_Sample < 32768 Then
            IntensBarPanel.Width = Math.Max(0, Math.Round(Feedback_Sample * 560 / 32768))
            FeedbackSignalPercentage.Text = Format((Feedback_Sample / 32768) * 100, "000.0") & " %"
            FeedbackSignalValue.Text = Format(Feedback_Sample, "(0)")
        End If

        ' A photo current of 2048 gives a 70-pixel bar out of 140.
        If PhotoCurrent1 < 4096 Then
            PanelPhotoCurr1.Width = Math.Max(0, Math.Round(PhotoCurrent1 * 140 / 4096))
            LabelPhotoCurrent1.Text = PhotoCurrent1
        End If

        If PhotoCurrent2 < 4096 Then
            PanelPhotoCurr2.Width = Math.Max(0, Math.Round(PhotoCurrent2 * 140 / 4096))
            LabelPhotoCurrent2.Text = PhotoCurrent2
        End If

        If GUI_Control_Enable Mod 2 = 1 Then
            ControlEnable.Checked = True
        Else
            ControlEnable.Checked = False
        End If

        If GUI_Control_Maximize = 1 Then
            MaximizeButton.Checked = True
        Else
            MaximizeButton.Checked = False
        End If

        ' Setting Value outside Minimum..Maximum throws, hence the clamp. Setting Value also
        ' raises ValueChanged, which stores the shown value in GUI_x. If clamping altered a device
        ' value, GUI_x then differs from EPC_x and the next poll writes the clamped value to the
        ' device.
        NumericUpDownControlGain.Value = Math.Max(NumericUpDownControlGain.Minimum, Math.Min(NumericUpDownControlGain.Maximum, CType(GUI_Control_Gain, Decimal)))
        If EN_3DOF Then
            NumericUpDownPhaseControlGain.Value = Math.Max(NumericUpDownPhaseControlGain.Minimum, Math.Min(NumericUpDownPhaseControlGain.Maximum, CType(GUI_Phase_Control_Gain, Decimal)))
            NumericUpDownPhaseErrorDelay.Value = Math.Max(NumericUpDownPhaseErrorDelay.Minimum, Math.Min(NumericUpDownPhaseErrorDelay.Maximum, CType(GUI_Phase_Delay, Decimal)))
        Else
            NumericUpDownPhaseControlGain.Enabled = False
            NumericUpDownPhaseErrorDelay.Enabled = False
        End If
        NumericUpDownControlSpeed.Value = Math.Max(NumericUpDownControlSpeed.Minimum, Math.Min(NumericUpDownControlSpeed.Maximum, CType(GUI_Control_Speed, Decimal)))
        ' Only the upper limit is applied to the dither amplitude.
        NumericUpDownDitherAmplitude.Value = Math.Min(NumericUpDownDitherAmplitude.Maximum, CType(GUI_Dither_Amplitude, Decimal))
        NumericUpDownErrorSignalDelay.Value = Math.Max(NumericUpDownErrorSignalDelay.Minimum, Math.Min(NumericUpDownErrorSignalDelay.Maximum, CType(GUI_Signal_Delay, Decimal)))
        ' Only bits 0-1 are shown, capped at the mode count set up by the init completion.
        NumericUpDownDetectionMode.Value = Math.Min(NumericUpDownDetectionMode.Maximum, CType(GUI_DetectorSW And &H3, Decimal))

        ' Setting Checked raises CheckedChanged, which stores the same 0 or &H100 back into
        ' GUI_OpticalSW.
        If (GUI_OpticalSW = &H100) Then
            CheckBoxOpticalSw.Checked = True
        Else
            CheckBoxOpticalSw.Checked = False
        End If

        ToolTip1.SetToolTip(NumericUpDownDetectionMode, "Optional additional detection modes.")

        ' Bessel feedback of 8192 gives a bar of 135 pixels out of 540; a Prelest value of 21845
        ' is shown as 21845 / 32768 = "0.667".
        If HarmonicsDetectionFormStatus = 1 Then
            If Bessel_Feedback_Sample < 32768 Then
                HarmonicsDetectionForm.IntensBarPanel.Width = (((Bessel_Feedback_Sample) / 32768) * 540)
                HarmonicsDetectionForm.LabelHarmonicsFeedbackSignalPercentage.Text = Format((Bessel_Feedback_Sample / 32768) * 100, "000.0") & " %"
            End If

            HarmonicsDetectionForm.Label_Prelest1.Text = Format(GUI_Harmonics_Prelest1 / 32768, "0.000")
            HarmonicsDetectionForm.Label_Prelest2.Text = Format(GUI_Harmonics_Prelest2 / 32768, "0.000")
            HarmonicsDetectionForm.Label_Prelest3.Text = Format(GUI_Harmonics_Prelest3 / 32768, "0.000")
        End If
    End Sub

    ''' <summary>
    ''' Performs one register write on its own worker thread, with the address and data taken from
    ''' the WorkerArgs argument.
    ''' </summary>
    Private Sub BGW2_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGW2.DoWork
        Dim Worker_Args As WorkerArgs = e.Argument
        WriteRegister(Worker_Args.Address, Worker_Args.Data)
    End Sub

    ''' <summary>
    ''' Address and data for a single BGW2 write.
    ''' </summary>
    Public Class WorkerArgs
        Public Address As UInt16
        Public Data As UInt16
    End Class

    ''' <summary>
    ''' Defaults shown until BGW_Init replaces them with the device's values; the arrays are read
    ''' and written element by element.
    ''' </summary>
    Public Class LANSettingsClass
        Public IP_Addr() As Byte = {192, 168, 1, 10}
        Public Gateway() As Byte = {192, 168, 1, 1}
        Public Subnetmaskindex As Byte = 9
        Public MACAddr() As Byte = {255, 255, 255, 255, 255, 255}
    End Class

    ''' <summary>
    ''' Returns 1 when the read over the open link succeeded, and 0 when it failed or no link is
    ''' open, so callers testing Status &gt; 0 keep their value on a failed read.
    ''' </summary>
    Public Function ReadRegister(ByVal RegAddr As Integer, ByRef RegData As Integer) As Integer

        If IsConnectedByUSB Then
            ' USB reports success as 0 and LAN as a positive count; both are folded into 1.
            ' Arguments of other integer types are converted on the way in and back on return.
            ReadRegister = If(ReadRegisterUSB(RegAddr, RegData) = 0, 1, 0)
        ElseIf IsConnectedByLAN Then
            ReadRegister = If(ReadRegisterLAN(RegAddr, RegData) > 0, 1, 0)
        Else
            ReadRegister = 0
        End If
    End Function

    ''' <summary>
    ''' Sends the single-read form 82, high byte, low byte, which ReadRegisterLAN_RAW turns into a
    ''' one-register multi-read frame.
    ''' </summary>
    Public Function ReadRegisterLAN(ByVal RegAddr As Integer, ByRef RegData As UInt32) As Integer
        Dim ReceivedBytes(1023) As Byte

        Dim CommandBytes() As Byte = New Byte() {82, RegAddr >> 8, RegAddr Mod 256}

        Dim BytesReceived As Integer = ReadRegisterLAN_RAW(CommandBytes, ReceivedBytes)
        ' BytesReceived is already a register count from ReadRegisterLAN_RAW. When nothing
        ' arrives, RegData is left as it was and the function returns 0.
        Dim OutputArray((BytesReceived \ 2) - 1) As Integer
        Dim i As Integer

        For i = 1 To BytesReceived \ 2
            ' Words are big-endian: bytes &H01 and &H2C give 300. A full 6-byte reply makes
            ' BytesReceived 3, so this loop builds one word.
            OutputArray(i - 1) = ReceivedBytes((i - 1) * 2) * 256 + ReceivedBytes((i - 1) * 2 + 1)
        Next

        If BytesReceived > 0 Then
            RegData = OutputArray(0)  'LAN read returns number of bytes (e.g. 2)
        End If

        Return BytesReceived
    End Function


    ''' <summary>
    ''' Requests several registers in one frame. For n registers a full reply returns 1 + 2n from
    ''' ReadRegisterLAN_RAW, so BytesReceived \ 2 gives n words, e.g. 7 and 3 for three registers.
    ''' ReadRegisterLAN_RAW puts twice the count into a byte, so n must stay at or below 127.
    ''' </summary>
    Public Function ReadRegisterLAN(ByVal RegAddr() As Integer, ByRef RegData() As UInt32) As Integer
        Dim ReceivedBytes(1023) As Byte

        Dim NumberOfRegisters = RegAddr.Length
        Dim CommandBytes() As Byte = New Byte(2 * NumberOfRegisters + 1) {}
        CommandBytes(0) = 77
        CommandBytes(1) = CType(NumberOfRegisters, Byte)

        Dim i As Integer

        For i = 1 To NumberOfRegisters
            CommandBytes(i * 2) = RegAddr(i - 1) >> 8
            CommandBytes(i * 2 + 1) = RegAddr(i - 1) Mod 256
        Next

        Dim BytesReceived As Integer = 0
        Dim k As Integer = 0

        ' k starts at 0 and must stay below 1, so exactly one attempt is made.
        While (BytesReceived = 0 And k < 1)
            BytesReceived = ReadRegisterLAN_RAW(CommandBytes, ReceivedBytes)
            k = k + 1
        End While

        ' With no reply the LAN link is dropped and callers get an all-zero array one element
        ' longer than the address list.
        If BytesReceived = 0 Then
            LAN_Disconnect()
            Dim BlankUInt(RegAddr.Length) As UInt32
            RegData = BlankUInt
            Return 0
        End If

        Dim OutputArray((BytesReceived \ 2) - 1) As UInt32

        For i = 1 To BytesReceived \ 2
            OutputArray(i - 1) = ReceivedBytes((i - 1) * 2) * 256 + ReceivedBytes((i - 1) * 2 + 1)
        Next

        RegData = OutputArray
        Return BytesReceived

    End Function

    ''' <summary>
    ''' Takes either the single form 82, high, low or the multi form 77, count, address pairs, and
    ''' always sends a multi frame listing each address twice. The reply is a 2-byte header and 4
    ''' bytes per register, of which the first 2 of each group are copied to ANS.
    ''' </summary>
    Public Function ReadRegisterLAN_RAW(ByVal REQ() As Byte, ByRef ANS() As Byte) As Integer
        Dim REG_COUNT As UInt16 = 0

        If REQ(0) = 82 Then
            REG_COUNT = 1
        Else
            REG_COUNT = REQ(1)
        End If

        Dim Command(2 + 4 * REG_COUNT - 1) As Byte
        Dim ReceivedData(2 + 4 * REG_COUNT - 1) As Byte
        Dim BytesReceived As Integer

        If REG_COUNT = 1 Then
            ' Register 35 becomes {77, 2, 0, 35, 0, 35}, with a 6-byte reply buffer.
            Command = New Byte() {77, 2, REQ(1), REQ(2), REQ(1), REQ(2)}
        Else
            Command(0) = 77
            Command(1) = CType(2 * REG_COUNT, Byte)

            For i = 0 To REG_COUNT - 1
                Command(i * 4 + 2) = REQ(i * 2 + 2)
                Command(i * 4 + 3) = REQ(i * 2 + 3)
                Command(i * 4 + 4) = REQ(i * 2 + 2)
                Command(i * 4 + 5) = REQ(i * 2 + 3)
            Next
        End If

        ' Send and Receive errors, including timeouts, are swallowed; BytesReceived then stays 0,
        ' and ANS is filled from the freshly zeroed reply buffer.
        Try
            TcpSocket.Send(Command)
        Catch ex As Exception

        End Try

        ' A single Receive call is made, so only the bytes that have arrived by then are counted.
        Try
            BytesReceived = TcpSocket.Receive(ReceivedData)
        Catch ex As Exception

        End Try
        'Get value of register. 

        ReadRegisterLAN_RAW = CInt(BytesReceived / 2)

        For i = 0 To REG_COUNT - 1
            ANS(2 * i) = ReceivedData(i * 4 + 2)
            ANS(2 * i + 1) = ReceivedData(i * 4 + 3)
        Next
    End Function

    ''' <summary>
    ''' Returns 0 on success, or a nonzero status after giving up; without a USB link it returns -2
    ''' and RegData is unchanged.
    ''' </summary>
    Public Function ReadRegisterUSB(ByVal RegAddr As Integer, ByRef RegData As Integer) As Integer

        Dim cmdstr As String
        Dim Ans As Integer
        Dim RegAddrChar(3) As Char
        Dim BytesReceived As Integer
        Dim status As Integer = -2
        Dim Count As Integer
        Dim RATimeOutCounter As Integer
        Dim RAReceivedString As String

        cmdstr = String.Format("{0:X3}", RegAddr)
        RegAddrChar = cmdstr.ToCharArray

        ' Nine characters: register 35 becomes "R0230000" followed by a carriage return.
        cmdstr = "R" & RegAddrChar(0) & RegAddrChar(1) & RegAddrChar(2) & "0000" & vbCr

        RATimeOutCounter = 0

        If IsConnectedByUSB Then
            Do
                D2XX_Unit_NET.Sleep(1)
                status = D2XX_Unit_NET.FT_Write_String(D2XX_Unit_NET.FT_Handle, cmdstr, 9, BytesReceived)

                If (status = 0) Then
                    Count = 0

                    ' Polls the receive queue every 1 ms for at least 5 bytes and gives up after
                    ' about 100 checks, which sets status to -1 and goes to the retry handling.
                    Do
                        D2XX_Unit_NET.Sleep(1)
                        status = D2XX_Unit_NET.FT_GetQueueStatus(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_RxQ_Bytes)

                        If (status <> D2XX_Unit_NET.FT_OK) Then
                            D2XX_Unit_NET.FT_RxQ_Bytes = 0
                        End If

                        Count = Count + 1
                    Loop Until (D2XX_Unit_NET.FT_RxQ_Bytes >= 5 Or Count > 100)

                    If D2XX_Unit_NET.FT_RxQ_Bytes < 5 Then
                        status = -1
                    End If
                End If

                If status = 0 And D2XX_Unit_NET.FT_RxQ_Bytes >= 5 Then
                    RAReceivedString = Space(D2XX_Unit_NET.FT_RxQ_Bytes + 1)
                    ' The whole queue is read, and the first four characters are parsed as hex:
                    ' "012C" gives 300. Text that is not hex sets RegData to 0 while status still
                    ' reports success.
                    status = D2XX_Unit_NET.FT_Read_String(D2XX_Unit_NET.FT_Handle, RAReceivedString, D2XX_Unit_NET.FT_RxQ_Bytes, Ans)

                    If RAReceivedString.Length >= 6 Then
                        RAReceivedString = Strings.Left(RAReceivedString, 4)

                        Try
                            RegData = Convert.ToInt32(RAReceivedString, 16)
                        Catch ex As Exception
                            RegData = 0
                        End Try
                    Else
                        status = -1
                        RegData = 0
                    End If
                End If

                ' Retries escalate with the failure count. Above 10, each retry waits an extra 100
                ' ms. Above 50, selecting the placeholder closes the device and USB_Connect
                ' reopens it. Above 60, a message box waits for the user. Above 61, the loop gives
                ' up and returns the nonzero status. At count 61, both the message and the reopen
                ' happen. These steps run on the window's thread, also when the poll is reading.
                If (status <> 0) Then
                    RATimeOutCounter = RATimeOutCounter + 1

                    If RATimeOutCounter > 10 Then
                        D2XX_Unit_NET.Sleep(100)
                    End If

                    If RATimeOutCounter > 61 Then
                        Me.Invoke(Sub() ComPortsBox.SelectedIndex = 0)
                        D2XX_Unit_NET.Sleep(200)
                        Exit Do
                    End If

                    If RATimeOutCounter > 60 Then
                        Me.Invoke(Sub() MsgBox("Connection to USB device '" + D2XX_Unit_NET.FT_Description + "' is lost." + Chr(13) + "Please ensure that the device is connected and powered." + Chr(13) + "Press OK to resume."))
                    End If

                    If RATimeOutCounter > 50 Then
                        Me.Invoke(Sub() ComPortsBox.SelectedIndex = 0)
                        D2XX_Unit_NET.Sleep(200)
                        Me.Invoke(Sub() USB_Connect())
                        D2XX_Unit_NET.Sleep(200)
                    End If

                    Application.DoEvents()
                End If

            Loop Until (status = 0)
        End If

        ReadRegisterUSB = status
    End Function
    ''' <summary>
    ''' Sets up a device-side burst with four "Y" commands, sub-addresses 000 to 003 carrying the
    ''' address register, start index, stop index and data register as four hex digits each. It then
    ''' collects 16-bit words into BurstArr from index 0 until RegStop - RegStart + 1 words have
    ''' arrived or the queue runs dry. Parameters are Object and are formatted through CLng.
    ''' </summary>
    Public Function ReadRegisterBurst(ByVal RegAddr, ByVal RegStart, ByVal RegStop, ByVal RegData, ByRef BurstArr) As Object
        Dim Status As Integer = -2
        Dim cmdstr As String
        Dim RegAddrChar(4) As Char
        Dim BytesReceived As Integer
        Dim CommandChar As Char = "Y"
        Dim RATimeOutCounter As Integer = 0
        Dim WaitCounter As Integer
        Dim BytesInBuffer As Integer
        Dim DeviceReply() As Byte
        Dim Words_Received() As UInt16
        Dim Num_Bytes_Received As Integer
        Dim ReadData_Offset As Integer
        Dim ExitFlag As Boolean
        Dim BytesPerRegister As Integer

        Do

            D2XX_Unit_NET.Sleep(1)

            'changedata_register:
            cmdstr = String.Format("{0:X4}", CLng(RegAddr))
            RegAddrChar = cmdstr.ToCharArray

            ' For the histogram, address register 263 becomes "Y0000107" and a start of &H4000
            ' becomes "Y0014000", each followed by a carriage return.
            cmdstr = CommandChar & "000" & RegAddrChar(0) & RegAddrChar(1) & RegAddrChar(2) & RegAddrChar(3) & vbCr

            Status = D2XX_Unit_NET.FT_Write_String(D2XX_Unit_NET.FT_Handle, cmdstr, 9, BytesReceived)
            D2XX_Unit_NET.Sleep(1)
            'changestart_register:
            cmdstr = String.Format("{0:X4}", CLng(RegStart))
            RegAddrChar = cmdstr.ToCharArray

            cmdstr = CommandChar & "001" & RegAddrChar(0) & RegAddrChar(1) & RegAddrChar(2) & RegAddrChar(3) & vbCr

            ' Each setup command is sent only if the previous one succeeded; a failure skips the
            ' read loop and goes to the retry handling.
            If Status = 0 Then
                Status = D2XX_Unit_NET.FT_Write_String(D2XX_Unit_NET.FT_Handle, cmdstr, 9, BytesReceived)
            End If

            D2XX_Unit_NET.Sleep(1)
            'changefinish_register:
            cmdstr = String.Format("{0:X4}", CLng(RegStop))
            RegAddrChar = cmdstr.ToCharArray

            cmdstr = CommandChar & "002" & RegAddrChar(0) & RegAddrChar(1) & RegAddrChar(2) & RegAddrChar(3) & vbCr
            If Status = 0 Then
                Status = D2XX_Unit_NET.FT_Write_String(D2XX_Unit_NET.FT_Handle, cmdstr, 9, BytesReceived)

            End If
            D2XX_Unit_NET.Sleep(1)
            'changeDataAddr_register:
            cmdstr = String.Format("{0:X4}", CLng(RegData))
            RegAddrChar = cmdstr.ToCharArray
            cmdstr = CommandChar & "003" & RegAddrChar(0) & RegAddrChar(1) & RegAddrChar(2) & RegAddrChar(3) & vbCr

            If Status = 0 Then
                Status = D2XX_Unit_NET.FT_Write_String(D2XX_Unit_NET.FT_Handle, cmdstr, 9, BytesReceived)
            End If

            ' Reset on every attempt, so a retry resends the full setup and refills BurstArr from
            ' index 0.
            WaitCounter = 0
            ExitFlag = False
            ReDim DeviceReply(100)
            ReDim Words_Received(1024)
            BytesInBuffer = 0
            ReadData_Offset = 0
            BytesPerRegister = 2

            If Status = 0 Then


                While ((ReadData_Offset < (RegStop - RegStart + 1) And (ExitFlag = False)))


                    If Status = 0 Then
                        WaitCounter = 0
                        Do
                            D2XX_Unit_NET.Sleep(1)
                            Status = D2XX_Unit_NET.FT_GetQueueStatus(D2XX_Unit_NET.FT_Handle, D2XX_Unit_NET.FT_RxQ_Bytes)

                            If (Status <> D2XX_Unit_NET.FT_OK) Then
                                D2XX_Unit_NET.FT_RxQ_Bytes = 0
                            End If

                            WaitCounter = WaitCounter + 1
                        Loop Until (D2XX_Unit_NET.FT_RxQ_Bytes >= BytesPerRegister Or WaitCounter > 100)

                        If D2XX_Unit_NET.FT_RxQ_Bytes < 5 Then
                            Status = -1
                        End If
                    End If

                    BytesInBuffer = D2XX_Unit_NET.FT_RxQ_Bytes

                    If BytesInBuffer < BytesPerRegister Then
                        ExitFlag = True
                    End If

                    Do While (BytesInBuffer >= BytesPerRegister)

                        ' Only whole words are read; 7 queued bytes give three words and leave one
                        ' byte for the next pass. The word buffer grows if more than 1024 words
                        ' are queued at once.
                        Dim NumReads As Integer = Math.Floor(BytesInBuffer / BytesPerRegister)
                        BytesInBuffer = BytesPerRegister * NumReads
                        If NumReads > 1024 Then
                            Array.Resize(Words_Received, NumReads)
                        End If

                        Status = D2XX_Unit_NET.FT_Read_Words(D2XX_Unit_NET.FT_Handle, Words_Received, BytesInBuffer, Num_Bytes_Received)

                        If Status = 0 Then
                            Array.Copy(Words_Received, 0, BurstArr, ReadData_Offset, NumReads)

                            ReadData_Offset = ReadData_Offset + NumReads
                            BytesInBuffer = BytesInBuffer - (2 * Num_Bytes_Received)
                        Else
                            BytesInBuffer = 0
                        End If
                    Loop

                    ' Percent of the range read so far: 512 words of a 0 to 1023 range give 512 /
                    ' 1023 × 100, which rounds to 50.
                    Progress = Math.Round(ReadData_Offset / (RegStop - RegStart) * 100)
                End While
            End If

            ' Same escalation as ReadRegisterUSB: a 100 ms wait beyond 10 failures, a close and
            ' reopen beyond 50, a message beyond 60, and a give-up beyond 61.
            If (Status <> 0) Then
                RATimeOutCounter = RATimeOutCounter + 1

                If RATimeOutCounter > 10 Then
                    D2XX_Unit_NET.Sleep(100)
                End If

                If RATimeOutCounter > 61 Then
                    Me.Invoke(Sub() ComPortsBox.SelectedIndex = 0)
                    D2XX_Unit_NET.Sleep(200)
                    Exit Do
                End If

                If RATimeOutCounter > 60 Then
                    Me.Invoke(Sub() MsgBox("Connection to USB device '" + D2XX_Unit_NET.FT_Description + "' is lost." + Chr(13) + "Please ensure that the device is connected and powered." + Chr(13) + "Press OK to resume."))
                End If

                If RATimeOutCounter > 50 Then
                    Me.Invoke(Sub() ComPortsBox.SelectedIndex = 0)
                    D2XX_Unit_NET.Sleep(200)
                    Me.Invoke(Sub() USB_Connect())
                    D2XX_Unit_NET.Sleep(200)
                End If

                Application.DoEvents()
            End If

        Loop Until (Status = 0)

        ReadRegisterBurst = Status
    End Function

    ''' <summary>
    ''' Returns 1 whenever a link is open, whatever the transport reported, and 0 when none is open.
    ''' </summary>
    Public Function WriteRegister(ByVal RegAddr, ByVal RegData) As Integer

        If IsConnectedByUSB Then
            WriteRegisterUSB(RegAddr, RegData)
            WriteRegister = 1
        ElseIf IsConnectedByLAN Then

            WriteRegisterLAN(RegAddr, RegData)
            WriteRegister = 1
        Else
            Return 0
        End If
    End Function

    Public Function WriteRegisterLAN(ByVal RegAddr, ByVal RegData) As Integer
        ' Five bytes: 87, address high, address low, data high, data low; register 34 with data
        ' 500 gives {87, 0, 34, 1, 244}. No reply is read, and Send errors are not caught here, so
        ' they reach the caller.
        Dim CommandBytes() As Byte = New Byte() {87, RegAddr >> 8, RegAddr Mod 256, CInt(RegData) >> 8, RegData Mod 256}
        TcpSocket.Send(CommandBytes)
        Return 1
    End Function


    Public Function WriteRegisterUSB(ByVal RegAddr, ByVal RegData) As Integer
        Dim cmdstr As String
        Dim Status As Integer
        Dim RegAddrChar(3) As Char
        Dim RegDataChar(4) As Char
        Dim BytesReceived As Integer
        Status = -2
        cmdstr = String.Format("{0:X3}", CLng(RegAddr))
        RegAddrChar = cmdstr.ToCharArray
        cmdstr = String.Format("{0:X4}", CLng(RegData))
        RegDataChar = cmdstr.ToCharArray
        ' Nine characters: register 34 with data 500 becomes "W02201F4" followed by a carriage
        ' return. Only the success of sending the string is checked; no reply is read.
        cmdstr = "W" & RegAddrChar(0) & RegAddrChar(1) & RegAddrChar(2) & RegDataChar(0) & RegDataChar(1) & RegDataChar(2) & RegDataChar(3) & vbCr
        Dim WATimeOutCounter As Integer = 0
        If IsConnectedByUSB Then
            Do
                D2XX_Unit_NET.Sleep(1)

                Status = D2XX_Unit_NET.FT_Write_String(D2XX_Unit_NET.FT_Handle, cmdstr, 9, BytesReceived)

                ' Retries follow the same escalation as the reads, and at 61 failures the message
                ' and the reopen both happen.
                If (Status <> 0) Then
                    WATimeOutCounter = WATimeOutCounter + 1

                    If WATimeOutCounter > 10 Then
                        D2XX_Unit_NET.Sleep(100)
                    End If

                    If WATimeOutCounter > 61 Then
                        Me.Invoke(Sub() ComPortsBox.SelectedIndex = 0)
                        D2XX_Unit_NET.Sleep(200)
                        Exit Do
                    End If

                    If WATimeOutCounter > 60 Then
                        Me.Invoke(Sub() MsgBox("Connection to USB device '" + D2XX_Unit_NET.FT_Description + "' is lost." + Chr(13) + "Please ensure that the device is connected and powered." + Chr(13) + "Press OK to resume."))
                    End If

                    If WATimeOutCounter > 50 Then
                        Me.Invoke(Sub() ComPortsBox.SelectedIndex = 0)
                        D2XX_Unit_NET.Sleep(200)
                        Me.Invoke(Sub() USB_Connect())
                        D2XX_Unit_NET.Sleep(200)
                    End If

                    Application.DoEvents()
                End If

            Loop Until (Status = 0)
        End If
        WriteRegisterUSB = Status
    End Function
    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        If IsConnectedByUSB Then USB_Disconnect()
        If IsConnectedByLAN Then LAN_Disconnect()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Both states write a nonzero value, 3 when checked and 2 when cleared; the poll writes
    ''' whichever differs from the device copy, and the display tests bit 0.
    ''' </summary>
    Private Sub ControlEnable_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ControlEnable.CheckedChanged
        If (ControlEnable.Checked) Then
            GUI_Control_Enable = 3
            ControlEnable.BackColor = Color.LightGreen
        Else
            GUI_Control_Enable = 2
            ControlEnable.BackColor = Color.Empty
        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        AboutBox1.Show()
    End Sub

    Public Sub Wait_Cursor()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
    End Sub
    Public Sub Default_Cursor()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    'Diagnosis file.
    Private Sub Create_Diagnosis_File()
        ' Runs inside BGW_DoWork: registers 0 to 1023 are read one at a time and written as
        ' five-digit decimal lines under a time-stamped header, replacing any existing file. At
        ' address 511, Progress is 511 / 1023 × 100, which rounds to 50, and Progress_Current is
        ' 512.
        Dim FileData As UInt16
        Dim File_Content As String
        File_Content = "Data recorded " & System.DateTime.Now & vbCrLf
        Dim FileAddr As Integer
        Progress_Max = 1024

        For FileAddr = 0 To 1023
            Progress = Math.Round(FileAddr / (1023) * 100)
            Progress_Current = FileAddr + 1

            ReadRegister(FileAddr, FileData)

            File_Content &= Format(FileData, "00000") & vbCrLf
        Next

        My.Computer.FileSystem.WriteAllText(System_Filename, File_Content, False)
    End Sub

    ''' <summary>
    ''' Only queues the job: the next poll produces the file, while Transfer_Timer refreshes the
    ''' progress form every 500 ms until Transfer_Complete is set.
    ''' </summary>
    Private Sub CreateDiagnosisFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateDiagnosisFileToolStripMenuItem.Click
        Dim File_Storage_Location As New SaveFileDialog

        File_Storage_Location.Filter = "Text Files (*.txt)|*.txt"
        File_Storage_Location.Title = "Save Received As"

        If (File_Storage_Location.ShowDialog() = DialogResult.OK) And Len(File_Storage_Location.FileName) > 0 Then
            System_Filename = File_Storage_Location.FileName
            Trigger_Save_Diagnosis_File = 1
            ProgressFormX.Text = "Reading Registers... "
            ProgressFormX.Show()

            Transfer_Timer.Interval = 500
            Transfer_Timer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Ticks once per second. When the set duration is reached, it asks the poll to stop and save
    ''' the histogram, and hands progress display to Transfer_Timer. A duration below 1 s, as from a
    ''' field left blank, ends at the first tick.
    ''' </summary>
    Private Sub Histogram_Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Histogram_Timer.Tick
        HistogramProgressCounter = HistogramProgressCounter + 1
        ProgressFormX.Text = "Recording. " & (Histogram_Duration - HistogramProgressCounter) & " of " & Histogram_Duration & " second(s) remaining."
        ' With a 10 s duration and a bar maximum of 100, the third tick gives 30; Math.Max avoids
        ' dividing by a zero duration.
        Progress = HistogramProgressCounter / Math.Max(1, Histogram_Duration) * ProgressFormX.ProgressBar.Maximum
        ProgressFormX.ProgressBar.Value = Math.Min(Progress, 100)
        ProgressFormX.LabelProgressPercentage.Text = Progress & " %"
        ProgressFormX.Show()

        If HistogramProgressCounter >= Histogram_Duration Then
            Trigger_Histogram_Stop = 1
            Histogram_Timer.Stop()
            Transfer_Timer.Start()
        End If
    End Sub
    Private Sub ButtonSwapChannels_Click(sender As Object, e As EventArgs) Handles ButtonSwapChannels.Click
        Swap_Channels = 1
    End Sub
    ''' <summary>
    ''' Polling stops and the controls lock before the reset write. The link is then closed, and
    ''' after a fixed blocking wait of 3 s for USB or 5 s for LAN the usual connect routine runs
    ''' again, which restarts BGW_Init and Timer1 on success. On the USB path the LAN flag is
    ''' already clear, so only one reconnect runs.
    ''' </summary>
    Private Sub ButtonModuleReset_Click(sender As Object, e As EventArgs) Handles ButtonModuleReset.Click
        If MessageBox.Show("This will shut down and restart the " & vbCr & "whole EPC board. OK to proceed?", "Warning", MessageBoxButtons.OKCancel) = DialogResult.OK Then
            Me.Cursor = Cursors.WaitCursor
            GroupBoxControls.Enabled = False
            Timer1.Stop()
            Me.Cursor = Cursors.WaitCursor
            D2XX_Unit_NET.Sleep(200)
            If IsConnectedByUSB Then
                WriteRegister(RegModuleReset, 1)
                USB_Disconnect()
                Me.Cursor = Cursors.WaitCursor
                D2XX_Unit_NET.Sleep(3000)
                ConnectUsbDeviceButton()
            End If

            If IsConnectedByLAN Then
                WriteRegister(RegModuleReset, 1)
                LAN_Disconnect()
                Me.Cursor = Cursors.WaitCursor
                D2XX_Unit_NET.Sleep(5000)
                ButtonLanDeviceConnectClick()
            End If

            Me.Cursor = Cursors.Default
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the histogram and writes it to System_Filename, replacing any existing file. LAN
    ''' links and firmware without burst support use three indirect reads per bin; USB with burst
    ''' support reads each 16-bit slice with one ReadRegisterBurst call.
    ''' </summary>
    Private Sub Histogramload()
        Dim FileData As UInt16
        Dim File_Content As String
        File_Content = "Data recorded " & System.DateTime.Now & vbCrLf
        Dim FileAddr As Integer

        Progress_Max = 1024

        If Not EPC_SupportBurstTransfer Or IsConnectedByLAN Then
            For FileAddr = 0 To 1023
                Progress = Math.Round(FileAddr / (1023) * 100)
                Progress_Current = FileAddr + 1

                WriteRegister(HistogramAddrReg, FileAddr)
                ReadRegister(HistogramDataReg, FileData)
                HistogramDataArray(FileAddr) = FileData

                WriteRegister(HistogramAddrReg, FileAddr + &H4000)
                ReadRegister(HistogramDataReg, FileData)
                ' Slices are weighted by 2^16 and 2^32: low 5, middle 1 and high 0 give 65541,
                ' written as "00000000065541".
                HistogramDataArray(FileAddr) += FileData * 2 ^ 16

                WriteRegister(HistogramAddrReg, FileAddr + &H8000)
                ReadRegister(HistogramDataReg, FileData)
                HistogramDataArray(FileAddr) += FileData * 2 ^ 32
                File_Content &= Format(HistogramDataArray(FileAddr), "00000000000000") & vbCrLf
            Next
        Else
            Dim D1(1023) As Integer
            Dim D2(1023) As Integer
            Dim D3(1023) As Integer

            D2XX_Unit_NET.Sleep(1)
            ' The three bursts cover bins 0 to 1023 with offsets 0, &H4000 and &H8000, giving the
            ' low, middle and high words of each bin.
            ReadRegisterBurst(HistogramAddrReg, 0, 1023, HistogramDataReg, D1)
            D2XX_Unit_NET.Sleep(1)
            ReadRegisterBurst(HistogramAddrReg, &H4000, &H43FF, HistogramDataReg, D2)
            D2XX_Unit_NET.Sleep(1)
            ReadRegisterBurst(HistogramAddrReg, &H8000, &H83FF, HistogramDataReg, D3)

            For FileAddr = 0 To 1023
                HistogramDataArray(FileAddr) = D1(FileAddr) + D2(FileAddr) * 2 ^ 16 + D3(FileAddr) * 2 ^ 32
                File_Content &= Format(HistogramDataArray(FileAddr), "00000000000000") & vbCrLf
                Progress = Math.Round(FileAddr / (1023) * 100)
                Progress_Current = FileAddr + 1
            Next
        End If

        My.Computer.FileSystem.WriteAllText(System_Filename, File_Content, False)
    End Sub

    ''' <summary>
    ''' The settings dialog comes first and the file dialog second; Val reads the leading number of
    ''' the duration text, so blank text gives 0. The next poll issues the start, and
    ''' Histogram_Timer counts the seconds.
    ''' </summary>
    Private Sub RecordHistogramToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecordHistogramToolStripMenuItem.Click
        Dim File_Storage_Location As New SaveFileDialog

        File_Storage_Location.Filter = "Text Files (*.txt)|*.txt"
        File_Storage_Location.Title = "Save Received As"
        If HistogramSettingsForm.ShowDialog = Windows.Forms.DialogResult.OK Then

            Histogram_Duration = Val(HistogramSettingsForm.HistogramDurationTextBox.Text)

            If (File_Storage_Location.ShowDialog() = DialogResult.OK) And Len(File_Storage_Location.FileName) > 0 Then
                System_Filename = File_Storage_Location.FileName
                Trigger_Histogram_Recording = 1
                Histogram_Timer.Interval = 1000
                HistogramProgressCounter = 0
                Histogram_Timer.Start()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores 1 or 0; the completion handler checks the box only for a value of exactly 1.
    ''' </summary>
    Private Sub MaximizeButton_CheckedChanged(sender As Object, e As EventArgs) Handles MaximizeButton.CheckedChanged
        If MaximizeButton.Checked Then
            GUI_Control_Maximize = 1
            MaximizeButton.BackColor = Color.LightGreen
        Else
            GUI_Control_Maximize = 0
            MaximizeButton.BackColor = Color.Empty
        End If
    End Sub
    ''' <summary>
    ''' The restore, save and load buttons only raise flags; the next poll writes register 80 and
    ''' clears them.
    ''' </summary>
    Private Sub ButtonRestoreDefaults_Click(sender As Object, e As EventArgs) Handles ButtonRestoreDefaults.Click
        Restore_Defaults = 1
    End Sub

    Private Sub SaveOnBoardButton_Click(sender As Object, e As EventArgs) Handles SaveOnBoardButton.Click
        Save_On_Board = 1
    End Sub
    Private Sub LoadFromBoardButton_Click(sender As Object, e As EventArgs) Handles LoadFromBoardButton.Click
        Load_From_Board = 1
    End Sub

    ''' <summary>
    ''' Selecting the placeholder closes a USB link through ConnectUsbDeviceButton; a LAN link is
    ''' closed explicitly.
    ''' </summary>
    Private Sub DisconnectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DisconnectToolStripMenuItem.Click
        ToolStripDevice.HideDropDown()
        ComPortsBox.SelectedIndex = 0
        If IsConnectedByLAN Then LAN_Disconnect()
    End Sub

    Private Sub Show_Progress_Form()

        ProgressFormX.Show()
    End Sub

    ''' <summary>
    ''' Runs on the window's thread and reads progress fields written by the worker;
    ''' ProgressBar.Value takes Progress directly, which the readout loops keep between 0 and 100.
    ''' </summary>
    Private Sub Transfer_Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Transfer_Timer.Tick
        ProgressFormX.LabelProgressPercentage.Text = Progress & " %"
        ProgressFormX.Text = "Transferring Address " & Progress_Current & " of " & Progress_Max & "."
        ProgressFormX.ProgressBar.Value = Progress

        If Transfer_Complete = True Then
            ProgressFormX.Hide()
            Transfer_Timer.Stop()

            MsgBox("Data saved to " + System_Filename + ".")

            Transfer_Complete = False
        End If
    End Sub

    Private Sub ToolTip1_Popup(sender As Object, e As PopupEventArgs) Handles ToolTip1.Popup
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------
    '' Start of Harmonics Detection Stuff
    '-----------------------------------------------------------------------------------------------------------------------------

    ' Variables relating to Harmonics Detection Form
    Public HarmonicsDetectionFormStatus As Integer = 0
    ''' <summary>
    ''' Set to 1 by BGW_Init when the harmonics register reads below 8; the menu item opens the form
    ''' only in that case.
    ''' </summary>
    Private Harmonics_Detection_Possible As Integer = 0
    ''' <summary>
    ''' Starts True, so the first poll after the harmonics form opens writes the current harmonic
    ''' settings.
    ''' </summary>
    Public GUI_Harmonics_Value_Has_Changed As Boolean = True
    Public GUI_Harmonics_Detection_Enable As Integer = 0
    Public GUI_Harmonics_Selection234 As Integer = 1
    Public GUI_BNC_Output_Enable As Integer = 0
    Public GUI_Harmonics_Weightcontrol As Integer = 0
    Public GUI_Harmonics_Weightconstraints As Integer = 5
    Public GUI_Harmonics_WeightGain As Integer = 8
    Public GUI_Harmonics_Ext_Weight0 As Integer = 21845
    Public GUI_Harmonics_Ext_Weight1 As Integer = 21845
    Public GUI_Harmonics_Ext_Weight2 As Integer = 21845
    Public GUI_Harmonics_Int_Weight0 As Integer = 21845
    Public GUI_Harmonics_Int_Weight1 As Integer = 21845
    Public GUI_Harmonics_Int_Weight2 As Integer = 21845
    ''' <summary>
    ''' Overwritten by every poll while the harmonics form is open, and shown divided by 32768.
    ''' </summary>
    Public GUI_Harmonics_Prelest1 As Integer = 21845
    Public GUI_Harmonics_Prelest2 As Integer = 21845
    Public GUI_Harmonics_Prelest3 As Integer = 21845
    Public GUI_Harmonics_Autogain As Integer = 0

    'Harmonics Detection Variables - Get from normal registers
    Private Bessel_Feedback_Sample As Integer = 0


    'Harmonics Detection Register Address Definitions
    Private Const RegHarmonicsDetectionEnable As Integer = &H70
    Private Const RegHarmonicsExtWeight0 As Integer = &H72
    Private Const RegHarmonicsExtWeight1 As Integer = &H73
    Private Const RegHarmonicsExtWeight2 As Integer = &H74
    Private Const RegHarmonicsPrelest1 As Integer = &H7C
    Private Const RegHarmonicsPrelest2 As Integer = &H7D
    Private Const RegHarmonicsPrelest3 As Integer = &H7E

    Private Const RegHarmonicsFeedbackSample As Integer = 65

    ''' <summary>
    ''' Opening the form sets HarmonicsDetectionFormStatus, which makes the poll start reading and
    ''' writing the harmonic registers.
    ''' </summary>
    Private Sub HarmonicsDetectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HarmonicsDetectionToolStripMenuItem.Click
        If Harmonics_Detection_Possible = 0 Then
            MsgBox("This GALREVIO configuration does not support Harmonics Detection.")
            Exit Sub
        End If
        HarmonicsDetectionForm.Show()
        HarmonicsDetectionFormStatus = 1
    End Sub

#Region "NumericUpDowns"
    Private Sub EditLANSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditLANSettingsToolStripMenuItem.Click
        LanSettingsForm.Show()
    End Sub

    ''' <summary>
    ''' These handlers only update GUI_x. The next poll sees GUI_x differ from EPC_x and writes it.
    ''' They also fire when the completion handler sets Value.
    ''' </summary>
    Private Sub NumericUpDownDetectionMode_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownDetectionMode.ValueChanged
        GUI_DetectorSW = Convert.ToUInt16(NumericUpDownDetectionMode.Value)
    End Sub
    ''' <summary>
    ''' &amp;H100 matches bit 8 of register 8, so the poll can add this value to the detector mode
    ''' when writing.
    ''' </summary>
    Private Sub CheckBoxOpticalSw_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxOpticalSw.CheckedChanged
        If CheckBoxOpticalSw.Checked Then
            GUI_OpticalSW = &H100
        Else
            GUI_OpticalSW = 0
        End If
    End Sub

    Private Sub NumericUpDownDitherAmplitude_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownDitherAmplitude.ValueChanged
        GUI_Dither_Amplitude = Convert.ToUInt16(NumericUpDownDitherAmplitude.Value)
    End Sub

    Private Sub NumericUpDownControlGain_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownControlGain.ValueChanged
        GUI_Control_Gain = Convert.ToUInt16(NumericUpDownControlGain.Value)
    End Sub

    Private Sub NumericUpDownPhaseControlGain_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownPhaseControlGain.ValueChanged
        GUI_Phase_Control_Gain = Convert.ToUInt16(NumericUpDownPhaseControlGain.Value)
    End Sub

    Private Sub NumericUpDownErrorSignalDelay_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownErrorSignalDelay.ValueChanged
        GUI_Signal_Delay = Convert.ToUInt16(NumericUpDownErrorSignalDelay.Value)
    End Sub

    Private Sub NumericUpDownPhaseErrorDelay_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownPhaseErrorDelay.ValueChanged
        GUI_Phase_Delay = Convert.ToUInt16(NumericUpDownPhaseErrorDelay.Value)
    End Sub

    Private Sub NumericUpDownControlSpeed_ValueChanged(sender As Object, e As EventArgs) Handles NumericUpDownControlSpeed.ValueChanged
        GUI_Control_Speed = Convert.ToInt32(NumericUpDownControlSpeed.Value)
    End Sub

#End Region

    '-----------------------------------------------------------------------------------------------------------------------------
    '' End of Harmonics Detection Stuff
    '-----------------------------------------------------------------------------------------------------------------------------

End Class
