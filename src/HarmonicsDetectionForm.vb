''' <summary>
''' A dialog that shows and edits the harmonics-detection settings held in shared fields of
''' EPC_User_Interface. On load it copies those fields into two toggle buttons, a 123/234 choice, a
''' constraint combo box and three weight text boxes; each handler writes its change back and sets
''' GUI_Harmonics_Value_Has_Changed. The weights are typed as decimals but stored as integers scaled
''' by 65536. Update_External_Weight_Boxes normalizes the typed weights, applies the chosen
''' constraint and leaves the results in ST0 to ST2, which the set-weights handler then scales and
''' stores.
''' </summary>
Public Class HarmonicsDetectionForm

    ''' <summary>
    ''' Last weights computed by Update_External_Weight_Boxes; the set-weights handler reads them
    ''' straight after calling it.
    ''' </summary>
    Dim ST0 As Single
    Dim ST1 As Single
    Dim ST2 As Single
   
    Private Sub HarmonicsDetectionForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Any nonzero flag shows as checked.
        If EPC_User_Interface.GUI_Harmonics_Detection_Enable = 0 Then
            Button_Detect_Harmonics.Checked = False
        Else
            Button_Detect_Harmonics.Checked = True
        End If

        If EPC_User_Interface.GUI_Harmonics_Selection234 = 1 Then
            Button_Detect123.Checked = False
            Button_Detect234.Checked = True
        Else
            Button_Detect123.Checked = True
            Button_Detect234.Checked = False
        End If


        If EPC_User_Interface.GUI_BNC_Output_Enable = 0 Then
            Button_BNC_Output_Enable.Checked = False
        Else
            Button_BNC_Output_Enable.Checked = True
        End If

        ' If this index differs from the current one, the SelectedIndexChanged handler runs now,
        ' setting the changed flag and reprocessing whatever the weight boxes hold before the next
        ' lines refill them.
        ComboBox_Weight_Constraint.SelectedIndex = EPC_User_Interface.GUI_Harmonics_Weightconstraints

        ' Stored weights are fixed point over 65536, e.g. 14156 / 65536 shows as 0.216.
        TextBoxWeight0.Text = Format(EPC_User_Interface.GUI_Harmonics_Ext_Weight0 / 65536.0, "0.000")
        TextBoxWeight1.Text = Format(EPC_User_Interface.GUI_Harmonics_Ext_Weight1 / 65536.0, "0.000")
        TextBoxWeight2.Text = Format(EPC_User_Interface.GUI_Harmonics_Ext_Weight2 / 65536.0, "0.000")

    End Sub

    Private Sub Button_Detect_Harmonics_Click(sender As System.Object, e As System.EventArgs) Handles Button_Detect_Harmonics.Click

        EPC_User_Interface.GUI_Harmonics_Value_Has_Changed = True
        ' Flips the flag between 0 and 1 and keeps the button's check mark in step with it.
        If EPC_User_Interface.GUI_Harmonics_Detection_Enable = 0 Then
            EPC_User_Interface.GUI_Harmonics_Detection_Enable = 1
            Button_Detect_Harmonics.Checked = True
        Else
            EPC_User_Interface.GUI_Harmonics_Detection_Enable = 0
            Button_Detect_Harmonics.Checked = False
        End If
    End Sub

    Private Sub Button_Harmonics_Close_Click(sender As System.Object, e As System.EventArgs) Handles Button_Harmonics_Close.Click
        EPC_User_Interface.HarmonicsDetectionFormStatus = 0
        ' Hiding rather than closing keeps the form and its control values for the next time it is
        ' shown.
        Me.Hide()
    End Sub


    Private Sub Button_Detect234_Click(sender As System.Object, e As System.EventArgs) Handles Button_Detect234.Click
        EPC_User_Interface.GUI_Harmonics_Value_Has_Changed = True
        EPC_User_Interface.GUI_Harmonics_Selection234 = 1
        Button_Detect123.Checked = False
        Button_Detect234.Checked = True
        ' These presets sum to 1.000 and only change the text; the stored weights stay as they are
        ' until the set-weights button is pressed.
        TextBoxWeight0.Text = "0.216"
        TextBoxWeight1.Text = "0.338"
        TextBoxWeight2.Text = "0.446"
        ' Index 5 matches none of the constraint branches, so if this fires the handler the
        ' presets are only normalized.
        ComboBox_Weight_Constraint.SelectedIndex = 5
    End Sub

    Private Sub Button_Detect123_Click(sender As System.Object, e As System.EventArgs) Handles Button_Detect123.Click

        EPC_User_Interface.GUI_Harmonics_Value_Has_Changed = True
        EPC_User_Interface.GUI_Harmonics_Selection234 = 0
        Button_Detect123.Checked = True
        Button_Detect234.Checked = False
        ' Also sums to 1.000; unlike the 234 path, this one also clears
        ' GUI_Harmonics_Weightcontrol.
        TextBoxWeight0.Text = "0.219"
        TextBoxWeight1.Text = "0.300"
        TextBoxWeight2.Text = "0.481"
        ComboBox_Weight_Constraint.SelectedIndex = 5
        EPC_User_Interface.GUI_Harmonics_Weightcontrol = 0
    End Sub

    Private Sub ComboBox_Weight_Constraint_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ComboBox_Weight_Constraint.SelectedIndexChanged
        EPC_User_Interface.GUI_Harmonics_Value_Has_Changed = True
        ' The index is stored as the constraint code itself: 0 to 4 pick a split of the outer
        ' weights, other values leave them as normalized.
        EPC_User_Interface.GUI_Harmonics_Weightconstraints = ComboBox_Weight_Constraint.SelectedIndex
        Update_External_Weight_Boxes()
    End Sub

    ''' <summary>
    ''' A comma is allowed because Update_External_Weight_Boxes turns it into a point before
    ''' parsing; pasted text does not pass through this check.
    ''' </summary>
    Private Sub TextBoxWeight0_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxWeight0.KeyPress
        'Using the Key press event to check : Is the key pressed is a number only?
        'Digits, comma, point and backspace are allowed
        If InStr("0123456789,." & vbBack, e.KeyChar) = 0 Then
            ' reject non-numeric values
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxWeight1_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxWeight1.KeyPress
        'Using the Key press event to check : Is the key pressed is a number only?
        'Digits, comma, point and backspace are allowed
        If InStr("0123456789,." & vbBack, e.KeyChar) = 0 Then
            ' reject non-numeric values
            e.Handled = True
        End If
    End Sub

    Private Sub TextBoxWeight2_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles TextBoxWeight2.KeyPress
        'Using the Key press event to check : Is the key pressed is a number only?
        'Digits, comma, point and backspace are allowed
        If InStr("0123456789,." & vbBack, e.KeyChar) = 0 Then
            ' reject non-numeric values
            e.Handled = True
        End If
    End Sub
    Private Sub Update_External_Weight_Boxes()

        ' Val reads only a point as the decimal sign and stops at the first character it cannot
        ' use, so "0,5" becomes 0.5 and "1.2.3" reads as 1.2.
        ST0 = Val(Replace(TextBoxWeight0.Text, ",", "."))
        ST1 = Val(Replace(TextBoxWeight1.Text, ",", "."))
        ST2 = Val(Replace(TextBoxWeight2.Text, ",", "."))

        ' Normalizes first!
        Dim SW As Single
        ' Val gives 0 for empty or unparsable text, so if all three boxes read 0, SW is taken as 1
        ' and every weight stays 0.
        SW = (ST0 + ST1 + ST2)
        If SW = 0 Then SW = 1
        ST0 = ST0 / SW
        ST1 = ST1 / SW
        ST2 = ST2 / SW
        ' Sr is a quarter of the outer weights' combined share. Each constraint splits ST0 plus
        ' ST2 in a fixed ratio (0:4, 1:3, 2:2, 3:1, 4:0) and leaves ST1 alone, so the sum stays 1.
        ' With 1, 1, 2 typed in, the weights normalize to 0.25, 0.25, 0.5 and Sr is 0.1875;
        ' constraint 1 gives 0.1875, 0.25, 0.5625.
        Dim Sr As Single = (ST0 + ST2) / 4
        If EPC_User_Interface.GUI_Harmonics_Weightconstraints = 0 Then
            ST0 = 0 : ST2 = 4 * Sr
        ElseIf EPC_User_Interface.GUI_Harmonics_Weightconstraints = 1 Then
            ST0 = Sr : ST2 = 3 * Sr
        ElseIf EPC_User_Interface.GUI_Harmonics_Weightconstraints = 2 Then
            ST0 = 2 * Sr : ST2 = 2 * Sr
        ElseIf EPC_User_Interface.GUI_Harmonics_Weightconstraints = 3 Then
            ST0 = 3 * Sr : ST2 = Sr
        ElseIf EPC_User_Interface.GUI_Harmonics_Weightconstraints = 4 Then
            ST0 = 4 * Sr : ST2 = 0
        End If


        ' Writing the results back means pressing set again with the same constraint gives the
        ' same values.
        TextBoxWeight0.Text = Format(ST0, "0.000")
        TextBoxWeight1.Text = Format(ST1, "0.000")
        TextBoxWeight2.Text = Format(ST2, "0.000")

    End Sub

    Private Sub Button_Set_External_Weights_Click(sender As System.Object, e As System.EventArgs) Handles Button_Set_External_Weights.Click
        EPC_User_Interface.GUI_Harmonics_Value_Has_Changed = True
        Update_External_Weight_Boxes()
        ' A weight of 1.0 would scale to 65536, so it is capped at 65535. For example, 0.216 times
        ' 65536 is 14155.776, which rounds to 14156. Math.Round rounds exact halves to the even
        ' integer.
        EPC_User_Interface.GUI_Harmonics_Ext_Weight0 = Math.Min(Math.Round(ST0 * 65536), 65535)
        EPC_User_Interface.GUI_Harmonics_Ext_Weight1 = Math.Min(Math.Round(ST1 * 65536), 65535)
        EPC_User_Interface.GUI_Harmonics_Ext_Weight2 = Math.Min(Math.Round(ST2 * 65536), 65535)
    End Sub

    Private Sub Button_Weight_Control_Enable_CheckedChanged(sender As System.Object, e As System.EventArgs)
    End Sub

    Private Sub Button_BNC_Output_Enable_Click(sender As System.Object, e As System.EventArgs) Handles Button_BNC_Output_Enable.Click

        EPC_User_Interface.GUI_Harmonics_Value_Has_Changed = True
        ' Same 0/1 toggle as the detection button.
        If EPC_User_Interface.GUI_BNC_Output_Enable = 0 Then
            EPC_User_Interface.GUI_BNC_Output_Enable = 1
            Button_BNC_Output_Enable.Checked = True
        Else
            EPC_User_Interface.GUI_BNC_Output_Enable = 0
            Button_BNC_Output_Enable.Checked = False
        End If

    End Sub

End Class
