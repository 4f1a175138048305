Imports System.Reflection

''' <summary>
''' The child process of the tests: "dump" prints the program's registry keys (decrypted where
''' WARegistry encrypted them); otherwise it starts CD-Ejector in this process with the arguments
''' after "--" and plays the steps before them, one a second, as a user would:
''' trial:N (before the start: a first start whose trial began N days back), Form.control (click),
''' Form.Close(), Form.control=value (type, tick or choose), Form.control? (print it),
''' Form.control~hover or ~leave (print its image's corner), msgbox (print and close it), endsession
''' (Windows' part at session end), forms (print the open forms), wait:N (N seconds). Exit code 3:
''' still running after them; 4: a step's window did not open within 20 s.
''' </summary>
Module Driver
    Private ReadOnly steps As New Queue(Of String)
    Private idleUntil As Date, waitingSince As Date = Now

    Function Main(ByVal args() As String) As Integer
        If args(0) = "dump" Then
            For Each keyName As String In {"Software\\CD-Ejector", "Software\\WA\\CD-Ejector", "Software\\Microsoft\\Windows\\CurrentVersion\\Run"}
                Dim key As RegistryKey = Registry.LocalMachine.OpenSubKey(keyName)
                If key Is Nothing Then Continue For
                For Each valueName As String In key.GetValueNames()
                    Dim value As String = key.GetValue(valueName)
                    Try : value = WARegistry.Decrypt(value) : Catch ex As Exception : End Try
                    Console.WriteLine(keyName & " " & valueName & "=" & value)
                Next
            Next
            Return 0
        End If
        Dim split As Integer = Array.IndexOf(args, "--")
        If split < 0 Then split = args.Length
        For Each stepText As String In args.Take(split)
            If stepText.StartsWith("trial:") Then
                startedDaysBack(CInt(stepText.Substring(6)))
            Else
                steps.Enqueue(stepText)
            End If
        Next
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, AddressOf tick
        timer.Start()
        GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, New Object() {args.Skip(split + 1).ToArray()})
        Console.WriteLine("returned")
        Return 0
    End Function

    ''' <summary>A first start, then the trial's start moved the given days back.</summary>
    Sub startedDaysBack(ByVal days As Integer)
        Dim regForm As New RegForm
        regForm.registered()
        WARegistry.CreateExpirySetting("CD-Ejector", Now.Date.AddDays(-days), 30)
        WARegistry.CreatePermanentSetting("WA", "CD-Ejector", Now.Date.AddDays(-days), 30)
    End Sub

    Private Function openForm(ByVal typeName As String) As Form
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = typeName AndAlso f.Visible)
    End Function

    Private Sub tick(ByVal sender As Object, ByVal e As EventArgs)
        If Now < idleUntil Then
            waitingSince = Now
            Return
        End If
        If steps.Count = 0 Then
            Console.WriteLine("running")
            Environment.Exit(3)
        End If
        Dim stepText As String = steps.Peek()
        Dim parts() As String = stepText.Split(New Char() {"."c}, 2)
        Dim form As Form = openForm(If(stepText = "msgbox", "MessageBoxForm", If(stepText = "endsession", "Form1", parts(0))))
        If form Is Nothing AndAlso Not stepText.StartsWith("wait:") AndAlso stepText <> "forms" Then
            If Now > waitingSince.AddSeconds(20) Then
                Console.WriteLine("stuck at " & stepText)
                Environment.Exit(4)
            End If
            Return
        End If
        steps.Dequeue()
        idleUntil = Now.AddSeconds(1)
        If stepText.StartsWith("wait:") Then
            idleUntil = Now.AddSeconds(CInt(stepText.Substring(5)))
        ElseIf stepText = "forms" Then
            Console.WriteLine("forms " & String.Join(" ", Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).Select(Function(f) f.GetType().Name)))
        ElseIf stepText = "msgbox" Then
            Console.WriteLine("msgbox " & form.Text & ": " & CStr(form.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)))
            form.Close()
        ElseIf stepText = "endsession" Then
            ' Mono leaves the main form disabled after a modal dialog shown in its Load; Windows does not.
            form.Enabled = True
            form.GetType().GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, New Object() {Message.Create(form.Handle, &H11, IntPtr.Zero, IntPtr.Zero)})
            form.Close()
        ElseIf parts(1) = "Close()" Then
            form.Close()
        Else
            Dim name() As String = parts(1).Split("="c, "?"c, "~"c)
            Dim control As Control = form.Controls.Find(name(0), True)(0)
            If parts(1).EndsWith("?") Then
                Console.WriteLine(stepText & " " & control.Text & " " & control.ForeColor.Name & " " & (TypeOf control Is CheckBox AndAlso CType(control, CheckBox).Checked))
            ElseIf parts(1).Contains("~") Then
                GetType(Control).GetMethod("OnMouse" & name(1), BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, New Object() {EventArgs.Empty})
                Console.WriteLine(stepText & " " & CType(control.BackgroundImage, Drawing.Bitmap).GetPixel(0, 0).ToArgb())
            ElseIf TypeOf control Is CheckBox Then
                CType(control, CheckBox).Checked = CBool(name(1))
            ElseIf TypeOf control Is ComboBox Then
                CType(control, ComboBox).SelectedIndex = CType(control, ComboBox).FindStringExact(name(1))
            ElseIf parts(1).Contains("=") Then
                control.Text = name(1)
            Else
                ' Clicked once this tick is over: Mono fires no tick during a tick, and a click may
                ' open a modal window that a later step answers.
                form.BeginInvoke(New MethodInvoker(AddressOf CType(control, Button).PerformClick))
            End If
        End If
    End Sub
End Module
