Public Class LanSettingsForm

    ''' <summary>
    ''' Shows the settings the main form read from the unit at connect. The MAC is shown most
    ''' significant byte first, since byte 0 is the LSB.
    ''' </summary>
    Private Sub LanSettingsForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        With EPC_User_Interface.LANSettings
            TextBoxIP.Text = String.Join(".", .IP_Addr)
            TextBoxGateway.Text = String.Join(".", .Gateway)
            NumericUpDownSubnetIndex.Value = .Subnetmaskindex
            LabelMAC.Text = "MAC: " & BitConverter.ToString(.MACAddr.Reverse().ToArray())
        End With
    End Sub

    ''' <summary>
    ''' The next poll writes the stored values to registers 331..339.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        With EPC_User_Interface.LANSettings
            .IP_Addr = Net.IPAddress.Parse(TextBoxIP.Text).GetAddressBytes()
            .Gateway = Net.IPAddress.Parse(TextBoxGateway.Text).GetAddressBytes()
            .Subnetmaskindex = NumericUpDownSubnetIndex.Value
        End With
        EPC_User_Interface.WriteLANSettings = True
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub
End Class
