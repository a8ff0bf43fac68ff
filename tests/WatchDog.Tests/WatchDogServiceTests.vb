Imports System.CodeDom.Compiler
Imports System.IO
Imports Xunit

''' <summary>
''' Runs WatchDog.exe under mono-service from a temporary installation folder, with the event log
''' kept as files (MONO_EVENTLOG_TYPE=local:folder) and a small stand-in polling client that writes
''' its process id to started.txt and sleeps.
''' </summary>
Public Class WatchDogServiceTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own folder under the temp path, and Dispose deletes it, so tests
    ''' share no installation, log or lock file.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), "watchdog-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly inst As String = Path.Combine(root, "bin")
    ''' <summary>
    ''' mono-service writes the service's process id here; StopService kills that id and treats the
    ''' file's removal as the service having stopped.
    ''' </summary>
    Private ReadOnly lockFile As String = Path.Combine(root, "watchdog.lock")

    Private Sub StartService(ByVal noStartupDelay As Boolean, Optional ByVal clientRunning As Boolean = False)
        Directory.CreateDirectory(inst)
        Dim built As String = AppDomain.CurrentDomain.BaseDirectory
        For Each f In {"WatchDog.exe", "BribeRio.Common.dll"}
            File.Copy(Path.Combine(built, f), Path.Combine(inst, f))
        Next
        ' Every "<value>False</value>" in the built config becomes the flag's text, "True" or
        ' "False", since a Boolean joined to a string gives its name.
        File.WriteAllText(Path.Combine(inst, "WatchDog.exe.config"), File.ReadAllText(Path.Combine(built, "WatchDog.exe.config")).Replace("<value>False</value>", "<value>" & noStartupDelay & "</value>"))
        ' The compiled program is named as the polling client, so the service launches it; each
        ' launch appends its process id to started.txt and sleeps 60 s, so the line count of that
        ' file is the number of launches.
        Dim options As New CompilerParameters({"System.dll"}, Path.Combine(inst, "BribeRio.Client.Polling.exe")) With {.GenerateExecutable = True}
        Dim result = New Microsoft.CSharp.CSharpCodeProvider().CompileAssemblyFromSource(options,
            "class P { static void Main() { System.IO.File.AppendAllText(System.AppDomain.CurrentDomain.BaseDirectory + ""started.txt"", System.Diagnostics.Process.GetCurrentProcess().Id + ""\n""); System.Threading.Thread.Sleep(60000); } }")
        Assert.Empty(result.Errors)
        ' With clientRunning, a client is started before the service and awaited until its line
        ' appears, so the service finds it already running.
        If clientRunning Then
            Process.Start(New ProcessStartInfo("mono", Path.Combine(inst, "BribeRio.Client.Polling.exe")) With {.UseShellExecute = False})
            WaitFor(Function() Started().Length = 1)
        End If
        Dim start As New ProcessStartInfo("mono-service", "-l:" & lockFile & " -d:" & root & " " & Path.Combine(inst, "WatchDog.exe")) With {.UseShellExecute = False}
        ' The event log is kept as files under root, which Entries reads back.
        start.EnvironmentVariables("MONO_EVENTLOG_TYPE") = "local:" & Path.Combine(root, "eventlog")
        Process.Start(start).WaitForExit()
    End Sub

    Private Sub StopService()
        Process.Start("kill", File.ReadAllText(lockFile).Trim()).WaitForExit()
        WaitFor(Function() Not File.Exists(lockFile))
    End Sub

    ''' <summary>The event-log entries in order, as (time written, message).</summary>
    Private Function Entries() As List(Of Tuple(Of Date, String))
        Dim list As New List(Of Tuple(Of Date, String))
        Dim dir As String = Path.Combine(root, "eventlog", "SyreRio")
        If Not Directory.Exists(dir) Then Return list
        ' Log files are named by number and sorted as integers, so 10.log follows 9.log where a
        ' text sort would put it after 1.log.
        For Each f In Directory.GetFiles(dir, "*.log").OrderBy(Function(n) CInt(Path.GetFileNameWithoutExtension(n)))
            Dim lines = File.ReadAllLines(f)
            Dim stamp = lines.FirstOrDefault(Function(l) l.StartsWith("TimeGenerated: "))
            ' A file still being written is read on the next call.
            If stamp Is Nothing OrElse lines.Length < 7 Then Continue For
            ' 15 is the length of "TimeGenerated: ", leaving only the timestamp digits.
            stamp = stamp.Substring(15)
            ' The message is the file's last line, trimmed of spaces and NUL characters.
            list.Add(Tuple.Create(Date.ParseExact(stamp, "yyyyMMddHHmmssfff", Nothing), lines.Last().Trim(" "c, ChrW(0))))
        Next
        Return list
    End Function

    Private Function Logged(ByVal message As String) As Tuple(Of Date, String)
        ' Returns Nothing until a matching entry is logged, which the tests' WaitFor conditions
        ' rely on.
        Return Entries().FirstOrDefault(Function(e) e.Item2 = message)
    End Function

    Private Function Started() As String()
        Dim f As String = Path.Combine(inst, "started.txt")
        Return If(File.Exists(f), File.ReadAllLines(f), New String() {})
    End Function

    ''' <summary>
    ''' Polls every 100 ms until the condition holds or the time runs out, then asserts it once
    ''' more, so a timeout fails the test.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 15)
        Dim limit As Date = Now.AddSeconds(seconds)
        While Not condition() AndAlso Now < limit
            Threading.Thread.Sleep(100)
        End While
        Assert.True(condition())
    End Sub

    <Fact>
    Public Sub StartWithNoStartupDelayChecksAtOnce()
        StartService(True)
        WaitFor(Function() Logged("Starting SyreRio Polling Client") IsNot Nothing AndAlso Started().Length = 1)
        ' Difference between the two entries' TimeGenerated stamps, not the time the test waited.
        Dim gap = Logged("Starting SyreRio Polling Client").Item1 - Logged("Starting WatchDog - No Startup Delay").Item1
        Assert.True(gap.TotalMilliseconds < 1000, gap.ToString())
        StopService()
    End Sub

    <Fact>
    Public Sub StartWithStartupDelayChecksAfterTheDelay()
        StartService(False)
        WaitFor(Function() Logged("Starting SyreRio Polling Client") IsNot Nothing AndAlso Started().Length = 1)
        Dim gap = Logged("Starting SyreRio Polling Client").Item1 - Logged("Starting WatchDog").Item1
        Assert.True(gap.TotalMilliseconds >= 2500, gap.ToString())
        StopService()
    End Sub

    <Fact>
    Public Sub CheckLeavesARunningClientAloneAndRestartsAnEndedOne()
        StartService(True)
        WaitFor(Function() Started().Length = 1)
        ' Two more checks, 2 s apart, while the client runs.
        Threading.Thread.Sleep(4500)
        Assert.Single(Started())
        ' Ends the first client by the id it wrote, so the next check should launch a second one.
        Process.GetProcessById(CInt(Started()(0))).Kill()
        WaitFor(Function() Started().Length = 2, 5)
        ' Exactly two start entries show that no check restarted the client while it ran.
        Assert.Equal(2, Entries().Where(Function(e) e.Item2 = "Starting SyreRio Polling Client").Count())
        StopService()
    End Sub

    <Fact>
    Public Sub CheckStartsNoSecondClientBesideOneAlreadyRunning()
        StartService(True, clientRunning:=True)
        WaitFor(Function() Logged("Starting WatchDog - No Startup Delay") IsNot Nothing)
        ' The first check and two more, 2 s apart.
        Threading.Thread.Sleep(4500)
        Assert.Single(Started())
        ' The client started in StartService wrote the only line, and the service logged no start
        ' of its own.
        Assert.Null(Logged("Starting SyreRio Polling Client"))
        StopService()
    End Sub

    <Fact>
    Public Sub StopLogsStoppingWatchDog()
        StartService(True)
        WaitFor(Function() Started().Length = 1)
        StopService()
        ' The stop entry must be last, and the single line shows no client was launched during
        ' shutdown.
        Assert.Equal("Stopping WatchDog", Entries().Last().Item2)
        Assert.Single(Started())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A test that failed before StopService leaves the service running; it is stopped here,
        ' and each client is then killed, ignoring any that have already ended.
        If File.Exists(lockFile) Then StopService()
        For Each id In Started()
            Try
                Process.GetProcessById(CInt(id)).Kill()
            Catch ex As Exception
            End Try
        Next
        Directory.Delete(root, True)
    End Sub

End Class
