Option Strict On

Public Class Ejector
   ''' <summary>
   ''' Drive names that closeAll walks through; when the list is empty, closeAll sends no commands.
   ''' </summary>
   Public ejectedDrive As List(Of String) = New List(Of String)()

   ''' <summary>
   ''' ANSI MCI entry point; closeAll passes a zero-length return buffer and no callback window, so
   ''' it reads no reply text.
   ''' </summary>
   Private Declare Ansi Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpstrCommand As String, ByVal lpstrReturnString As String, ByVal uReturnLength As Integer, _
   ByVal hwndCallback As Integer) As Integer

   ''' <summary>
   ''' closeAll runs before Shell so drive doors are told to close before shutdown starts; End then
   ''' ends this process without waiting for the command.
   ''' </summary>
   Private Sub Shutdown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShutdown.Click
      closeAll()
      Shell("shutdown -s -t 00")
      End
   End Sub

   Private Sub Restart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestart.Click
      closeAll()
      Shell("shutdown -r -t 00")
      End
   End Sub

   Private Sub StandBy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
   End Sub

   Private Sub Ejector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ' Starting the timer here means an untouched form leads to shutdown once Timer1 first ticks.
      Timer1.Start()
   End Sub

   ''' <summary>
   ''' Performs the same close-then-shutdown path as the shutdown button, so the first tick is also
   ''' the last.
   ''' </summary>
   Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
      closeAll()
      Shell("shutdown -s -t 00")
      Timer1.Stop()
      End
   End Sub

   Private Sub LogOff_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogOff.Click
      closeAll()
      Shell("shutdown -l")
      End
   End Sub

   ''' <summary>
   ''' Each hover/leave pair swaps its button between the Over and Up images.
   ''' </summary>
   Private Sub btnLogOff_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLogOff.MouseHover
      btnLogOff.BackgroundImage = My.Resources.Logoff_Over
   End Sub

   Private Sub btnLogOff_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLogOff.MouseLeave
      btnLogOff.BackgroundImage = My.Resources.Logoff_Up
   End Sub

   Private Sub btnShutdown_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShutdown.MouseHover
      btnShutdown.BackgroundImage = My.Resources.Shutdown_Over
   End Sub

   Private Sub btnShutdown_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShutdown.MouseLeave
      btnShutdown.BackgroundImage = My.Resources.Shutdown_Up
   End Sub

   Private Sub btnRestart_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestart.MouseHover
      btnRestart.BackgroundImage = My.Resources.Restart_Over
   End Sub

   Private Sub btnRestart_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRestart.MouseLeave
      btnRestart.BackgroundImage = My.Resources.Restart_Up
   End Sub

   Private Sub closeAll()
      For Each value As String In ejectedDrive
         ' For value "D:" this sends "set cdaudio!D: door closed Wait", and Wait makes each door
         ' finish before the next; the return code is ignored.
         mciSendString("set cdaudio!" & value & " door closed Wait", CStr(0L), 0, 0)
      Next
   End Sub


End Class
