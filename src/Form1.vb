' Main window of a disc-eject utility that runs its trial and registration checks at startup and
' ejects discs when the session ends. The constructor checks registration and handles an uninstall
' switch, and Load decides between the expiry dialog, the registration form and the preferences
' dialog. WndProc, Closing and Paint cooperate through the shared flags: a session-end message
' sets systemShutdown, and Closing then cancels the close and sets chkexit. Closing also hides and
' reshows the form, so the next Paint calls detectCD to open every ready CD drive.
Imports Scripting
Imports Microsoft.Win32

Public Class Form1
    Private registrationForm As RegForm
    Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\\CD-Ejector", True)

    ''' <summary>
    ''' Standard Windows message ids: query-end-session is sent before the session ends, end-session
    ''' after the outcome is decided.
    ''' </summary>
    Private Const WM_QUERYENDSESSION As Integer = &H11
    Private Const WM_ENDSESSION As Integer = &H16

    Public m_SystemShutdown As Boolean
    ''' <summary>
    ''' Shared so that WndProc, Closing and Paint see the same values.
    ''' </summary>
    Public Shared systemShutdown As Boolean
    Public Shared chkexit As Boolean
    Public Shared systemLogoff As Boolean

    Dim fso As New Scripting.FileSystemObject
    Dim fsoDrives As Scripting.Drives
    Dim fsoDrive As Scripting.Drive

    Public Sub New()
        MyBase.New()

        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()

            registrationForm = New RegForm
            registrationForm.registered()
        Catch ex As Exception

        End Try
        Try
            ' The first element is the executable path, which never matches the switch. An
            ' argument such as "/U={code}" splits on "=" into the key "/u" (lowercased) and the
            ' product code. A bare "/u" makes index 1 throw, and the outer Catch then skips the
            ' uninstall.
            Dim args() As String = System.Environment.GetCommandLineArgs()
            For Each arg As String In args 'not checking elements in array.

                '//Parse the argument for flags and values.
                If arg.Split("="c)(0).ToLower() = "/u" Then
                    Dim productCode As String = arg.Split("="c)(1)
                    Dim systemFolder As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.System)
                    '//kill any open instances of the application.
                    Try
                        Dim processes() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName("CD-Ejector")
                        For i As Integer = 0 To processes.Length - 1
                            ' Compares process ids so that only other instances are killed, never
                            ' the running one.
                            If System.Diagnostics.Process.GetCurrentProcess().Id <> processes(i).Id Then
                                processes(i).Kill()
                            End If
                        Next
                    Catch ex As Exception
                    End Try

                    '//Setup the uninstall process.
                    Dim uninstall As New System.Diagnostics.ProcessStartInfo(systemFolder & "\msiexec.exe", "/x """ & productCode.Replace("""", "") & """")
                    '//Launch the uninstall process.
                    System.Diagnostics.Process.Start(uninstall)
                    '//Exit the main window.
                    Close()

                    WARegistry.DeleteRegistry("CD-Ejector")
                    ' End terminates the process at once, so no later argument is examined.
                    Application.Exit()
                    End
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

#Region " Win API Declareations "

    Private Declare Function mciSendString Lib "winmm.dll" _
    Alias "mciSendStringA" (ByVal lpstrCommand As String, _
    ByVal lpstrReturnString As String, ByVal uReturnLength As Integer, _
    ByVal hwndCallback As Integer) As Integer

#End Region
    Dim i, x As Integer

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim params As Boolean = True
        Dim pref As Boolean = False

        For Each cm As String In My.Application.CommandLineArgs
            Dim str As String = cm
            Dim Index As Integer
            Dim key As String

            ' The test is true for any non-empty argument, and the whole argument becomes the key,
            ' so only an exact "pref" matches; "pref=1" or "Pref" do not.
            Index = str.IndexOf("=")
            If Index > 0 Or str.Length > 0 Then
                key = str
                Select Case key
                    Case "pref"
                        pref = True
                End Select
            End If
        Next
        ' An unregistered, expired copy shows the expiry dialog only when "pref" was given, and
        ' then always terminates. An unregistered copy that has not expired gets the modal
        ' registration form and then continues.
        If Not registrationForm.registered() Then
            If registrationForm.productExpired Then
                If pref Then
                    expireProduct(sender, e)
                End If
                End
            End If
            registrationForm.ShowDialog()
        End If
        If pref Then
            frmPref.ShowDialog(Me)
        End If
        ' Cleared so that ordinary repaints do not eject discs.
        chkexit = False
    End Sub

    '---- INTERCEPT WINDOWS MESSAGES ----
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        If m.Msg = WM_QUERYENDSESSION Then
            systemShutdown = True
        ElseIf m.Msg = WM_ENDSESSION Then
            systemLogoff = True
        End If

        ' The base handler still runs, so default end-session handling is unchanged.
        MyBase.WndProc(m)
    End Sub

    Public Sub detectCD()
        Dim transWindow As New Ejector

        fsoDrives = fso.Drives

        For Each fsoDrive In fsoDrives
            If fsoDrive.DriveType = DriveTypeConst.CDRom Then
                If fsoDrive.IsReady Then
                    Try
                        ' For drive letter E this builds "set cdaudio!E door Open Wait". The
                        ' return buffer length is 0 and the result code is ignored.
                        Dim command As String = "set cdaudio!" & fsoDrive.DriveLetter & " door Open Wait"
                        Dim ret As String = CStr(0&)
                        mciSendString(command, ret, 0, 0)

                        ' A letter is recorded only if no exception was thrown. The Ejector window
                        ' is shown even when the list is empty.
                        transWindow.ejectedDrive.Add(fsoDrive.DriveLetter)
                    Catch ex As Exception

                    End Try
                End If
            End If
        Next
        transWindow.Show()
    End Sub

    Private Sub Form1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        If systemShutdown = True Then
            ' The flag is reset first, so a later close attempt goes through unless another
            ' session-end message arrives.
            systemShutdown = False
            fsoDrives = fso.Drives
            For Each fsoDrive In fsoDrives
                If fsoDrive.DriveType = DriveTypeConst.CDRom Then
                    If fsoDrive.IsReady Then
                        ' Each ready CD drive cancels the close and sets chkexit. Hide followed by
                        ' Show forces a repaint, and that repaint runs detectCD.
                        e.Cancel = True
                        chkexit = True
                        Me.Hide()
                        Me.Show()
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub Form1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        ' While chkexit stays set, every paint calls detectCD; only Form1_Load clears it.
        If chkexit Then
            detectCD()
        End If
    End Sub

    Private Sub expireProduct(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim dlg As New ExpiredDialog

        dlg.TopLevel = True
        dlg.StartPosition = FormStartPosition.CenterScreen
        ' Shown modally with Form1 as owner, centred on the screen.
        dlg.ShowDialog(Me)
    End Sub

    Private Sub addToRegistry()
        WARegistry.CreateRegistryKey("CD-Ejector")
        ' The key is reopened with write access after being created, and the same install path,
        ' enable "1" and status "0" values are written here and to the second subkey. The second
        ' subkey's values are also passed to addNewNode, and today's date with 30 goes to the
        ' expiry settings.
        Dim reg As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\\CD-Ejector", True)
        reg.SetValue("InstallPath", WARegistry.Encrypt(Application.StartupPath & "\CD-Ejector.exe"))
        WARegistry.CreateExpirySetting("CD-Ejector", Now.Date, 30)
        WARegistry.CreatePermanentKey("WA", "CD-Ejector", WARegistry.XML_File)
        reg.SetValue("enable", "1")
        reg.SetValue("status", "0")

        reg = Registry.LocalMachine.OpenSubKey("Software\\WA\\CD-Ejector", True)
        reg.SetValue("InstallPath", WARegistry.Encrypt(Application.StartupPath & "\CD-Ejector.exe"))
        WARegistry.addNewNode("InstallPath", WARegistry.Encrypt(Application.StartupPath & "\CD-Ejector.exe"))
        reg.SetValue("enable", "1")
        reg.SetValue("status", "0")
        WARegistry.addNewNode("enable", "1")
        WARegistry.addNewNode("status", "0")
        WARegistry.CreatePermanentSetting("WA", "CD-Ejector", Now.Date, 30)
    End Sub

End Class
