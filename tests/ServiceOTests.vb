Imports System.ComponentModel
Imports System.IO
Imports System.ServiceProcess
Imports Xunit

Public Class ServiceOTests

    ' mono-service catches USR1, USR2 and TERM only after OnStart has run; a signal sent before that ends it.
    Private Shared Function HandlesSignals(ByVal service As Process) As Boolean
        Dim status = File.ReadAllLines("/proc/" & service.Id & "/status")
        ' SigCgt holds a hex mask of caught signals, with bit n-1 set for signal n; Substring(7)
        ' drops the label, and the mask must include USR1 (10), USR2 (12) and TERM (15).
        Return (Convert.ToInt64(status.First(Function(line) line.StartsWith("SigCgt:")).Substring(7).Trim(), 16) And &H4A00) = &H4A00
    End Function

    <Fact>
    Public Sub LogsStartPauseContinueAndStopUnderMonoService()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim lockFile = Path.Combine(folder, "lock")
        Directory.CreateDirectory(folder)
        ' The random folder keeps entries from earlier test runs out, and setting the variable on
        ' this process lets both the child service and this test's EventLog use it.
        Environment.SetEnvironmentVariable("MONO_EVENTLOG_TYPE", "local:" & folder)
        ' --no-daemon keeps mono-service in the foreground, so this Process handle is the service
        ' itself and can be waited on.
        Dim host = New ProcessStartInfo("mono-service", String.Format("--no-daemon -l:""{0}"" ""{1}""", lockFile, GetType(ServiceO).Assembly.Location))
        host.UseShellExecute = False
        ' Counts the entries expected so far; the stopping entry is counted only after the process
        ' exits.
        Dim written = 0
        ' The second start finds source "ServiceOne" registered already, and logs all the same.
        For run = 1 To 2
            Using service = Process.Start(host)
                For Each signal In {"-USR1", "-USR2", "-TERM"}
                    written += 1
                    Dim deadline = DateTime.Now.AddSeconds(30)
                    ' A signal goes out only once the previous step is logged and the handlers are
                    ' in place: in run 1, USR1 waits for 1 entry, USR2 for 2 and TERM for 3, and
                    ' run 2 begins at 5.
                    While Not (EventLog.Exists("ServiceOneLog") AndAlso New EventLog("ServiceOneLog").Entries.Count = written AndAlso HandlesSignals(service))
                        Assert.True(DateTime.Now < deadline, "timed out")
                        Threading.Thread.Sleep(100)
                    End While
                    Process.Start("kill", signal & " " & service.Id).WaitForExit()
                Next
                Assert.True(service.WaitForExit(30000))
                written += 1
            End Using
        Next
        Dim cycle = {"ServiceOne is starting", "ServiceOne is pausing", "ServiceOne is continuing", "ServiceOne is stopping"}
        ' Both runs write to the same folder, so the log must hold two full cycles in order.
        Assert.Equal(cycle.Concat(cycle), New EventLog("ServiceOneLog").Entries.Cast(Of EventLogEntry)().Select(Function(e) e.Message))
    End Sub

    <Fact>
    Public Sub ProjectInstallerIsRunByInstallutilForTheSameService()
        Dim attribute = CType(System.Attribute.GetCustomAttribute(GetType(ProjectInstaller), GetType(RunInstallerAttribute)), RunInstallerAttribute)
        Assert.True(attribute.RunInstaller)
        Dim installer = New ProjectInstaller().Installers.OfType(Of ServiceInstaller)().Single()
        Assert.Equal(New ServiceO().ServiceName, installer.ServiceName)
    End Sub

End Class
