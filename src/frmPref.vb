' Preferences form that reads and writes the CD-Ejector settings under HKEY_LOCAL_MACHINE and
' controls whether the program starts with Windows. On load, the stored status and enable values
' set the combo box index and the checkbox. On OK, the chosen values are written to two keys, and
' the Run entry is added or removed to match. Creating the form kills every other process named
' CD-Ejector. The exitMe flag decides whether OK ends the whole application or only closes the
' form.
Imports Microsoft.Win32
Public Class frmPref
    ''' <summary>
    ''' Set True by Cancel, by startProcess after a launch, and by OK when status 1 is chosen; when
    ''' it is True, OK calls End instead of only closing the form.
    ''' </summary>
    Dim exitMe As Boolean = False
    Dim installPath As String
    Public Sub New()

        InitializeComponent()
        ' Runs before the form loads, so other running instances stop before any settings are
        ' shown.
        killProcess()
    End Sub

    Private Sub frmPref_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim appKey As RegistryKey
        appKey = Registry.LocalMachine.OpenSubKey("Software\\CD-Ejector", True)
        ' Any stored value other than "0", including a missing value, selects index 1; the enable
        ' value below follows the same rule.
        If appKey.GetValue("status") = "0" Then
            ComboBox1.SelectedIndex = 0
        Else
            ComboBox1.SelectedIndex = 1
        End If

        If appKey.GetValue("enable") = "0" Then
            chkAlwaysON.Checked = False
        Else
            chkAlwaysON.Checked = True
        End If
        appKey.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        exitMe = True
        Me.Close()
    End Sub
 

    Shared Sub SetRegistry()
        Dim hklm As RegistryKey = Registry.LocalMachine
        ' The Run entry holds the decrypted InstallPath, so Windows starts that executable at
        ' logon.
        Dim exePath As String = WARegistry.Decrypt(CStr(hklm.OpenSubKey("Software\\CD-Ejector").GetValue("InstallPath")))
        Dim runner As RegistryKey
        runner = hklm.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", True)
        runner.SetValue("WACD_Ejector", exePath)
        runner.Close()
    End Sub
    Shared Sub DelRegistry()
        Dim machine As RegistryKey = Registry.LocalMachine
        Dim runKey As RegistryKey
        runKey = machine.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
        ' The value is deleted only when it exists, because DeleteValue throws for a missing name.
        If runKey.GetValue("WACD_Ejector") IsNot Nothing Then
            runKey.DeleteValue("WACD_Ejector")
        End If
        runKey.Close()
    End Sub

    Public Sub killProcess()
        Try
            Dim pArray() As Process = Process.GetProcessesByName("CD-Ejector")
            For i As Integer = 0 To pArray.Length - 1
                ' Skips the current process so the caller itself is not killed.
                If Not Process.GetCurrentProcess.Id = pArray(i).Id Then
                    pArray(i).Kill()
                End If
            Next
        Catch ex As Exception

        End Try

    End Sub
    Public Sub startProcess(ByVal showRegForm As Boolean)
        Try
            Dim machine As RegistryKey
            machine = Registry.LocalMachine
            Dim appKey As RegistryKey = machine.OpenSubKey("Software\\CD-Ejector")
            Dim path As String = WARegistry.Decrypt(CStr(appKey.GetValue("InstallPath")))

            Dim pArray() As Process = Process.GetProcessesByName("CD-Ejector")

            ' Launches only when no CD-Ejector process is running; for example, showRegForm True
            ' passes the argument "showRegForm=True".
            If pArray.Length = 0 Then
                'exec and exit
                System.Diagnostics.Process.Start(path, "showRegForm=" & showRegForm)
                exitMe = True
            Else
                exitMe = False
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim appKey, waKey As RegistryKey

        appKey = Registry.LocalMachine.OpenSubKey("Software\\CD-Ejector", True)
        waKey = Registry.LocalMachine.OpenSubKey("Software\\WA\\CD-Ejector", True)
        ' Both indexes write the same enable values and Run entry, but only index 1 also kills
        ' other instances and sets exitMe so the application ends.
        If ComboBox1.SelectedIndex = 0 Then
            appKey.SetValue("status", "0")
            waKey.SetValue("status", "0")
            If chkAlwaysON.Checked = True Then
                appKey.SetValue("enable", "1")
                waKey.SetValue("enable", "1")
                SetRegistry()
            Else
                appKey.SetValue("enable", "0")
                waKey.SetValue("enable", "0")
                DelRegistry()
            End If
        ElseIf ComboBox1.SelectedIndex = 1 Then
            appKey.SetValue("status", "1")
            waKey.SetValue("status", "1")
            If chkAlwaysON.Checked = True Then
                appKey.SetValue("enable", "1")
                waKey.SetValue("enable", "1")
                SetRegistry()
            Else
                appKey.SetValue("enable", "0")
                waKey.SetValue("enable", "0")
                DelRegistry()
            End If
            killProcess()
            exitMe = True
        End If
        appKey.Close()
        waKey.Close()


        ' End terminates the whole application, not just this form.
        If exitMe = True Then
            End
        End If
        Me.Close()

    End Sub
End Class
