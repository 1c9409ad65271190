''' <summary>
''' Starts the database stand-in (stubs/AccessDb/start.sh) once per test run, if it is not running yet, and
''' points unixODBC at its DSN ZalleviaMES (ODBCINI, ODBCSYSINI) before the first connection.
''' </summary>
Public Module AccessDbStandIn
    Private started As Boolean

    Public Sub EnsureStarted()
        SyncLock GetType(AccessDbStandIn)
            If started Then Return
            Dim dir As String = AppDomain.CurrentDomain.BaseDirectory
            Do Until File.Exists(Path.Combine(dir, "stubs", "AccessDb", "start.sh"))
                dir = Path.GetDirectoryName(dir)
            Loop
            Dim psi As New ProcessStartInfo("bash", """" & Path.Combine(dir, "stubs", "AccessDb", "start.sh") & """") With {
                .UseShellExecute = False, .RedirectStandardOutput = True}
            Using p As Process = Process.Start(psi)
                Dim output As String = p.StandardOutput.ReadToEnd()
                p.WaitForExit()
                Assert.True(p.ExitCode = 0, output)
                For Each line As String In output.Split(ControlChars.Lf)
                    If line.StartsWith("export ") Then
                        Dim kv() As String = line.Substring(7).Split(New Char() {"="c}, 2)
                        Environment.SetEnvironmentVariable(kv(0), kv(1).Trim())
                    End If
                Next
            End Using
            started = True
        End SyncLock
    End Sub
End Module
