''' <summary>
''' Copies the form's brake percentage and above-zero choice into the shared settings, then applies
''' the percentage through SetBrake.
''' </summary>
Public Class BrakeControl

    Private Sub ButtonSetBrake_Click(sender As Object, e As EventArgs) Handles ButtonSetBrake.Click
        BrakePercentage = CSng(NumericUpDownBrakePercentage.Value)
        BrakeAboveZero = CheckBoxBrakeAboveZero.Checked
        SetBrake(BrakePercentage)
    End Sub
End Class
