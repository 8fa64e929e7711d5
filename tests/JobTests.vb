Imports EpcUnit
Imports GALREVIO

''' <summary>
''' One test a job, through the program's windows against the EPC device stand-in.
''' </summary>
Public Class JobTests

    Private Shared Function Fresh() As EPC_User_Interface
        Return OnUi(Function()
                        GALREVIO.My.MySettings.Default.LastConnectedByLAN = True
                        GALREVIO.My.MySettings.Default.LastIpAddress = "127.0.0.1"
                        Dim Window As New EPC_User_Interface()
                        Window.Show()
                        Return Window
                    End Function)
    End Function

    <Fact>
    Public Sub Start_ListsTheUnitAndBringsBackTheLastLink()
        Dim Window As EPC_User_Interface = Fresh()
        Assert.Equal({"Please select device...", Unit.Description}, OnUi(Function() Window.ComPortsBox.Items.Cast(Of String)().ToArray()))
        Assert.True(OnUi(Function() Window.RadioButtonLanDevice.Checked AndAlso Window.TextBoxLanDevice.Text = "127.0.0.1"))
        Assert.True(OnUi(Function() Window.Icon IsNot Nothing AndAlso Window.PictureBox1.Image IsNot Nothing))
        OnUi(Sub() Window.Close())
    End Sub

    <Fact>
    Public Sub Start_WithNoUnitReachable_ListsOnlyThePlaceholder()
        Environment.SetEnvironmentVariable("EPC_USB_UNIT", "127.0.0.1:9")
        Try
            Dim Window As EPC_User_Interface = Fresh()
            Assert.Equal({"Please select device..."}, OnUi(Function() Window.ComPortsBox.Items.Cast(Of String)().ToArray()))
            OnUi(Sub() Window.Close())
        Finally
            Environment.SetEnvironmentVariable("EPC_USB_UNIT", Nothing)
        End Try
    End Sub

    Private Shared Sub ShowsTheIdentity(ByVal Main As EPC_User_Interface)
        Assert.Equal({Unit.Description, "S/N 00042", "Firmware Version: 1.0.6.1"}, OnUi(Function() {Main.LabelModuleType.Text, Main.LabelSerialNumber.Text, Main.LabelFirmwareVersion.Text}))
    End Sub

    <Fact>
    Public Sub UsbConnect_ThePickedDeviceShowsTheIdentity()
        ' Connected(True) links over LAN, since RecordsTheUnitsBins passes its ByLan flag here;
        ' the window is then moved to USB, where index 1 is the unit.
        Dim Main As EPC_User_Interface = Connected(True)
        OnUi(Sub() Main.RadioButtonUsbDevice.Checked = True)
        Assert.True(Until(Function() Not Main.Timer1.Enabled))
        OnUi(Sub() Main.ComPortsBox.SelectedIndex = 1)
        Assert.True(Until(Function() Main.LabelStatus.Text = "Status: Connected" AndAlso Main.USBDescriptor.Text = Unit.Description))
        ShowsTheIdentity(Main)
        Assert.False(GALREVIO.My.MySettings.Default.LastConnectedByLAN)
    End Sub

    <Fact>
    Public Sub LanConnect_ShowsTheIdentityAndSavesTheLink()
        OnUi(Sub() GALREVIO.My.MySettings.Default.LastIpAddress = "")
        Dim Main As EPC_User_Interface = Connected(True, Afresh:=True)
        ShowsTheIdentity(Main)
        Assert.True(GALREVIO.My.MySettings.Default.LastConnectedByLAN)
        Assert.Equal("127.0.0.1", GALREVIO.My.MySettings.Default.LastIpAddress)
        ' An address that does not parse fails like an unreachable one.
        OnUi(Sub() Main.DisconnectToolStripMenuItem.PerformClick())
        Assert.True(Until(Function() Not Main.Timer1.Enabled AndAlso Main.ButtonLanDeviceConnect.Enabled))
        OnUi(Sub() Main.TextBoxLanDevice.Text = "localhost")
        ClickAndAnswer(Sub() Main.ButtonLanDeviceConnect.PerformClick(), DialogResult.OK)
        Assert.True(Until(Function() GALREVIO.My.MySettings.Default.LastIpAddress = "localhost" AndAlso Main.LabelModuleType.Text = ""))
    End Sub

    <Fact>
    Public Sub LiveReadout_FollowsTheUnit()
        Dim Main As EPC_User_Interface = Connected(False)
        Unit.Write(64, 8192)
        Unit.Write(48, 1000)
        Unit.Write(49, 3000)
        ' The expected percentage is the register over 32768: 8192 gives 025.0 %, just as 16384
        ' gives 050.0 % in the harmonics test.
        Assert.True(Until(Function() Main.FeedbackSignalValue.Text = "(8192)" AndAlso Main.FeedbackSignalPercentage.Text = "025.0 %" AndAlso Main.IntensBarPanel.Width = 140 AndAlso
                              Main.LabelPhotoCurrent1.Text = "1000" AndAlso Main.PanelPhotoCurr1.Width = 34 AndAlso Main.LabelPhotoCurrent2.Text = "3000" AndAlso Main.PanelPhotoCurr2.Width = 103))
        Unit.Write(64, 16384)
        ' The cable pulled: the poll's reads fail, and its reconnect and messages run on the window's
        ' thread until it gives up; the last reading stays shown.
        Dim Poll As ComponentModel.BackgroundWorker = GetType(EPC_User_Interface).GetField("_BGW", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Main)
        Dim Cable As Reflection.FieldInfo = GetType(D2XX_Unit_NET).GetField("Cable", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        ' With this on, Windows Forms throws when a control is touched from another thread, so any
        ' reconnect or message box run from the worker fails the test.
        Control.CheckForIllegalCrossThreadCalls = True
        Try
            Assert.True(Until(Function() Main.FeedbackSignalValue.Text = "(16384)"))
            Dim Pulled As Net.Sockets.TcpClient = Cable.GetValue(Nothing)
            ' The field is cleared before the close, so every later D2XX call finds no cable and
            ' returns FT_INVALID_HANDLE instead of reading a closed stream.
            Cable.SetValue(Nothing, Nothing)
            Pulled.Close()
            ' The link counts as given up once the worker has stopped and the status reads not
            ' connected.
            Assert.True(Until(Function() Not Answered(DialogResult.OK) AndAlso Not Poll.IsBusy AndAlso Main.LabelStatus.Text = "Status: Not Connected"))
            Assert.Equal("(16384)", OnUi(Function() Main.FeedbackSignalValue.Text))
        Finally
            ' The flag is reset in Finally so that a failed assertion does not leave the check on
            ' for later tests.
            Control.CheckForIllegalCrossThreadCalls = False
        End Try
    End Sub

    <Fact>
    Public Sub ControlSettings_GoBothWays()
        Dim Main As EPC_User_Interface = Connected(True)
        Dim Addresses() As Integer = {1, 4, 34, 37, 32, 33, 35, 36, 8}
        ' A change on the unit, as its front panel makes it, is shown.
        For Each Setting In Addresses.Zip({3, 1, 120, 130, 4, 2, 25, 26, &H101}, Function(A, V) {A, V})
            Unit.Write(Setting(0), Setting(1))
        Next
        Assert.True(Until(Function() Main.ControlEnable.Checked AndAlso Main.MaximizeButton.Checked AndAlso Main.CheckBoxOpticalSw.Checked AndAlso
                              {Main.NumericUpDownControlGain.Value, Main.NumericUpDownPhaseControlGain.Value, Main.NumericUpDownControlSpeed.Value, Main.NumericUpDownDitherAmplitude.Value,
                               Main.NumericUpDownErrorSignalDelay.Value, Main.NumericUpDownPhaseErrorDelay.Value, Main.NumericUpDownDetectionMode.Value}.SequenceEqual({120D, 130D, 4D, 2D, 25D, 26D, 1D})))
        ' A change in the window is written.
        OnUi(Sub()
                 ' Register 1 goes from 3 (enabled) to 2, its power-on value, so only bit 0
                 ' changes with this box.
                 Main.ControlEnable.Checked = False
                 Main.MaximizeButton.Checked = False
                 Main.CheckBoxOpticalSw.Checked = False
                 Main.NumericUpDownControlGain.Value = 250
                 Main.NumericUpDownPhaseControlGain.Value = 300
                 Main.NumericUpDownControlSpeed.Value = 9
                 Main.NumericUpDownDitherAmplitude.Value = 6
                 Main.NumericUpDownErrorSignalDelay.Value = 40
                 Main.NumericUpDownPhaseErrorDelay.Value = 50
                 Main.NumericUpDownDetectionMode.Value = 2
             End Sub)
        ' The gains 250 and 300 land in registers 34 and 37, speed 9 and dither 6 in 32 and 33,
        ' and the delays 40 and 50 in 35 and 36.
        Assert.True(Until(Function() Addresses.Select(AddressOf Unit.Read).SequenceEqual({2, 0, 250, 300, 9, 6, 40, 50, 2})))
        ' Reads that fail over LAN change no setting in the window.
        Dim Link As Net.Sockets.Socket = GetType(EPC_User_Interface).GetField("TcpSocket", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Main)
        Link.Close()
        Threading.Thread.Sleep(1000)
        Assert.True(OnUi(Function() Main.NumericUpDownControlGain.Value = 250 AndAlso Main.NumericUpDownErrorSignalDelay.Value = 40))
        OnUi(Sub() Main.DisconnectToolStripMenuItem.PerformClick())
        Assert.True(Until(Function() Not Main.Timer1.Enabled))
    End Sub

    <Fact>
    Public Sub Buttons_SwapRestoreSaveAndLoad()
        Dim Main As EPC_User_Interface = Connected(False)
        ' The unit's Write case 2 swaps registers 48 and 49, the two photocurrents.
        Unit.Write(48, 1111)
        Unit.Write(49, 2222)
        OnUi(Sub() Main.ButtonSwapChannels.PerformClick())
        Assert.True(Until(Function() Unit.Read(48) = 2222 AndAlso Unit.Read(49) = 1111))
        ' Save on Board keeps the gain through a change on the unit, and Load from Board brings it back.
        Unit.Write(34, 333)
        Assert.True(Until(Function() Main.NumericUpDownControlGain.Value = 333))
        OnUi(Sub() Main.SaveOnBoardButton.PerformClick())
        ' Register 80 keeps the last board-memory command: 1 save, 2 load, 4 restore defaults.
        Assert.True(Until(Function() Unit.Read(80) = 1))
        Unit.Write(34, 444)
        Assert.True(Until(Function() Main.NumericUpDownControlGain.Value = 444))
        OnUi(Sub() Main.LoadFromBoardButton.PerformClick())
        Assert.True(Until(Function() Unit.Read(80) = 2 AndAlso Main.NumericUpDownControlGain.Value = 333))
        OnUi(Sub() Main.ButtonRestoreDefaults.PerformClick())
        ' 100 is the factory gain from the power-on table. Saved lives in the module, so the 333
        ' saved here remains the gain that PowerOn loads for the rest of the run.
        Assert.True(Until(Function() Unit.Read(80) = 4 AndAlso Main.NumericUpDownControlGain.Value = 100))
    End Sub

    <Fact>
    Public Sub ModuleReset_ResetsTheUnitAndReconnects()
        Dim Main As EPC_User_Interface = Connected(True)
        ' 48 is not a control register, so PowerOn takes it from the factory values, 2048, not the
        ' saved ones.
        Unit.Write(48, 5)
        Assert.True(Until(Function() Main.LabelPhotoCurrent1.Text = "5"))
        ClickAndAnswer(Sub() Main.ButtonModuleReset.PerformClick(), DialogResult.OK)
        Assert.True(Until(Function() Main.LabelPhotoCurrent1.Text = "2048" AndAlso Main.LabelStatus.Text = "Status: Connected" AndAlso Main.USBDescriptor.Text = "Network device"))
    End Sub

    <Fact>
    Public Sub DiagnosisFile_HoldsTheUnitsRegisters()
        Dim Main As EPC_User_Interface = Connected(False)
        Dim File As String = IO.Path.GetTempFileName()
        SetField(Main, "System_Filename", File)
        SetField(Main, "Trigger_Save_Diagnosis_File", CByte(1))
        ' The file has 1025 lines: a header, then registers 0 to 1023. Each fits five digits
        ' because a read is masked to 16 bits.
        Assert.True(Until(Function() IO.File.ReadAllLines(File).Length = 1025))
        Dim Lines() As String = IO.File.ReadAllLines(File)
        Assert.StartsWith("Data recorded ", Lines(0))
        Assert.Equal(Enumerable.Range(0, 1024).Select(Function(Address) Unit.Read(Address).ToString("00000")), Lines.Skip(1))
    End Sub

    ''' <summary>
    ''' Records about half a second, with one bin set to a count that needs all three words.
    ''' </summary>
    Private Shared Sub RecordsTheUnitsBins(ByVal ByLan As Boolean)
        Dim Main As EPC_User_Interface = Connected(ByLan)
        Dim File As String = IO.Path.GetTempFileName()
        SetField(Main, "System_Filename", File)
        SetField(Main, "Trigger_Histogram_Recording", CByte(1))
        Assert.True(Until(Function() Unit.Recording))
        Threading.Thread.Sleep(500)
        SyncLock Unit.Registers
            ' 5 + 3 × 65536 + 2 × 2^32 = 8590131205, which puts 5 in the low word, 3 in the middle
            ' and 2 in the high. Register 263 bits 14-15 pick these words as &H0000, &H4000 and
            ' &H8000. The lock is the one Sample counts under.
            Unit.Bins(7) = 5 + 3 * 65536L + (2L << 32)
        End SyncLock
        ' With the duration field left blank, the recording ends at the timer's first tick.
        SetField(Main, "Histogram_Duration", 0)
        SetField(Main, "HistogramProgressCounter", 0)
        ClickAndAnswer(Sub() Main.Histogram_Timer.Start(), DialogResult.OK)
        Assert.True(Until(Function() IO.File.ReadAllLines(File).Length = 1025))
        Dim Lines() As String = IO.File.ReadAllLines(File)
        ' Lines(8) is bin 7, after the header, padded to 14 digits.
        Assert.Equal("00008590131205", Lines(8))
        ' Sample counts into bin (feedback − register 274) \ 32; at feedback 16384 with no offset,
        ' that is bin 512.
        Assert.True(Unit.Bins(Unit.Read(64) \ 32) > 0)
        Assert.Equal(Unit.Bins.Select(Function(Count) Count.ToString("00000000000000")), Lines.Skip(1))
    End Sub

    <Fact>
    Public Sub Histogram_BurstReadOverUsb()
        ' Over USB the unit serves Y bursts: slot 3 steps the address register from the first to
        ' the last address and sends each data word, low byte first.
        RecordsTheUnitsBins(False)
    End Sub

    <Fact>
    Public Sub Histogram_WordByWordOverLan()
        ' Over LAN each word is a separate register read in a 77 frame, answered high byte first.
        RecordsTheUnitsBins(True)
    End Sub

    <Fact>
    Public Sub HarmonicsDetection_WritesTheSwitchesAndWeightsAndShowsTheReadings()
        Dim Main As EPC_User_Interface = Connected(False)
        OnUi(Sub() Main.HarmonicsDetectionToolStripMenuItem.PerformClick())
        Dim Harmonics As HarmonicsDetectionForm = OnUi(Function() GALREVIO.My.MyProject.Forms.HarmonicsDetectionForm)
        ' Weight boxes left empty are set as zero weights.
        OnUi(Sub()
                 Harmonics.TextBoxWeight0.Text = ""
                 Harmonics.TextBoxWeight1.Text = ""
                 Harmonics.TextBoxWeight2.Text = ""
                 Harmonics.Button_Set_External_Weights.PerformClick()
             End Sub)
        ' Registers &H72 to &H74 held 21845 each at power-on, so zeros show that the empty boxes
        ' were written.
        Assert.True(Until(Function() {&H72, &H73, &H74}.Select(AddressOf Unit.Read).SequenceEqual({0, 0, 0})))
        OnUi(Sub()
                 Click(Harmonics.Button_Detect234)
                 If Main.GUI_Harmonics_Detection_Enable = 0 Then Click(Harmonics.Button_Detect_Harmonics)
                 If Main.GUI_BNC_Output_Enable <> 0 Then Click(Harmonics.Button_BNC_Output_Enable)
                 Harmonics.ComboBox_Weight_Constraint.SelectedIndex = 2
                 Harmonics.Button_Set_External_Weights.PerformClick()
             End Sub)
        ' The expected weights add up to 65535, just as the three power-on values of 21845 do.
        Assert.True(Until(Function() {&H70, &H72, &H73, &H74}.Select(AddressOf Unit.Read).SequenceEqual({5, 21692, 22151, 21692})))
        Unit.Write(65, 16384)
        ' Each expected reading is its register over 32768: 16384, 8192 and 32768 give 0.500,
        ' 0.250 and 1.000.
        Unit.Write(&H7C, 16384)
        Unit.Write(&H7D, 8192)
        Unit.Write(&H7E, 32768)
        Assert.True(Until(Function() Harmonics.LabelHarmonicsFeedbackSignalPercentage.Text = "050.0 %" AndAlso Harmonics.IntensBarPanel.Width = 270 AndAlso
                              {Harmonics.Label_Prelest1.Text, Harmonics.Label_Prelest2.Text, Harmonics.Label_Prelest3.Text}.SequenceEqual({"0.500", "0.250", "1.000"})))
        OnUi(Sub() Harmonics.Button_Harmonics_Close.PerformClick())
    End Sub

    <Fact>
    Public Sub EditLanSettings_ShowsAndWritesTheUnitsNetworkRegisters()
        Dim Main As EPC_User_Interface = Connected(False)
        OnUi(Sub() Main.EditLANSettingsToolStripMenuItem.PerformClick())
        Dim Lan As LanSettingsForm = OnUi(Function() GALREVIO.My.MyProject.Forms.LanSettingsForm)
        ' Registers 331 to 339 give the address, gateway and subnet index. Registers 340 to 345
        ' hold &H56, &H34, &H12, 0, 0, 2, shown in reverse.
        Assert.Equal({"127.0.0.1", "127.0.0.1", "8", "MAC: 02-00-00-12-34-56"}, OnUi(Function() {Lan.TextBoxIP.Text, Lan.TextBoxGateway.Text, Lan.NumericUpDownSubnetIndex.Value.ToString(), Lan.LabelMAC.Text}))
        OnUi(Sub()
                 Lan.TextBoxIP.Text = ""
                 Lan.OK_Button.PerformClick()
             End Sub)
        ' An empty address does not parse, so the form stays open, the write flag stays off and
        ' the registers keep their power-on values.
        Assert.True(OnUi(Function() Lan.Visible AndAlso Not Main.WriteLANSettings))
        Assert.Equal({127, 0, 0, 1, 127, 0, 0, 1, 8}, Enumerable.Range(331, 9).Select(AddressOf Unit.Read))
        OnUi(Sub()
                 Lan.TextBoxIP.Text = "127.0.0.2"
                 Lan.TextBoxGateway.Text = "127.0.0.3"
                 Lan.NumericUpDownSubnetIndex.Value = 9
                 Lan.OK_Button.PerformClick()
             End Sub)
        ' The poll writes the stored bytes after the form closes, so the test waits for them.
        Assert.True(Until(Function() Enumerable.Range(331, 9).Select(AddressOf Unit.Read).SequenceEqual({127, 0, 0, 2, 127, 0, 0, 3, 9})))
    End Sub

    <Fact>
    Public Sub About_ShowsTheVersion()
        Dim Main As EPC_User_Interface = Connected(False)
        OnUi(Sub() Main.AboutToolStripMenuItem.PerformClick())
        Dim About As AboutBox1 = OnUi(Function() GALREVIO.My.MyProject.Forms.AboutBox1)
        Assert.Equal("Version 1.0.6.5", OnUi(Function() About.LabelVersion.Text))
        OnUi(Sub() About.OKButton.PerformClick())
        Assert.True(OnUi(Function() About.IsDisposed))
    End Sub

    <Fact>
    Public Sub DisconnectAndClose_DropTheLinkAndStopThePoll()
        Dim Main As EPC_User_Interface = Connected(False)
        OnUi(Sub() Main.DisconnectToolStripMenuItem.PerformClick())
        Assert.True(Until(Function() Main.LabelStatus.Text = "Status: Not Connected" AndAlso Main.LabelModuleType.Text = "" AndAlso Main.USBDescriptor.Text = "" AndAlso Not Main.Timer1.Enabled))
        OnUi(Sub() Main.RadioButtonLanDevice.Checked = True)
        Assert.True(OnUi(Function() Main.ButtonLanDeviceConnect.Enabled))
        OnUi(Sub() Main.CloseButton.PerformClick())
        Assert.True(OnUi(Function() Main.IsDisposed))
    End Sub
End Class
