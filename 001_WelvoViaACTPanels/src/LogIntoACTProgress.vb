''' <summary>
''' Animates a looping progress bar: loading the form starts the timer, and each tick advances the
''' bar one step, wrapping to its minimum after reaching its maximum.
''' </summary>
Public Class LogIntoACTProgress
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If (ProgressBar1.Value = ProgressBar1.Maximum) Then
            ProgressBar1.Value = ProgressBar1.Minimum
        End If
        ProgressBar1.Value += 1
        Me.Refresh()
    End Sub

    Private Sub LogIntoACTProgress_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Timer1.Enabled = True
    End Sub
End Class
