''' <summary>
''' Runs Driver.vb in a child process named CD-Ejector (see build.sh), as the tests' stand-in for a
''' user, with a registry, Windows folder (holding the Run key that Windows has) and stand-in log of
''' its own, and the drives given.
''' </summary>
Public Class Child
    Public ReadOnly Folder As String = Path.GetTempFileName()
    Public ReadOnly Drives As String
    Public Output As String
    Public ExitCode As Integer

    Public Sub New(Optional ByVal drives As String = "")
        Me.Drives = drives
        File.Delete(Folder)
        Directory.CreateDirectory(Folder & "/w")
        Directory.CreateDirectory(Folder & "/reg/LocalMachine/software/microsoft/windows/currentversion/run")
    End Sub

    ''' <summary>Plays the steps, with the program's arguments after "--", and waits for the end.</summary>
    Public Function Run(ByVal ParamArray steps() As String) As Child
        Dim start As New ProcessStartInfo("CD-Ejector", """" & GetType(Driver).Assembly.Location & """ " & String.Join(" ", steps)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        start.EnvironmentVariables("MONO_REGISTRY_PATH") = Folder & "/reg"
        start.EnvironmentVariables("WINDIR") = Folder & "/w"
        start.EnvironmentVariables("STUB_LOG") = Folder & "/log"
        start.EnvironmentVariables("FSO_DRIVES") = Drives
        Using process As Process = Process.Start(start)
            Output = process.StandardOutput.ReadToEnd()
            process.WaitForExit()
            ExitCode = process.ExitCode
        End Using
        Return Me
    End Function

    ''' <summary>The registry as a fresh start sees it, a "key name=value" line each (a run of its own).</summary>
    Public Function Dump() As String
        Return Run("dump").Output
    End Function

    ''' <summary>Another running copy of the tool: a process named CD-Ejector that waits a minute.</summary>
    Public Function StartOtherCopy() As Process
        File.Copy("/bin/sleep", Folder & "/CD-Ejector")
        Return Process.Start(Folder & "/CD-Ejector", "60")
    End Function

    ''' <summary>The stand-ins' log, once the shutdown stand-in has had its moment.</summary>
    Public Function Log() As String()
        Threading.Thread.Sleep(1500)
        If Not File.Exists(Folder & "/log") Then Return New String() {}
        Return File.ReadAllLines(Folder & "/log")
    End Function
End Class
