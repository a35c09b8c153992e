''' <summary>
''' The handlers of the controls the designer leaves unjoined: the parameter filter
''' button, the value/sequence choice and the sequence options that show what they govern, and
''' the name choice that sets how the parameter box completes what is typed.
''' </summary>
Partial Public Class ParameterXfmrForm

    Private Sub FilterSelectionButton_Click(sender As Object, e As EventArgs) Handles FilterSelectionButton.Click
        RunParameterFilter()
    End Sub

    ' By Name completes a typed name from the parameter list; Contains keeps a typed fragment as typed.
    Private Sub RadioButton_byname_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_byname.CheckedChanged
        textbox_byname.AutoCompleteMode = If(RadioButton_byname.Checked, AutoCompleteMode.SuggestAppend, AutoCompleteMode.None)
    End Sub

    ' Sequential numbering shows its options; a fixed value shows the value box and its hints.
    Private Sub RadioButton_sequential_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton_sequential.CheckedChanged, RadioButton_value.CheckedChanged
        Dim Sequential As Boolean = RadioButton_sequential.Checked
        SequenceGroup.Visible = Sequential
        textbox_value.Visible = Not Sequential
        Label_truefalse.Visible = Not Sequential
        Label_truefalse2.Visible = Not Sequential
        CheckBox_FindReplace.Enabled = Not Sequential
    End Sub

    Private Sub CheckBox_ForceZeros_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_ForceZeros.CheckedChanged
        Label_Maintain.Visible = CheckBox_ForceZeros.Checked
        TextBox_digits.Visible = CheckBox_ForceZeros.Checked
        Label_digits.Visible = CheckBox_ForceZeros.Checked
    End Sub

    Private Sub CheckBox_Prefix_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_Prefix.CheckedChanged
        textbox_prefix.Visible = CheckBox_Prefix.Checked
    End Sub

    Private Sub CheckBox_useparamasprefix_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox_useparamasprefix.CheckedChanged
        textbox_useparamasprefix.Visible = CheckBox_useparamasprefix.Checked
    End Sub
End Class
