' This form decides whether the program may run, using a ten-character unlock code or a 30-day
' trial. It keeps licence state in three places: a plain product key and a nested WA product key
' under HKLM\Software, and an encrypted XML file in the Windows directory. All three are reached
' through WARegistry. The constructor sets the XML file path before Load calls registered(), which
' compares the stores, rebuilds any that are missing and shows either the evaluation message or
' the expiry message. exitMe is shared by the handlers: the OK and Evaluate buttons clear it when
' the user may continue, and closing or cancelling ends the process while it is still True.
Imports Microsoft.Win32.Registry
Public Class RegForm

    ''' <summary>
    ''' Starts True, so closing the form ends the application unless a successful unlock, evaluation
    ''' or registration check has cleared it.
    ''' </summary>
    Public exitMe As Boolean = True
    Dim currentKey As String
    Private Declare Function GetWindowsDirectory Lib "kernel32.dll" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    ''' <summary>
    ''' Maps path separator characters to letters, so encrypted text can be used as a single file
    ''' name; genPermFileName applies it.
    ''' </summary>
    Dim replaceChar As New SortedDictionary(Of Char, Char)
    ''' <summary>
    ''' Set by displayExpiryMsg and displayEvalMsg, so other code can tell which state the last
    ''' check reached.
    ''' </summary>
    Public productExpired As Boolean

    Private Sub RegForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Routes every close through the cancel logic, so the window's close box behaves the same
        ' as Cancel.
        btnCancel_Click(sender, e)
    End Sub

    Private Sub RegForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "CD-Ejector " & Me.Text
        ' registered() runs before the form is shown and fills the message label and key box; a
        ' registered product hides the form instead.
        If registered() Then
            Me.Hide()
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The code must be exactly ten characters before it is compared at all.
        If Len(txtUnlockCode.Text) <> 10 Then
            MsgBox("Invalid Unlock Code", vbCritical, "Error")
            txtUnlockCode.Focus()
            exitMe = True
        ElseIf Not WARegistry.GetUnlockCode("CD-Ejector") = Mid(txtUnlockCode.Text, 6, 10) Then
            MsgBox("Invalid Unlock Code", vbCritical, "Error")
        Else
            Me.Hide()
            ' Both the plain key and the nested WA key are marked registered, so later compare
            ' checks between them still agree.
            WARegistry.RegisterProduct("CD-Ejector")
            WARegistry.RegisterProduct("WA\\CD-Ejector")
            exitMe = False
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' End terminates the whole process at once, not just this form.
        If exitMe Then End
    End Sub

    Sub New()

        'INITIALIZING OUR XML VALUE FILE LOCATION VARIABLE
        replaceChar.Add("\", "b")
        ' SortedDictionary enumerates keys in character order, so '/' is replaced before '\'; the
        ' two replacements do not interact.
        replaceChar.Add("/", "f")

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Dim wd As String, lenOfWD As Integer
        ' Fills a 30-character buffer for the API to write into; the call returns the number of
        ' characters written, e.g. 10 for C:\Windows, and Substring cuts off the unused padding.
        wd = Space(30)
        lenOfWD = GetWindowsDirectory(wd, 30)
        ' XML_File must be set here, before Load runs registered(), because every branch there
        ' reads or writes this file.
        WARegistry.XML_File = wd.Substring(0, lenOfWD) & System.IO.Path.AltDirectorySeparatorChar & genPermFileName("wa")
    End Sub

    Private Sub btnEvaluate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEvaluate.Click
        ' A period of zero or less keeps exitMe True, so Cancel or Close still ends the program.
        Dim expiryPrd As Integer = WARegistry.ExpiryPeriod("WA", "CD-Ejector")
        Try
            If expiryPrd > 0 Then
                Me.Hide()
                exitMe = False
            Else
                exitMe = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub displayExpiryMsg()
        Try
            ' Failures are swallowed, so the expiry message and the disabled Evaluate button are
            ' shown even if a key cannot be marked.
            WARegistry.Expired("CD-Ejector")
            WARegistry.Expired("WA\\CD-Ejector")
        Catch ex As Exception
        End Try
        btnEvaluate.Enabled = False
        lblMessage.ForeColor = System.Drawing.Color.Red
        lblMessage.Text = " Your 30 days evaluation period has expired."
        txtKey.Text = WARegistry.GetRegistrationKey("WA", "CD-Ejector")
        productExpired = True
    End Sub

    Private Sub displayEvalMsg(ByVal dayCount As Integer)
        ' The value written is whatever registered() passes, which is the result of ExpiryPeriod.
        ' It goes to the plain key (no parent) and to the WA key.
        WARegistry.setNoOfDaysUsed(Nothing, "CD-Ejector", dayCount)
        WARegistry.setNoOfDaysUsed("WA", "CD-Ejector", dayCount)
        lblMessage.ForeColor = System.Drawing.Color.Blue
        lblMessage.Text = "This is day " & dayCount & " of 30 days evaluation period"
        txtKey.Text = WARegistry.GetRegistrationKey("WA", "CD-Ejector")
        productExpired = False
    End Sub

    Private Function genPermFileName(ByVal ext As String) As String
        Dim i As Integer = 0
        ' The base name comes from encrypting the product name, so it is the same on every run and
        ' every branch finds the same file.
        Dim sm As String = WARegistry.Encrypt("CD-Ejector")
        For Each ch As Char In replaceChar.Keys
            sm = sm.Replace(ch, replaceChar.Item(ch))
        Next
        Return sm & "." & ext
    End Function

    Function registered() As Boolean

        ' Loads the first line of the file, decrypted, into xmlDoc. A missing or unreadable file
        ' is ignored and leaves xmlDoc as it was.
        Try : WARegistry.xmlDoc.InnerXml = WARegistry.Decrypt(CType(System.IO.File.ReadAllLines(WARegistry.XML_File).GetValue(0), String)) : Catch ex As Exception : End Try

        ' Registration is taken from the plain key alone, ahead of any consistency or expiry
        ' check.
        If WARegistry.IsRegistered("CD-Ejector") Then
            exitMe = False
            Return True
        Else
            ' And evaluates both operands, so the file check runs even when the permanent key is
            ' absent. This branch needs both the WA key and the file.
            If WARegistry.IsPermanentKeyCreated("WA", "CD-Ejector") And System.IO.File.Exists(WARegistry.XML_File) Then
                ' The file is reread after the earlier attempt, so compareFileValues checks the
                ' nested key against its current contents.
                Try : WARegistry.xmlDoc.InnerXml = WARegistry.Decrypt(CType(System.IO.File.ReadAllLines(WARegistry.XML_File).GetValue(0), String)) : Catch ex As Exception : End Try
                ' A file that disagrees with the WA key falls to the expiry message below.
                If WARegistry.compareFileValues("WA\\CD-Ejector") Then
                    If WARegistry.IsRegistryCreated("CD-Ejector") Then
                        If WARegistry.compareRegValues("CD-Ejector", "WA\\CD-Ejector") Then
                            If Not WARegistry.IsRegistered("CD-Ejector") Then
                                Dim expPeriod As Integer = WARegistry.ExpiryPeriod("WA", "CD-Ejector")
                                Dim daysUsed As Integer = WARegistry.getNoOfDaysUsed("WA", "CD-Ejector")
                                ' Expired when no period is left, or when the current day is below
                                ' the stored days used (the clock was set back).
                                If expPeriod <= 0 Or expPeriod < daysUsed Then
                                    displayExpiryMsg()
                                    Return False
                                Else
                                    displayEvalMsg(expPeriod)
                                    Return False
                                End If
                            End If
                        Else
                            ' When the plain key differs from the WA key, each value named in
                            ' regVal is copied from the WA key. The WA key wins, and the trial is
                            ' then shown as still running.
                            For Each i As String In WARegistry.regVal
                                WARegistry.setKeyValue("CD-Ejector", i, WARegistry.getKeyValue("WA\\CD-Ejector", i))
                            Next
                            Dim exPrd As Integer = WARegistry.ExpiryPeriod("WA", "CD-Ejector")
                            displayEvalMsg(exPrd)
                            Return False
                        End If
                    Else
                        ' The plain key is missing, so it is rebuilt with default values and a new
                        ' start date. The regVal values copied next from the WA key then overwrite
                        ' those defaults.
                        WARegistry.CreateRegistryKey("CD-Ejector")

                        Dim hk1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\CD-Ejector", True)
                        hk1.SetValue("InstallPath", WARegistry.Encrypt(System.Windows.Forms.Application.StartupPath & "\CD-Ejector.exe"))
                        hk1.SetValue("enable", "1")
                        hk1.SetValue("status", "0")
                        WARegistry.CreateExpirySetting("CD-Ejector", Now.Date, 30)
                        For Each i As String In WARegistry.regVal
                            WARegistry.setKeyValue("CD-Ejector", i, WARegistry.getKeyValue("WA\\CD-Ejector", i))
                        Next
                        If Not WARegistry.IsRegistered("CD-Ejector") Then
                            Dim expPeriod As Integer = WARegistry.ExpiryPeriod("WA", "CD-Ejector")
                            Dim daysUsed As Integer = WARegistry.getNoOfDaysUsed("WA", "CD-Ejector")
                            If expPeriod <= 0 Or expPeriod < daysUsed Then
                                displayExpiryMsg()
                                Return False
                            Else
                                displayEvalMsg(expPeriod)
                                Return False
                            End If
                        Else
                            Return True
                        End If
                    End If
                Else
                    displayExpiryMsg()
                    Return False
                End If
            Else
                ' Reached when only one of the WA key and the file exists. The WA key is recreated
                ' from the plain key's values so the trial is not restarted.
                If WARegistry.IsPermanentKeyCreated("WA", "CD-Ejector") Or System.IO.File.Exists(WARegistry.XML_File) Then
                    WARegistry.CreatePermanentKey("WA", "CD-Ejector", WARegistry.XML_File)
                    Dim hk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\WA\\CD-Ejector", True)
                    Dim hk1 As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\CD-Ejector", True)
                    hk.SetValue("InstallPath", WARegistry.Encrypt(System.Windows.Forms.Application.StartupPath & "\CD-Ejector.exe"))
                    WARegistry.addNewNode("InstallPath", WARegistry.Encrypt(System.Windows.Forms.Application.StartupPath & "\CD-Ejector.exe"))


                    ' The trial start date comes from the plain key's encrypted t1 value,
                    ' decrypted and converted to Date, with the same 30-day length.
                    WARegistry.CreatePermanentSetting("WA", "CD-Ejector", CType(WARegistry.Decrypt(CType(hk1.GetValue("t1"), String)), Date), 30)
                    hk.SetValue("enable", hk1.GetValue("enable"))
                    hk.SetValue("status", hk1.GetValue("status"))
                    WARegistry.addNewNode("enable", CType(hk1.GetValue("enable"), String))
                    WARegistry.addNewNode("status", CType(hk1.GetValue("status"), String))
                Else
                    ' Neither store exists, so this is treated as a first run. Both keys and the
                    ' XML nodes get enable 1, status 0 and today as the start date.
                    WARegistry.CreateRegistryKey("CD-Ejector")

                    Dim hk As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\CD-Ejector", True)
                    hk.SetValue("InstallPath", WARegistry.Encrypt(System.Windows.Forms.Application.StartupPath & "\CD-Ejector.exe"))
                    hk.SetValue("enable", "1")
                    hk.SetValue("status", "0")
                    WARegistry.CreateExpirySetting("CD-Ejector", Now.Date, 30)
                    WARegistry.CreatePermanentKey("WA", "CD-Ejector", WARegistry.XML_File)
                    hk = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\WA\\CD-Ejector", True)
                    hk.SetValue("InstallPath", WARegistry.Encrypt(System.Windows.Forms.Application.StartupPath & "\CD-Ejector.exe"))
                    WARegistry.addNewNode("InstallPath", WARegistry.Encrypt(System.Windows.Forms.Application.StartupPath & "\CD-Ejector.exe"))
                    hk.SetValue("enable", "1")
                    hk.SetValue("status", "0")
                    WARegistry.addNewNode("enable", "1")
                    WARegistry.addNewNode("status", "0")
                    WARegistry.CreatePermanentSetting("WA", "CD-Ejector", Now.Date, 30)
                End If
                ' Shared tail for both first-run and rebuild paths; the plain key's registration
                ' flag decides the result.
                If Not WARegistry.IsRegistered("CD-Ejector") Then
                    Dim expPeriod As Integer = WARegistry.ExpiryPeriod("WA", "CD-Ejector")
                    Dim daysUsed As Integer = WARegistry.getNoOfDaysUsed("WA", "CD-Ejector")
                    If expPeriod <= 0 Or expPeriod < daysUsed Then
                        displayExpiryMsg()
                        Return False
                    Else
                        displayEvalMsg(expPeriod)
                        Return False
                    End If
                Else
                    exitMe = False
                    Return True
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Shared, so it can be called without a form instance. start=True adds a Run entry only if
    ''' none exists, and False removes one only if present, so repeated calls change nothing.
    ''' </summary>
    Shared Sub setStartUp(ByVal start As Boolean)
        Dim keyHkLm As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Dim keyHkLmRun As Microsoft.Win32.RegistryKey = keyHkLm.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", True)

        If start Then
            ' The Run entry gets the plaintext executable path, decrypted from the InstallPath
            ' written during registration.
            Dim fileLoc As String = WARegistry.Decrypt(CStr(keyHkLm.OpenSubKey("Software\\CD-Ejector").GetValue("InstallPath")))
            If keyHkLmRun.GetValue("CD-Ejector") Is Nothing Then
                keyHkLmRun.SetValue("CD-Ejector", fileLoc)
            End If
        Else
            If Not keyHkLmRun.GetValue("CD-Ejector") Is Nothing Then
                keyHkLmRun.DeleteValue("CD-Ejector")
            End If
        End If
    End Sub

    Sub killProcess()
        Try
            ' Matches every process named CD-Ejector, which includes this one if its executable
            ' has that name. Any exception ends the loop early and is ignored.
            Dim PS() As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessesByName("CD-Ejector")
            Dim I As Integer
            For I = 0 To PS.Length - 1
                PS(I).Kill()
            Next I
        Catch ex As Exception
        End Try

    End Sub

    Function startupEnabled() As Boolean
        Dim keyHkLm As Microsoft.Win32.RegistryKey
        ' The key is opened writable even though it is only read here. The result depends only on
        ' whether the CD-Ejector value exists, not on what it holds.
        keyHkLm = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\\Microsoft\\Windows\\CurrentVersion\\Run", True)
        Dim obj As Object = keyHkLm.GetValue("CD-Ejector")
        If obj Is Nothing Then
            Return False
        Else
            Return True
        End If
    End Function

End Class
