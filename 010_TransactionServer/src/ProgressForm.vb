''' <summary>
''' The wait form that FrmDB shows while a backup, restore, log reduction or delete runs.
''' TimerAuto keeps the bar moving round while the length of the work is unknown. The backup and
''' restore timers fill the bar step by step and close the form once it is full, or at once when the
''' work sets sqlProgress to say that it has finished.
''' </summary>
Public Class ProgressForm
    Public sqlProgress As Boolean = False

    Private Sub TimerAuto_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAuto.Tick
        ProgressBar1.Value = (ProgressBar1.Value + 5) Mod 100
    End Sub

    Private Sub TimerProgress_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerBackupProgress.Tick, TimerRestoreProgress.Tick
        If sqlProgress Or ProgressBar1.Value >= 100 Then
            TimerBackupProgress.Enabled = False
            TimerRestoreProgress.Enabled = False
            Me.Close()
        Else
            ProgressBar1.Value = Math.Min(100, ProgressBar1.Value + 5)
        End If
    End Sub
End Class
