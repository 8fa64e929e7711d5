<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LanSettingsForm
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxIP = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TextBoxGateway = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumericUpDownSubnetIndex = New System.Windows.Forms.NumericUpDown()
        Me.LabelMAC = New System.Windows.Forms.Label()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        CType(Me.NumericUpDownSubnetIndex, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "IP Address:"
        '
        'TextBoxIP
        '
        Me.TextBoxIP.Location = New System.Drawing.Point(110, 12)
        Me.TextBoxIP.Name = "TextBoxIP"
        Me.TextBoxIP.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxIP.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Gateway:"
        '
        'TextBoxGateway
        '
        Me.TextBoxGateway.Location = New System.Drawing.Point(110, 38)
        Me.TextBoxGateway.Name = "TextBoxGateway"
        Me.TextBoxGateway.Size = New System.Drawing.Size(120, 20)
        Me.TextBoxGateway.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(92, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Subnet Mask Index:"
        '
        'NumericUpDownSubnetIndex
        '
        Me.NumericUpDownSubnetIndex.Location = New System.Drawing.Point(110, 64)
        Me.NumericUpDownSubnetIndex.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NumericUpDownSubnetIndex.Name = "NumericUpDownSubnetIndex"
        Me.NumericUpDownSubnetIndex.Size = New System.Drawing.Size(60, 20)
        Me.NumericUpDownSubnetIndex.TabIndex = 5
        '
        'LabelMAC
        '
        Me.LabelMAC.AutoSize = True
        Me.LabelMAC.Location = New System.Drawing.Point(12, 93)
        Me.LabelMAC.Name = "LabelMAC"
        Me.LabelMAC.Size = New System.Drawing.Size(33, 13)
        Me.LabelMAC.TabIndex = 6
        Me.LabelMAC.Text = "MAC:"
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(74, 117)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.TabIndex = 7
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Location = New System.Drawing.Point(155, 117)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(75, 23)
        Me.Cancel_Button.TabIndex = 8
        Me.Cancel_Button.Text = "Cancel"
        '
        'LanSettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(244, 152)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.LabelMAC)
        Me.Controls.Add(Me.NumericUpDownSubnetIndex)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TextBoxGateway)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TextBoxIP)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "LanSettingsForm"
        Me.Text = "LAN Settings"
        CType(Me.NumericUpDownSubnetIndex, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxIP As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxGateway As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDownSubnetIndex As System.Windows.Forms.NumericUpDown
    Friend WithEvents LabelMAC As System.Windows.Forms.Label
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
End Class
