<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EPC_User_Interface
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EPC_User_Interface))
        Me.ControlEnable = New System.Windows.Forms.CheckBox()
        Me.FeedbackSampleLabel = New System.Windows.Forms.Label()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.ButtonRestoreDefaults = New System.Windows.Forms.Button()
        Me.ButtonSwapChannels = New System.Windows.Forms.Button()
        Me.ButtonModuleReset = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStripDevice = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisconnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateDiagnosisFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecordHistogramToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HarmonicsDetectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.FeedbackSignalPercentage = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.USBDescriptor = New System.Windows.Forms.Label()
        Me.LabelFirmwareVersion = New System.Windows.Forms.Label()
        Me.LabelSerialNumber = New System.Windows.Forms.Label()
        Me.LabelModuleType = New System.Windows.Forms.Label()
        Me.MaximizeButton = New System.Windows.Forms.CheckBox()
        Me.SaveOnBoardButton = New System.Windows.Forms.Button()
        Me.LoadFromBoardButton = New System.Windows.Forms.Button()
        Me.Histogram_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.Transfer_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelStatus = New System.Windows.Forms.Label()
        Me.GroupBoxControls = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.NumericUpDownPhaseErrorDelay = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.NumericUpDownPhaseControlGain = New System.Windows.Forms.NumericUpDown()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.NumericUpDownDetectionMode = New System.Windows.Forms.NumericUpDown()
        Me.CheckBoxOpticalSw = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.NumericUpDownControlSpeed = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumericUpDownErrorSignalDelay = New System.Windows.Forms.NumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDownControlGain = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NumericUpDownDitherAmplitude = New System.Windows.Forms.NumericUpDown()
        Me.GroupBoxPhotocurrents = New System.Windows.Forms.GroupBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PanelPhotoCurr1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PanelPhotoCurr2 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelPhotoCurrent2 = New System.Windows.Forms.Label()
        Me.LabelPhotoCurrent1 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ComPortsBox = New System.Windows.Forms.ComboBox()
        Me.TextBoxLanDevice = New System.Windows.Forms.TextBox()
        Me.ButtonLanDeviceConnect = New System.Windows.Forms.Button()
        Me.RadioButtonUsbDevice = New System.Windows.Forms.RadioButton()
        Me.RadioButtonLanDevice = New System.Windows.Forms.RadioButton()
        Me.FeedbackSignalValue = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.IntensBarPanel = New System.Windows.Forms.Panel()
        Me.EditLANSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxControls.SuspendLayout()
        CType(Me.NumericUpDownPhaseErrorDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownPhaseControlGain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.NumericUpDownDetectionMode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownControlSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownErrorSignalDelay, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownControlGain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownDitherAmplitude, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBoxPhotocurrents.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ControlEnable
        '
        Me.ControlEnable.Appearance = System.Windows.Forms.Appearance.Button
        Me.ControlEnable.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ControlEnable.FlatAppearance.CheckedBackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ControlEnable.Location = New System.Drawing.Point(15, 22)
        Me.ControlEnable.Name = "ControlEnable"
        Me.ControlEnable.Size = New System.Drawing.Size(107, 23)
        Me.ControlEnable.TabIndex = 0
        Me.ControlEnable.Text = "Control Enable"
        Me.ControlEnable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ControlEnable.UseVisualStyleBackColor = True
        '
        'FeedbackSampleLabel
        '
        Me.FeedbackSampleLabel.AutoSize = True
        Me.FeedbackSampleLabel.Location = New System.Drawing.Point(64, 76)
        Me.FeedbackSampleLabel.Name = "FeedbackSampleLabel"
        Me.FeedbackSampleLabel.Size = New System.Drawing.Size(87, 13)
        Me.FeedbackSampleLabel.TabIndex = 2
        Me.FeedbackSampleLabel.Text = "Feedback Signal"
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(497, 388)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(99, 23)
        Me.CloseButton.TabIndex = 5
        Me.CloseButton.Text = "Close"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'ButtonRestoreDefaults
        '
        Me.ButtonRestoreDefaults.Location = New System.Drawing.Point(204, 175)
        Me.ButtonRestoreDefaults.Name = "ButtonRestoreDefaults"
        Me.ButtonRestoreDefaults.Size = New System.Drawing.Size(99, 23)
        Me.ButtonRestoreDefaults.TabIndex = 12
        Me.ButtonRestoreDefaults.Text = "Restore Defaults"
        Me.ButtonRestoreDefaults.UseVisualStyleBackColor = True
        '
        'ButtonSwapChannels
        '
        Me.ButtonSwapChannels.Location = New System.Drawing.Point(15, 74)
        Me.ButtonSwapChannels.Name = "ButtonSwapChannels"
        Me.ButtonSwapChannels.Size = New System.Drawing.Size(107, 23)
        Me.ButtonSwapChannels.TabIndex = 13
        Me.ButtonSwapChannels.Text = "Swap Channels"
        Me.ButtonSwapChannels.UseVisualStyleBackColor = True
        '
        'ButtonModuleReset
        '
        Me.ButtonModuleReset.Location = New System.Drawing.Point(15, 100)
        Me.ButtonModuleReset.Name = "ButtonModuleReset"
        Me.ButtonModuleReset.Size = New System.Drawing.Size(107, 23)
        Me.ButtonModuleReset.TabIndex = 14
        Me.ButtonModuleReset.Text = "Module Reset"
        Me.ButtonModuleReset.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.SystemColors.Control
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDevice, Me.ToolStripMenuItem1, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(599, 24)
        Me.MenuStrip1.TabIndex = 15
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ToolStripDevice
        '
        Me.ToolStripDevice.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisconnectToolStripMenuItem})
        Me.ToolStripDevice.Name = "ToolStripDevice"
        Me.ToolStripDevice.Size = New System.Drawing.Size(54, 20)
        Me.ToolStripDevice.Text = "Device"
        '
        'DisconnectToolStripMenuItem
        '
        Me.DisconnectToolStripMenuItem.Name = "DisconnectToolStripMenuItem"
        Me.DisconnectToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.DisconnectToolStripMenuItem.Text = "Disconnect"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CreateDiagnosisFileToolStripMenuItem, Me.RecordHistogramToolStripMenuItem, Me.HarmonicsDetectionToolStripMenuItem, Me.EditLANSettingsToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(46, 20)
        Me.ToolStripMenuItem1.Text = "Tools"
        '
        'CreateDiagnosisFileToolStripMenuItem
        '
        Me.CreateDiagnosisFileToolStripMenuItem.Name = "CreateDiagnosisFileToolStripMenuItem"
        Me.CreateDiagnosisFileToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.CreateDiagnosisFileToolStripMenuItem.Text = "Create Diagnosis Report ..."
        '
        'RecordHistogramToolStripMenuItem
        '
        Me.RecordHistogramToolStripMenuItem.Name = "RecordHistogramToolStripMenuItem"
        Me.RecordHistogramToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.RecordHistogramToolStripMenuItem.Text = "Record Histogram ..."
        '
        'HarmonicsDetectionToolStripMenuItem
        '
        Me.HarmonicsDetectionToolStripMenuItem.Name = "HarmonicsDetectionToolStripMenuItem"
        Me.HarmonicsDetectionToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.HarmonicsDetectionToolStripMenuItem.Text = "Harmonics (Bessel) Detection ..."
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HelpToolStripMenuItem.Text = "Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.AboutToolStripMenuItem.Text = "About ..."
        '
        'FeedbackSignalPercentage
        '
        Me.FeedbackSignalPercentage.AutoSize = True
        Me.FeedbackSignalPercentage.Location = New System.Drawing.Point(22, 76)
        Me.FeedbackSignalPercentage.Name = "FeedbackSignalPercentage"
        Me.FeedbackSignalPercentage.Size = New System.Drawing.Size(24, 13)
        Me.FeedbackSignalPercentage.TabIndex = 24
        Me.FeedbackSignalPercentage.Text = "0 %"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.USBDescriptor)
        Me.GroupBox1.Controls.Add(Me.LabelFirmwareVersion)
        Me.GroupBox1.Controls.Add(Me.LabelSerialNumber)
        Me.GroupBox1.Controls.Add(Me.LabelModuleType)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 221)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(231, 110)
        Me.GroupBox1.TabIndex = 25
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Connected To:"
        '
        'USBDescriptor
        '
        Me.USBDescriptor.AutoSize = True
        Me.USBDescriptor.Location = New System.Drawing.Point(6, 25)
        Me.USBDescriptor.Name = "USBDescriptor"
        Me.USBDescriptor.Size = New System.Drawing.Size(55, 13)
        Me.USBDescriptor.TabIndex = 4
        Me.USBDescriptor.Text = "Descriptor"
        '
        'LabelFirmwareVersion
        '
        Me.LabelFirmwareVersion.AutoSize = True
        Me.LabelFirmwareVersion.Location = New System.Drawing.Point(6, 85)
        Me.LabelFirmwareVersion.Name = "LabelFirmwareVersion"
        Me.LabelFirmwareVersion.Size = New System.Drawing.Size(87, 13)
        Me.LabelFirmwareVersion.TabIndex = 2
        Me.LabelFirmwareVersion.Text = "Firmware Version"
        '
        'LabelSerialNumber
        '
        Me.LabelSerialNumber.AutoSize = True
        Me.LabelSerialNumber.Location = New System.Drawing.Point(6, 65)
        Me.LabelSerialNumber.Name = "LabelSerialNumber"
        Me.LabelSerialNumber.Size = New System.Drawing.Size(73, 13)
        Me.LabelSerialNumber.TabIndex = 1
        Me.LabelSerialNumber.Text = "Serial Number"
        '
        'LabelModuleType
        '
        Me.LabelModuleType.AutoSize = True
        Me.LabelModuleType.Location = New System.Drawing.Point(6, 45)
        Me.LabelModuleType.Name = "LabelModuleType"
        Me.LabelModuleType.Size = New System.Drawing.Size(69, 13)
        Me.LabelModuleType.TabIndex = 0
        Me.LabelModuleType.Text = "Module Type"
        '
        'MaximizeButton
        '
        Me.MaximizeButton.Appearance = System.Windows.Forms.Appearance.Button
        Me.MaximizeButton.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.MaximizeButton.Location = New System.Drawing.Point(15, 48)
        Me.MaximizeButton.Name = "MaximizeButton"
        Me.MaximizeButton.Size = New System.Drawing.Size(107, 23)
        Me.MaximizeButton.TabIndex = 29
        Me.MaximizeButton.Text = "Maximize"
        Me.MaximizeButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.MaximizeButton.UseVisualStyleBackColor = True
        '
        'SaveOnBoardButton
        '
        Me.SaveOnBoardButton.Location = New System.Drawing.Point(204, 227)
        Me.SaveOnBoardButton.Name = "SaveOnBoardButton"
        Me.SaveOnBoardButton.Size = New System.Drawing.Size(99, 23)
        Me.SaveOnBoardButton.TabIndex = 31
        Me.SaveOnBoardButton.Text = "Save on Board"
        Me.SaveOnBoardButton.UseVisualStyleBackColor = True
        '
        'LoadFromBoardButton
        '
        Me.LoadFromBoardButton.Location = New System.Drawing.Point(204, 201)
        Me.LoadFromBoardButton.Name = "LoadFromBoardButton"
        Me.LoadFromBoardButton.Size = New System.Drawing.Size(99, 23)
        Me.LoadFromBoardButton.TabIndex = 37
        Me.LoadFromBoardButton.Text = "Load From Board"
        Me.LoadFromBoardButton.UseVisualStyleBackColor = True
        '
        'Histogram_Timer
        '
        Me.Histogram_Timer.Interval = 1000
        '
        'Transfer_Timer
        '
        Me.Transfer_Timer.Interval = 500
        '
        'LabelStatus
        '
        Me.LabelStatus.AutoSize = True
        Me.LabelStatus.Location = New System.Drawing.Point(13, 39)
        Me.LabelStatus.Name = "LabelStatus"
        Me.LabelStatus.Size = New System.Drawing.Size(115, 13)
        Me.LabelStatus.TabIndex = 41
        Me.LabelStatus.Text = "Status: Not Connected"
        '
        'GroupBoxControls
        '
        Me.GroupBoxControls.Controls.Add(Me.Label8)
        Me.GroupBoxControls.Controls.Add(Me.NumericUpDownPhaseErrorDelay)
        Me.GroupBoxControls.Controls.Add(Me.Label9)
        Me.GroupBoxControls.Controls.Add(Me.NumericUpDownPhaseControlGain)
        Me.GroupBoxControls.Controls.Add(Me.GroupBox2)
        Me.GroupBoxControls.Controls.Add(Me.Label7)
        Me.GroupBoxControls.Controls.Add(Me.NumericUpDownControlSpeed)
        Me.GroupBoxControls.Controls.Add(Me.Label6)
        Me.GroupBoxControls.Controls.Add(Me.NumericUpDownErrorSignalDelay)
        Me.GroupBoxControls.Controls.Add(Me.Label5)
        Me.GroupBoxControls.Controls.Add(Me.NumericUpDownControlGain)
        Me.GroupBoxControls.Controls.Add(Me.Label4)
        Me.GroupBoxControls.Controls.Add(Me.NumericUpDownDitherAmplitude)
        Me.GroupBoxControls.Controls.Add(Me.LoadFromBoardButton)
        Me.GroupBoxControls.Controls.Add(Me.SaveOnBoardButton)
        Me.GroupBoxControls.Controls.Add(Me.MaximizeButton)
        Me.GroupBoxControls.Controls.Add(Me.ButtonModuleReset)
        Me.GroupBoxControls.Controls.Add(Me.ButtonSwapChannels)
        Me.GroupBoxControls.Controls.Add(Me.ButtonRestoreDefaults)
        Me.GroupBoxControls.Controls.Add(Me.ControlEnable)
        Me.GroupBoxControls.Location = New System.Drawing.Point(249, 127)
        Me.GroupBoxControls.Name = "GroupBoxControls"
        Me.GroupBoxControls.Size = New System.Drawing.Size(328, 256)
        Me.GroupBoxControls.TabIndex = 42
        Me.GroupBoxControls.TabStop = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(169, 123)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(95, 13)
        Me.Label8.TabIndex = 55
        Me.Label8.Text = "Phase Error Delay:"
        '
        'NumericUpDownPhaseErrorDelay
        '
        Me.NumericUpDownPhaseErrorDelay.Location = New System.Drawing.Point(264, 120)
        Me.NumericUpDownPhaseErrorDelay.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumericUpDownPhaseErrorDelay.Name = "NumericUpDownPhaseErrorDelay"
        Me.NumericUpDownPhaseErrorDelay.Size = New System.Drawing.Size(39, 20)
        Me.NumericUpDownPhaseErrorDelay.TabIndex = 54
        Me.NumericUpDownPhaseErrorDelay.Value = New Decimal(New Integer() {24, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(162, 148)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(101, 13)
        Me.Label9.TabIndex = 53
        Me.Label9.Text = "Phase Control Gain:"
        '
        'NumericUpDownPhaseControlGain
        '
        Me.NumericUpDownPhaseControlGain.Location = New System.Drawing.Point(264, 145)
        Me.NumericUpDownPhaseControlGain.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownPhaseControlGain.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownPhaseControlGain.Name = "NumericUpDownPhaseControlGain"
        Me.NumericUpDownPhaseControlGain.Size = New System.Drawing.Size(39, 20)
        Me.NumericUpDownPhaseControlGain.TabIndex = 52
        Me.NumericUpDownPhaseControlGain.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.NumericUpDownDetectionMode)
        Me.GroupBox2.Controls.Add(Me.CheckBoxOpticalSw)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(15, 132)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(132, 85)
        Me.GroupBox2.TabIndex = 51
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Optional:"
        '
        'NumericUpDownDetectionMode
        '
        Me.NumericUpDownDetectionMode.Location = New System.Drawing.Point(92, 53)
        Me.NumericUpDownDetectionMode.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDownDetectionMode.Name = "NumericUpDownDetectionMode"
        Me.NumericUpDownDetectionMode.Size = New System.Drawing.Size(27, 20)
        Me.NumericUpDownDetectionMode.TabIndex = 40
        '
        'CheckBoxOpticalSw
        '
        Me.CheckBoxOpticalSw.AutoSize = True
        Me.CheckBoxOpticalSw.Location = New System.Drawing.Point(15, 27)
        Me.CheckBoxOpticalSw.Name = "CheckBoxOpticalSw"
        Me.CheckBoxOpticalSw.Size = New System.Drawing.Size(94, 17)
        Me.CheckBoxOpticalSw.TabIndex = 42
        Me.CheckBoxOpticalSw.Text = "Optical Switch"
        Me.CheckBoxOpticalSw.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(81, 13)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "Detector Mode:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(155, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(108, 13)
        Me.Label7.TabIndex = 50
        Me.Label7.Text = "Averaging Time Exp.:"
        '
        'NumericUpDownControlSpeed
        '
        Me.NumericUpDownControlSpeed.Location = New System.Drawing.Point(264, 45)
        Me.NumericUpDownControlSpeed.Maximum = New Decimal(New Integer() {17, 0, 0, 0})
        Me.NumericUpDownControlSpeed.Name = "NumericUpDownControlSpeed"
        Me.NumericUpDownControlSpeed.Size = New System.Drawing.Size(39, 20)
        Me.NumericUpDownControlSpeed.TabIndex = 49
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(169, 73)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(94, 13)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "Error Signal Delay:"
        '
        'NumericUpDownErrorSignalDelay
        '
        Me.NumericUpDownErrorSignalDelay.Location = New System.Drawing.Point(264, 70)
        Me.NumericUpDownErrorSignalDelay.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.NumericUpDownErrorSignalDelay.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.NumericUpDownErrorSignalDelay.Name = "NumericUpDownErrorSignalDelay"
        Me.NumericUpDownErrorSignalDelay.Size = New System.Drawing.Size(39, 20)
        Me.NumericUpDownErrorSignalDelay.TabIndex = 47
        Me.NumericUpDownErrorSignalDelay.Value = New Decimal(New Integer() {24, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(194, 98)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(68, 13)
        Me.Label5.TabIndex = 46
        Me.Label5.Text = "Control Gain:"
        '
        'NumericUpDownControlGain
        '
        Me.NumericUpDownControlGain.Location = New System.Drawing.Point(264, 95)
        Me.NumericUpDownControlGain.Maximum = New Decimal(New Integer() {999, 0, 0, 0})
        Me.NumericUpDownControlGain.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDownControlGain.Name = "NumericUpDownControlGain"
        Me.NumericUpDownControlGain.Size = New System.Drawing.Size(39, 20)
        Me.NumericUpDownControlGain.TabIndex = 45
        Me.NumericUpDownControlGain.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(173, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 13)
        Me.Label4.TabIndex = 44
        Me.Label4.Text = "Dither Amplitude:"
        '
        'NumericUpDownDitherAmplitude
        '
        Me.NumericUpDownDitherAmplitude.Location = New System.Drawing.Point(264, 20)
        Me.NumericUpDownDitherAmplitude.Maximum = New Decimal(New Integer() {7, 0, 0, 0})
        Me.NumericUpDownDitherAmplitude.Name = "NumericUpDownDitherAmplitude"
        Me.NumericUpDownDitherAmplitude.Size = New System.Drawing.Size(39, 20)
        Me.NumericUpDownDitherAmplitude.TabIndex = 43
        '
        'GroupBoxPhotocurrents
        '
        Me.GroupBoxPhotocurrents.Controls.Add(Me.Panel4)
        Me.GroupBoxPhotocurrents.Controls.Add(Me.Panel2)
        Me.GroupBoxPhotocurrents.Controls.Add(Me.Label3)
        Me.GroupBoxPhotocurrents.Controls.Add(Me.LabelPhotoCurrent2)
        Me.GroupBoxPhotocurrents.Controls.Add(Me.LabelPhotoCurrent1)
        Me.GroupBoxPhotocurrents.Controls.Add(Me.Label1)
        Me.GroupBoxPhotocurrents.Location = New System.Drawing.Point(12, 127)
        Me.GroupBoxPhotocurrents.Name = "GroupBoxPhotocurrents"
        Me.GroupBoxPhotocurrents.Size = New System.Drawing.Size(231, 71)
        Me.GroupBoxPhotocurrents.TabIndex = 26
        Me.GroupBoxPhotocurrents.TabStop = False
        Me.GroupBoxPhotocurrents.Text = "Photoreceiver Currents / Bias Voltages:"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.Panel4.Controls.Add(Me.PanelPhotoCurr1)
        Me.Panel4.Location = New System.Drawing.Point(32, 22)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(140, 14)
        Me.Panel4.TabIndex = 111
        '
        'PanelPhotoCurr1
        '
        Me.PanelPhotoCurr1.BackColor = System.Drawing.Color.Yellow
        Me.PanelPhotoCurr1.Location = New System.Drawing.Point(1, 1)
        Me.PanelPhotoCurr1.Name = "PanelPhotoCurr1"
        Me.PanelPhotoCurr1.Size = New System.Drawing.Size(60, 14)
        Me.PanelPhotoCurr1.TabIndex = 109
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.Panel2.Controls.Add(Me.PanelPhotoCurr2)
        Me.Panel2.Location = New System.Drawing.Point(32, 42)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(140, 14)
        Me.Panel2.TabIndex = 110
        '
        'PanelPhotoCurr2
        '
        Me.PanelPhotoCurr2.BackColor = System.Drawing.Color.Yellow
        Me.PanelPhotoCurr2.Location = New System.Drawing.Point(1, 1)
        Me.PanelPhotoCurr2.Name = "PanelPhotoCurr2"
        Me.PanelPhotoCurr2.Size = New System.Drawing.Size(60, 14)
        Me.PanelPhotoCurr2.TabIndex = 109
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(19, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "2.:"
        '
        'LabelPhotoCurrent2
        '
        Me.LabelPhotoCurrent2.AutoSize = True
        Me.LabelPhotoCurrent2.Location = New System.Drawing.Point(186, 44)
        Me.LabelPhotoCurrent2.Name = "LabelPhotoCurrent2"
        Me.LabelPhotoCurrent2.Size = New System.Drawing.Size(31, 13)
        Me.LabelPhotoCurrent2.TabIndex = 7
        Me.LabelPhotoCurrent2.Text = "4095"
        '
        'LabelPhotoCurrent1
        '
        Me.LabelPhotoCurrent1.AutoSize = True
        Me.LabelPhotoCurrent1.Location = New System.Drawing.Point(186, 21)
        Me.LabelPhotoCurrent1.Name = "LabelPhotoCurrent1"
        Me.LabelPhotoCurrent1.Size = New System.Drawing.Size(31, 13)
        Me.LabelPhotoCurrent1.TabIndex = 6
        Me.LabelPhotoCurrent1.Text = "4095"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(19, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "1.:"
        '
        'ComPortsBox
        '
        Me.ComPortsBox.FormattingEnabled = True
        Me.ComPortsBox.Location = New System.Drawing.Point(342, 12)
        Me.ComPortsBox.Name = "ComPortsBox"
        Me.ComPortsBox.Size = New System.Drawing.Size(245, 21)
        Me.ComPortsBox.TabIndex = 43
        '
        'TextBoxLanDevice
        '
        Me.TextBoxLanDevice.Location = New System.Drawing.Point(342, 39)
        Me.TextBoxLanDevice.Name = "TextBoxLanDevice"
        Me.TextBoxLanDevice.Size = New System.Drawing.Size(164, 20)
        Me.TextBoxLanDevice.TabIndex = 44
        '
        'ButtonLanDeviceConnect
        '
        Me.ButtonLanDeviceConnect.Location = New System.Drawing.Point(512, 38)
        Me.ButtonLanDeviceConnect.Name = "ButtonLanDeviceConnect"
        Me.ButtonLanDeviceConnect.Size = New System.Drawing.Size(75, 21)
        Me.ButtonLanDeviceConnect.TabIndex = 45
        Me.ButtonLanDeviceConnect.Text = "Connect"
        Me.ButtonLanDeviceConnect.UseVisualStyleBackColor = True
        '
        'RadioButtonUsbDevice
        '
        Me.RadioButtonUsbDevice.AutoSize = True
        Me.RadioButtonUsbDevice.Checked = True
        Me.RadioButtonUsbDevice.Location = New System.Drawing.Point(249, 13)
        Me.RadioButtonUsbDevice.Name = "RadioButtonUsbDevice"
        Me.RadioButtonUsbDevice.Size = New System.Drawing.Size(84, 17)
        Me.RadioButtonUsbDevice.TabIndex = 46
        Me.RadioButtonUsbDevice.TabStop = True
        Me.RadioButtonUsbDevice.Text = "USB Device"
        Me.RadioButtonUsbDevice.UseVisualStyleBackColor = True
        '
        'RadioButtonLanDevice
        '
        Me.RadioButtonLanDevice.AutoSize = True
        Me.RadioButtonLanDevice.Location = New System.Drawing.Point(249, 40)
        Me.RadioButtonLanDevice.Name = "RadioButtonLanDevice"
        Me.RadioButtonLanDevice.Size = New System.Drawing.Size(83, 17)
        Me.RadioButtonLanDevice.TabIndex = 47
        Me.RadioButtonLanDevice.Text = "LAN Device"
        Me.RadioButtonLanDevice.UseVisualStyleBackColor = True
        '
        'FeedbackSignalValue
        '
        Me.FeedbackSignalValue.AutoSize = True
        Me.FeedbackSignalValue.Location = New System.Drawing.Point(148, 76)
        Me.FeedbackSignalValue.Name = "FeedbackSignalValue"
        Me.FeedbackSignalValue.Size = New System.Drawing.Size(37, 13)
        Me.FeedbackSignalValue.TabIndex = 48
        Me.FeedbackSignalValue.Text = "(1000)"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.Panel1.Controls.Add(Me.IntensBarPanel)
        Me.Panel1.Location = New System.Drawing.Point(19, 94)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(562, 16)
        Me.Panel1.TabIndex = 108
        '
        'IntensBarPanel
        '
        Me.IntensBarPanel.BackColor = System.Drawing.Color.Yellow
        Me.IntensBarPanel.Location = New System.Drawing.Point(1, 1)
        Me.IntensBarPanel.Name = "IntensBarPanel"
        Me.IntensBarPanel.Size = New System.Drawing.Size(60, 14)
        Me.IntensBarPanel.TabIndex = 109
        '
        'EditLANSettingsToolStripMenuItem
        '
        Me.EditLANSettingsToolStripMenuItem.Enabled = False
        Me.EditLANSettingsToolStripMenuItem.Name = "EditLANSettingsToolStripMenuItem"
        Me.EditLANSettingsToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.EditLANSettingsToolStripMenuItem.Text = "Edit LAN Settings..."
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.logo_80px
        Me.PictureBox1.Location = New System.Drawing.Point(12, 390)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(86, 21)
        Me.PictureBox1.TabIndex = 30
        Me.PictureBox1.TabStop = False
        '
        'EPC_User_Interface
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(599, 423)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.FeedbackSignalValue)
        Me.Controls.Add(Me.RadioButtonLanDevice)
        Me.Controls.Add(Me.RadioButtonUsbDevice)
        Me.Controls.Add(Me.ButtonLanDeviceConnect)
        Me.Controls.Add(Me.TextBoxLanDevice)
        Me.Controls.Add(Me.ComPortsBox)
        Me.Controls.Add(Me.GroupBoxPhotocurrents)
        Me.Controls.Add(Me.GroupBoxControls)
        Me.Controls.Add(Me.LabelStatus)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.FeedbackSignalPercentage)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.FeedbackSampleLabel)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "EPC_User_Interface"
        Me.Text = " Privaren EPC User Interface"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxControls.ResumeLayout(False)
        Me.GroupBoxControls.PerformLayout()
        CType(Me.NumericUpDownPhaseErrorDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownPhaseControlGain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.NumericUpDownDetectionMode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownControlSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownErrorSignalDelay, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownControlGain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownDitherAmplitude, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBoxPhotocurrents.ResumeLayout(False)
        Me.GroupBoxPhotocurrents.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ControlEnable As System.Windows.Forms.CheckBox
    Friend WithEvents FeedbackSampleLabel As System.Windows.Forms.Label
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ButtonRestoreDefaults As System.Windows.Forms.Button
    Friend WithEvents ButtonSwapChannels As System.Windows.Forms.Button
    Friend WithEvents ButtonModuleReset As System.Windows.Forms.Button
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripDevice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateDiagnosisFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents FeedbackSignalPercentage As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelModuleType As System.Windows.Forms.Label
    Friend WithEvents LabelFirmwareVersion As System.Windows.Forms.Label
    Friend WithEvents LabelSerialNumber As System.Windows.Forms.Label
    Friend WithEvents DisconnectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecordHistogramToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents USBDescriptor As System.Windows.Forms.Label
    Friend WithEvents MaximizeButton As System.Windows.Forms.CheckBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents SaveOnBoardButton As System.Windows.Forms.Button
    Friend WithEvents LoadFromBoardButton As System.Windows.Forms.Button
    Friend WithEvents Histogram_Timer As System.Windows.Forms.Timer
    Friend WithEvents Transfer_Timer As System.Windows.Forms.Timer
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents HarmonicsDetectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LabelStatus As System.Windows.Forms.Label
    Friend WithEvents GroupBoxControls As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBoxPhotocurrents As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelPhotoCurrent2 As System.Windows.Forms.Label
    Friend WithEvents LabelPhotoCurrent1 As System.Windows.Forms.Label
    Friend WithEvents ComPortsBox As System.Windows.Forms.ComboBox
    Friend WithEvents TextBoxLanDevice As System.Windows.Forms.TextBox
    Friend WithEvents ButtonLanDeviceConnect As System.Windows.Forms.Button
    Friend WithEvents RadioButtonUsbDevice As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonLanDevice As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownDetectionMode As System.Windows.Forms.NumericUpDown
    Friend WithEvents CheckBoxOpticalSw As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownDitherAmplitude As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownControlGain As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownErrorSignalDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownControlSpeed As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents FeedbackSignalValue As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPhaseErrorDelay As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownPhaseControlGain As System.Windows.Forms.NumericUpDown
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents IntensBarPanel As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents PanelPhotoCurr1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PanelPhotoCurr2 As System.Windows.Forms.Panel
    Friend WithEvents EditLANSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
