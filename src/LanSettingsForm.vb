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
    ''' The next poll writes the stored values to registers 331..339. An address that does not parse
    ''' leaves the form open and stores nothing.
    ''' </summary>
    Private Sub OK_Button_Click(sender As System.Object, e As System.EventArgs) Handles OK_Button.Click
        Dim IP As Net.IPAddress = Nothing, Gateway As Net.IPAddress = Nothing
        If Not Net.IPAddress.TryParse(TextBoxIP.Text, IP) OrElse Not Net.IPAddress.TryParse(TextBoxGateway.Text, Gateway) Then Return
        With EPC_User_Interface.LANSettings
            .IP_Addr = IP.GetAddressBytes()
            .Gateway = Gateway.GetAddressBytes()
            .Subnetmaskindex = NumericUpDownSubnetIndex.Value
        End With
        EPC_User_Interface.WriteLANSettings = True
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As System.Object, e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub
End Class
