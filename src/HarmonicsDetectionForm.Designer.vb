<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HarmonicsDetectionForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HarmonicsDetectionForm))
        Me.Button_Detect_Harmonics = New System.Windows.Forms.CheckBox()
        Me.Button_Harmonics_Close = New System.Windows.Forms.Button()
        Me.TextBoxWeight1 = New System.Windows.Forms.TextBox()
        Me.TextBoxWeight0 = New System.Windows.Forms.TextBox()
        Me.TextBoxWeight2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button_Set_External_Weights = New System.Windows.Forms.Button()
        Me.Button_Detect123 = New System.Windows.Forms.CheckBox()
        Me.Button_Detect234 = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label_Prelest3 = New System.Windows.Forms.Label()
        Me.Label_Prelest2 = New System.Windows.Forms.Label()
        Me.Label_Prelest1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ComboBox_Weight_Constraint = New System.Windows.Forms.ComboBox()
        Me.LabelHarmonicsFeedbackSignalPercentage = New System.Windows.Forms.Label()
        Me.FeedbackSampleLabel = New System.Windows.Forms.Label()
        Me.Button_BNC_Output_Enable = New System.Windows.Forms.CheckBox()
        Me.IntensPanel = New System.Windows.Forms.Panel()
        Me.IntensBarPanel = New System.Windows.Forms.Panel()
        Me.IntensPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button_Detect_Harmonics
        '
        Me.Button_Detect_Harmonics.Appearance = System.Windows.Forms.Appearance.Button
        Me.Button_Detect_Harmonics.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button_Detect_Harmonics.Location = New System.Drawing.Point(12, 73)
        Me.Button_Detect_Harmonics.Name = "Button_Detect_Harmonics"
        Me.Button_Detect_Harmonics.Size = New System.Drawing.Size(159, 23)
        Me.Button_Detect_Harmonics.TabIndex = 1
        Me.Button_Detect_Harmonics.Text = "Harmonics Detection On/Off"
        Me.Button_Detect_Harmonics.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button_Detect_Harmonics.UseVisualStyleBackColor = True
        '
        'Button_Harmonics_Close
        '
        Me.Button_Harmonics_Close.Location = New System.Drawing.Point(470, 164)
        Me.Button_Harmonics_Close.Name = "Button_Harmonics_Close"
        Me.Button_Harmonics_Close.Size = New System.Drawing.Size(99, 23)
        Me.Button_Harmonics_Close.TabIndex = 6
        Me.Button_Harmonics_Close.Text = "Close"
        Me.Button_Harmonics_Close.UseVisualStyleBackColor = True
        '
        'TextBoxWeight1
        '
        Me.TextBoxWeight1.Location = New System.Drawing.Point(331, 105)
        Me.TextBoxWeight1.MaxLength = 5
        Me.TextBoxWeight1.Name = "TextBoxWeight1"
        Me.TextBoxWeight1.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxWeight1.TabIndex = 23
        Me.TextBoxWeight1.Text = "0.338"
        '
        'TextBoxWeight0
        '
        Me.TextBoxWeight0.Location = New System.Drawing.Point(285, 105)
        Me.TextBoxWeight0.MaxLength = 5
        Me.TextBoxWeight0.Name = "TextBoxWeight0"
        Me.TextBoxWeight0.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxWeight0.TabIndex = 22
        Me.TextBoxWeight0.Text = "0.261"
        '
        'TextBoxWeight2
        '
        Me.TextBoxWeight2.Location = New System.Drawing.Point(377, 106)
        Me.TextBoxWeight2.MaxLength = 5
        Me.TextBoxWeight2.Name = "TextBoxWeight2"
        Me.TextBoxWeight2.Size = New System.Drawing.Size(40, 20)
        Me.TextBoxWeight2.TabIndex = 20
        Me.TextBoxWeight2.Text = "0.446"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(205, 108)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 13)
        Me.Label1.TabIndex = 24
        Me.Label1.Text = "New Weights:"
        '
        'Button_Set_External_Weights
        '
        Me.Button_Set_External_Weights.Location = New System.Drawing.Point(427, 105)
        Me.Button_Set_External_Weights.Name = "Button_Set_External_Weights"
        Me.Button_Set_External_Weights.Size = New System.Drawing.Size(50, 23)
        Me.Button_Set_External_Weights.TabIndex = 26
        Me.Button_Set_External_Weights.Text = "Set"
        Me.Button_Set_External_Weights.UseVisualStyleBackColor = True
        '
        'Button_Detect123
        '
        Me.Button_Detect123.Appearance = System.Windows.Forms.Appearance.Button
        Me.Button_Detect123.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button_Detect123.Location = New System.Drawing.Point(13, 104)
        Me.Button_Detect123.Name = "Button_Detect123"
        Me.Button_Detect123.Size = New System.Drawing.Size(65, 23)
        Me.Button_Detect123.TabIndex = 34
        Me.Button_Detect123.Text = "Lines 123"
        Me.Button_Detect123.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button_Detect123.UseVisualStyleBackColor = True
        '
        'Button_Detect234
        '
        Me.Button_Detect234.Appearance = System.Windows.Forms.Appearance.Button
        Me.Button_Detect234.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button_Detect234.Checked = True
        Me.Button_Detect234.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Button_Detect234.Location = New System.Drawing.Point(106, 104)
        Me.Button_Detect234.Name = "Button_Detect234"
        Me.Button_Detect234.Size = New System.Drawing.Size(65, 23)
        Me.Button_Detect234.TabIndex = 35
        Me.Button_Detect234.Text = "Lines 234"
        Me.Button_Detect234.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button_Detect234.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(195, 140)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 13)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "Average Power:"
        '
        'Label_Prelest3
        '
        Me.Label_Prelest3.AutoSize = True
        Me.Label_Prelest3.Location = New System.Drawing.Point(378, 140)
        Me.Label_Prelest3.Name = "Label_Prelest3"
        Me.Label_Prelest3.Size = New System.Drawing.Size(34, 13)
        Me.Label_Prelest3.TabIndex = 39
        Me.Label_Prelest3.Text = "0.333"
        '
        'Label_Prelest2
        '
        Me.Label_Prelest2.AutoSize = True
        Me.Label_Prelest2.Location = New System.Drawing.Point(334, 140)
        Me.Label_Prelest2.Name = "Label_Prelest2"
        Me.Label_Prelest2.Size = New System.Drawing.Size(34, 13)
        Me.Label_Prelest2.TabIndex = 38
        Me.Label_Prelest2.Text = "0.333"
        '
        'Label_Prelest1
        '
        Me.Label_Prelest1.AutoSize = True
        Me.Label_Prelest1.Location = New System.Drawing.Point(286, 140)
        Me.Label_Prelest1.Name = "Label_Prelest1"
        Me.Label_Prelest1.Size = New System.Drawing.Size(34, 13)
        Me.Label_Prelest1.TabIndex = 37
        Me.Label_Prelest1.Text = "0.333"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(185, 77)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(94, 13)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "Weight Constraint:"
        '
        'ComboBox_Weight_Constraint
        '
        Me.ComboBox_Weight_Constraint.FormattingEnabled = True
        Me.ComboBox_Weight_Constraint.Items.AddRange(New Object() {"0                             1", "0.25                        0.75   ", "0.5                          0.5", "0.75                        0.25", "1                             0", "none"})
        Me.ComboBox_Weight_Constraint.Location = New System.Drawing.Point(285, 73)
        Me.ComboBox_Weight_Constraint.Name = "ComboBox_Weight_Constraint"
        Me.ComboBox_Weight_Constraint.Size = New System.Drawing.Size(151, 21)
        Me.ComboBox_Weight_Constraint.TabIndex = 41
        '
        'LabelHarmonicsFeedbackSignalPercentage
        '
        Me.LabelHarmonicsFeedbackSignalPercentage.AutoSize = True
        Me.LabelHarmonicsFeedbackSignalPercentage.Location = New System.Drawing.Point(12, 33)
        Me.LabelHarmonicsFeedbackSignalPercentage.Name = "LabelHarmonicsFeedbackSignalPercentage"
        Me.LabelHarmonicsFeedbackSignalPercentage.Size = New System.Drawing.Size(24, 13)
        Me.LabelHarmonicsFeedbackSignalPercentage.TabIndex = 45
        Me.LabelHarmonicsFeedbackSignalPercentage.Text = "0 %"
        '
        'FeedbackSampleLabel
        '
        Me.FeedbackSampleLabel.AutoSize = True
        Me.FeedbackSampleLabel.Location = New System.Drawing.Point(54, 33)
        Me.FeedbackSampleLabel.Name = "FeedbackSampleLabel"
        Me.FeedbackSampleLabel.Size = New System.Drawing.Size(114, 13)
        Me.FeedbackSampleLabel.TabIndex = 44
        Me.FeedbackSampleLabel.Text = "Harmonics Error Signal"
        '
        'Button_BNC_Output_Enable
        '
        Me.Button_BNC_Output_Enable.Appearance = System.Windows.Forms.Appearance.Button
        Me.Button_BNC_Output_Enable.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button_BNC_Output_Enable.Location = New System.Drawing.Point(12, 134)
        Me.Button_BNC_Output_Enable.Name = "Button_BNC_Output_Enable"
        Me.Button_BNC_Output_Enable.Size = New System.Drawing.Size(159, 23)
        Me.Button_BNC_Output_Enable.TabIndex = 46
        Me.Button_BNC_Output_Enable.Text = "BNC Output"
        Me.Button_BNC_Output_Enable.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button_BNC_Output_Enable.UseVisualStyleBackColor = True
        '
        'IntensPanel
        '
        Me.IntensPanel.BackColor = System.Drawing.SystemColors.ButtonShadow
        Me.IntensPanel.Controls.Add(Me.IntensBarPanel)
        Me.IntensPanel.Location = New System.Drawing.Point(14, 14)
        Me.IntensPanel.Name = "IntensPanel"
        Me.IntensPanel.Size = New System.Drawing.Size(540, 16)
        Me.IntensPanel.TabIndex = 109
        '
        'IntensBarPanel
        '
        Me.IntensBarPanel.BackColor = System.Drawing.Color.Yellow
        Me.IntensBarPanel.Location = New System.Drawing.Point(1, 1)
        Me.IntensBarPanel.Name = "IntensBarPanel"
        Me.IntensBarPanel.Size = New System.Drawing.Size(60, 14)
        Me.IntensBarPanel.TabIndex = 109
        '
        'HarmonicsDetectionForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(572, 190)
        Me.Controls.Add(Me.IntensPanel)
        Me.Controls.Add(Me.Button_BNC_Output_Enable)
        Me.Controls.Add(Me.LabelHarmonicsFeedbackSignalPercentage)
        Me.Controls.Add(Me.FeedbackSampleLabel)
        Me.Controls.Add(Me.ComboBox_Weight_Constraint)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label_Prelest3)
        Me.Controls.Add(Me.Label_Prelest2)
        Me.Controls.Add(Me.Label_Prelest1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Button_Detect234)
        Me.Controls.Add(Me.Button_Detect123)
        Me.Controls.Add(Me.Button_Set_External_Weights)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBoxWeight1)
        Me.Controls.Add(Me.TextBoxWeight0)
        Me.Controls.Add(Me.TextBoxWeight2)
        Me.Controls.Add(Me.Button_Harmonics_Close)
        Me.Controls.Add(Me.Button_Detect_Harmonics)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "HarmonicsDetectionForm"
        Me.Text = " Privaren EPC Harmonics Detection..."
        Me.IntensPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button_Detect_Harmonics As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Harmonics_Close As System.Windows.Forms.Button
    Friend WithEvents TextBoxWeight1 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWeight0 As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxWeight2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button_Set_External_Weights As System.Windows.Forms.Button
    Friend WithEvents Button_Detect123 As System.Windows.Forms.CheckBox
    Friend WithEvents Button_Detect234 As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label_Prelest3 As System.Windows.Forms.Label
    Friend WithEvents Label_Prelest2 As System.Windows.Forms.Label
    Friend WithEvents Label_Prelest1 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents ComboBox_Weight_Constraint As System.Windows.Forms.ComboBox
    Friend WithEvents LabelHarmonicsFeedbackSignalPercentage As System.Windows.Forms.Label
    Friend WithEvents FeedbackSampleLabel As System.Windows.Forms.Label
    Friend WithEvents Button_BNC_Output_Enable As System.Windows.Forms.CheckBox
    Friend WithEvents IntensPanel As System.Windows.Forms.Panel
    Friend WithEvents IntensBarPanel As System.Windows.Forms.Panel

End Class
