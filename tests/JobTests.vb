Imports System.Reflection
Imports System.Text.RegularExpressions

''' <summary>
''' The program's jobs from its own start, played by Driver.vb in a child process. Exit code 0: the
''' program ended; 3: it goes on in the background.
''' </summary>
Public Class JobTests
    ''' <summary>
    ''' The label text on the first day: ExpiryPeriod returns elapsed + 1, so a trial that began
    ''' today (0 days elapsed) is day 1 of 30.
    ''' </summary>
    Private Const DayOne As String = "This is day 1 of 30 days evaluation period"
    ''' <summary>
    ''' FileSystemObject.Drives reads this as C a fixed disk, D a CD drive holding a disc and E a CD
    ''' drive without one, so D is the only drive whose tray should open.
    ''' </summary>
    Private Const Drives As String = "C:Fixed D:CDRom:ready E:CDRom"

    ''' <summary>
    ''' Reads a non-public static bitmap from the program's resources by reflection and returns its
    ''' top-left pixel, the same corner Driver prints after ~Hover or ~Leave, so a control's image
    ''' can be matched to a resource.
    ''' </summary>
    Private Function pixel(ByVal resource As String) As Integer
        Dim image As Object = GetType(Form1).Assembly.GetType("CD_Ejector.My.Resources.Resources").GetProperty(resource, BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return CType(image, Drawing.Bitmap).GetPixel(0, 0).ToArgb()
    End Function

    <Fact>
    Public Sub InTheTrialEvaluateHidesTheFormAndTheProgramGoesOn()
        ' Exit code 3 means Driver ran out of steps while the program was still running, and a
        ' lone Form1 in the "forms" line means the registration form was hidden.
        Dim child As Child = New Child().Run("RegForm.lblMessage?", "RegForm.txtKey?", "RegForm.btnEvaluate", "forms")
        Assert.Contains("RegForm.lblMessage? " & DayOne & " Blue", child.Output)
        ' GetRegistrationKey formats MD5 bytes with BitConverter, so the key starts with two hex
        ' characters and a dash.
        Assert.Matches("RegForm.txtKey\? \w\w-", child.Output)
        Assert.Matches("(?m)^forms Form1$", child.Output)
        Assert.Equal(3, child.ExitCode)
    End Sub

    <Fact>
    Public Sub AnInvalidUnlockCodeIsRefusedAndTheFormStays()
        ' Two wrong codes, one of 5 characters and one of 10, each raise an error box, and the
        ' registration form stays open after both.
        Dim child As Child = New Child().Run("RegForm.txtUnlockCode=12345", "RegForm.btnOk", "msgbox", "RegForm.txtUnlockCode=ABCDEFGHIJ", "RegForm.btnOk", "msgbox", "forms")
        Assert.Equal(2, Regex.Matches(child.Output, "msgbox Error: Invalid Unlock Code").Count)
        Assert.Matches("(?m)^forms .*RegForm", child.Output)
        Assert.Equal(3, child.ExitCode)
    End Sub

    <Fact>
    Public Sub CancelOrClosingTheRegistrationFormEndsTheProgram()
        ' Empty output means the process ended before the entry point returned, because Driver
        ' prints "returned" only after the entry point comes back.
        For Each action As String In {"RegForm.btnCancel", "RegForm.Close()"}
            Dim child As Child = New Child().Run(action)
            Assert.Equal("", child.Output)
            Assert.Equal(0, child.ExitCode)
        Next
    End Sub

    <Fact>
    Public Sub AnExpiredTrialMarksBothKeysAndEnds()
        ' The trial started 31 days back, so ExpiryPeriod gives 30 - 31 = -1. With no steps,
        ' ending with exit code 0 shows the program closed itself.
        Dim child As Child = New Child().Run("trial:31")
        Assert.Equal("", child.Output)
        Assert.Equal(0, child.ExitCode)
        ' Dump runs a separate child that reads the registry afresh and decrypts the values.
        Dim dump As String = child.Dump()
        Assert.Contains("Software\\CD-Ejector t4=expired", dump)
        Assert.Contains("Software\\WA\\CD-Ejector t4=expired", dump)
    End Sub

    <Fact>
    Public Sub AnExpiredTrialWithPrefShowsTheExpiryDialogAndBuyNowsMessage()
        ' The "pref" argument after "--" goes to the program, and the steps answer the expiry
        ' dialog and then the message box it leads to.
        Dim child As Child = New Child().Run("trial:31", "ExpiredDialog.lblMsg?", "ExpiredDialog.OKButton", "msgbox", "--", "pref")
        Assert.Contains("ExpiredDialog.lblMsg? The 30 day free trial period is over.", child.Output)
        Assert.Matches("msgbox Purchase .*: To purchase .* go to the following URL: \s+http://store.kagi.com/cgi-bin/store.cgi\?storeID=YOUR_STORE_ID", child.Output)
        Assert.Equal(0, child.ExitCode)
    End Sub

    <Fact>
    Public Sub PrefOnWithStartupSetsTheRunEntryAndGoesOn()
        Dim child As Child = New Child().Run("RegForm.btnEvaluate", "frmPref.ComboBox1?", "frmPref.chkAlwaysON?", "frmPref.btnOK", "forms", "--", "pref")
        Assert.Contains("frmPref.ComboBox1? On ", child.Output)
        Assert.Matches("chkAlwaysON\? .* True", child.Output)
        Assert.Matches("(?m)^forms Form1$", child.Output)
        Assert.Equal(3, child.ExitCode)
        Dim dump As String = child.Dump()
        ' Both the product key and the permanent key must hold the same preference values.
        For Each key As String In {"Software\\CD-Ejector ", "Software\\WA\\CD-Ejector "}
            Assert.Contains(key & "status=0", dump)
            Assert.Contains(key & "enable=1", dump)
        Next
        ' The Run entry's value must be the same text as the InstallPath that the dump shows.
        Assert.Contains("Run WACD_Ejector=" & Regex.Match(dump, "CD-Ejector InstallPath=(.*)").Groups(1).Value, dump)
    End Sub

    <Fact>
    Public Sub PrefWithoutStartupRemovesTheRunEntryAndNeedsNone()
        ' The first run creates the Run entry. The second, in the same registry, unticks startup,
        ' which must remove that entry and store enable=0 in both keys.
        Dim child As Child = New Child().Run("RegForm.btnEvaluate", "frmPref.btnOK", "--", "pref")
        child.Run("RegForm.btnEvaluate", "frmPref.chkAlwaysON=False", "frmPref.btnOK", "--", "pref")
        Assert.Equal(3, child.ExitCode)
        Dim dump As String = child.Dump()
        Assert.DoesNotContain("WACD_Ejector", dump)
        Assert.Contains("Software\\CD-Ejector enable=0", dump)
        Assert.Contains("Software\\WA\\CD-Ejector enable=0", dump)
        ' A third start must read the unticked box back from the stored preference.
        child.Run("RegForm.btnEvaluate", "frmPref.chkAlwaysON?", "frmPref.btnOK", "--", "pref")
        Assert.Matches("chkAlwaysON\? .* False", child.Output)
        Assert.Equal(3, child.ExitCode)
    End Sub

    <Fact>
    Public Sub PrefOffEndsTheToolAndTheNextStartIsStillInTheTrial()
        ' Choosing Off and OK ends the program at once: no output and exit code 0. Status 1 is
        ' then stored, and a later start still shows day 1.
        Dim child As Child = New Child().Run("RegForm.btnEvaluate", "frmPref.ComboBox1=Off", "frmPref.btnOK", "--", "pref")
        Assert.Equal("", child.Output)
        Assert.Equal(0, child.ExitCode)
        Dim dump As String = child.Dump()
        Assert.Contains("Software\\CD-Ejector status=1", dump)
        Assert.Contains("Software\\WA\\CD-Ejector status=1", dump)
        Assert.Contains(DayOne, child.Run("RegForm.lblMessage?").Output)
    End Sub

    <Fact>
    Public Sub PrefCancelWritesNothingAndOpeningStopsOtherCopies()
        ' The other copy is a process named CD-Ejector that sleeps for 60 s. WaitForExit(5000)
        ' returning True shows that opening preferences ended it.
        Dim child As New Child
        Using other As Process = child.StartOtherCopy()
            child.Run("RegForm.btnEvaluate", "frmPref.ComboBox1=Off", "frmPref.Button2", "forms", "--", "pref")
            Assert.True(other.WaitForExit(5000))
        End Using
        Assert.Matches("(?m)^forms Form1$", child.Output)
        Assert.Equal(3, child.ExitCode)
        ' Cancel is pressed after Off was chosen, yet status stays 0.
        Assert.Contains("Software\\CD-Ejector status=0", child.Dump())
    End Sub

    <Fact>
    Public Sub AtSessionEndADiscOpensItsTrayAndTheEjectorWindow()
        ' The endsession step sends message &H11 to Form1. With a disc in D, the log records the
        ' tray opening and the Ejector window appears.
        Dim child As Child = New Child(Drives).Run("RegForm.btnEvaluate", "endsession", "forms")
        Assert.Matches("(?m)^forms Form1 Ejector$", child.Output)
        Assert.Equal(3, child.ExitCode)
        Assert.Equal({"set cdaudio!D door Open Wait"}, child.Log())
    End Sub

    <Fact>
    Public Sub AtSessionEndWithNoDiscTheProgramEnds()
        ' With no drive ready, nothing is logged and the entry point returns, so "returned" is the
        ' only output.
        Dim child As Child = New Child("C:Fixed E:CDRom").Run("RegForm.btnEvaluate", "endsession", "forms")
        Assert.Equal("returned", child.Output.Trim())
        Assert.Empty(child.Log())
    End Sub

    <Theory>
    <InlineData("btnLogOff", "Logoff", "-l")>
    <InlineData("btnShutdown", "Shutdown", "-s -t 00")>
    <InlineData("btnRestart", "Restart", "-r -t 00")>
    Public Sub EachEjectorButtonClosesTheTrayThenEndsTheSession(ByVal button As String, ByVal image As String, ByVal arguments As String)
        ' Hover and leave must each swap the button's image to the matching _Over or _Up resource.
        ' Clicking then ends the program with exit code 0.
        Dim child As Child = New Child(Drives).Run("RegForm.btnEvaluate", "endsession", "Ejector." & button & "~Hover", "Ejector." & button & "~Leave", "Ejector." & button)
        Assert.Contains(button & "~Hover " & pixel(image & "_Over"), child.Output)
        Assert.Contains(button & "~Leave " & pixel(image & "_Up"), child.Output)
        Assert.Equal(0, child.ExitCode)
        ' The log order is the tray opened at session end, then closed on the click, then shutdown
        ' with that button's arguments.
        Assert.Equal({"set cdaudio!D door Open Wait", "set cdaudio!D door closed Wait", "shutdown " & arguments}, child.Log())
    End Sub

    <Fact>
    Public Sub UntouchedForThirtySecondsTheEjectorShutsDown()
        ' A 40 s wait is longer than the ejector's 30 s idle limit. It must then close the tray
        ' and shut down with -s on its own.
        Dim child As Child = New Child(Drives).Run("RegForm.btnEvaluate", "endsession", "wait:40")
        Assert.Equal(0, child.ExitCode)
        Assert.Equal({"set cdaudio!D door Open Wait", "set cdaudio!D door closed Wait", "shutdown -s -t 00"}, child.Log())
    End Sub

    <Fact>
    Public Sub UninstallStopsOtherCopiesStartsMsiexecAndDeletesTheProductKey()
        Dim child As New Child
        Using other As Process = child.StartOtherCopy()
            ' No steps, only the uninstall argument carrying the product code.
            child.Run("--", "/u={0A1B2C3D-1234}")
            Assert.True(other.WaitForExit(5000))
        End Using
        Assert.Equal(0, child.ExitCode)
        Assert.Equal({"msiexec /x {0A1B2C3D-1234}"}, child.Log())
        Dim dump As String = child.Dump()
        ' The product key must be gone while the permanent key keeps its trial start. The trailing
        ' space keeps the WA key's lines from matching.
        Assert.DoesNotContain("Software\\CD-Ejector ", dump)
        Assert.Contains("Software\\WA\\CD-Ejector t1=", dump)
        ' The Windows folder must hold exactly one .wa file after uninstall.
        Assert.Single(Directory.GetFiles(child.Folder & "/w", "*.wa"))
    End Sub
End Class
