Imports EpcUnit
Imports GALREVIO

''' <summary>
''' The rules and error paths that the jobs rest on.
''' </summary>
Public Class RuleTests

    <Fact>
    Public Sub ControlSettings_AUnitValueOutOfRangeIsShownAndWrittenBackClamped()
        ' Connects over USB. The gain control is expected to follow register 34, since the test
        ' writes there and reads the control back.
        Dim Main As EPC_User_Interface = Connected(False)
        Unit.Write(34, 200)
        Assert.True(Until(Function() Main.NumericUpDownControlGain.Value = 200))
        ' 5 lies below the gain control's range, so the window is expected to show 10 and write 10
        ' back to register 34.
        Unit.Write(34, 5)
        Assert.True(Until(Function() Main.NumericUpDownControlGain.Value = 10 AndAlso Unit.Read(34) = 10))
    End Sub

    <Fact>
    Public Sub HarmonicsDetection_SwitchesReadAtConnectAreWrittenBackAsTheyWere()
        Unit.Write(&H70, 6) ' BNC output on, 2-3-4 selected, detection off.
        ' Afresh reopens the window even when it is already connected, so connecting reads the
        ' switches just written to register &H70.
        Dim Main As EPC_User_Interface = Connected(False, Afresh:=True)
        ' Zeroed so that any write made by the weights button shows up as a nonzero value.
        Unit.Write(&H72, 0)
        OnUi(Sub()
                 Main.HarmonicsDetectionToolStripMenuItem.PerformClick()
                 GALREVIO.My.MyProject.Forms.HarmonicsDetectionForm.Button_Set_External_Weights.PerformClick()
             End Sub)
        Assert.True(Until(Function() Unit.Read(&H72) <> 0))
        ' Once the weights are written, register &H70 must still hold the 6 that was read at
        ' connect.
        Assert.Equal(6, Unit.Read(&H70))
        OnUi(Sub() GALREVIO.My.MyProject.Forms.HarmonicsDetectionForm.Button_Harmonics_Close.PerformClick())
    End Sub

    <Fact>
    Public Sub LanConnect_RefusesAUnitThatIsNoEpc()
        Dim Main As EPC_User_Interface = Connected(True)
        OnUi(Sub() Main.DisconnectToolStripMenuItem.PerformClick())
        Assert.True(Until(Function() Not Main.Timer1.Enabled AndAlso Main.ButtonLanDeviceConnect.Enabled))
        ' Register 96 holds two characters, high byte first. "XP" in place of "EP" should make the
        ' unit be refused.
        Unit.Write(96, AscW("X"c) * 256 + AscW("P"c))
        Try
            ' The refused connect opens a message box, which is answered with OK.
            ClickAndAnswer(Sub() Main.ButtonLanDeviceConnect.PerformClick(), DialogResult.OK)
            Threading.Thread.Sleep(500)
            Assert.True(OnUi(Function() Not Main.Timer1.Enabled AndAlso Main.LabelModuleType.Text = "" AndAlso Not Main.GroupBoxControls.Enabled))
        Finally
            ' Restored in Finally so that later tests can connect whatever this test's outcome.
            Unit.Write(96, AscW("E"c) * 256 + AscW("P"c))
        End Try
    End Sub
End Class
