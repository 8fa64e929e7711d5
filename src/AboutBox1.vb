''' <summary>
''' Fills the title and software version labels on load and closes on OK.
''' </summary>
Public Class AboutBox1

    Private Sub AboutBox1_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LabelProductName.Text = My.Application.Info.Title
        LabelVersion.Text = "Version " & EPC_User_Interface.SoftwareVersion
    End Sub

    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs) Handles OKButton.Click
        Me.Close()
    End Sub
End Class
