Module modWatchDogFuncs

    ''' <summary>
    ''' The polling client this service started last. Under Mono every Mono program's process name
    ''' reads "mono-sgen", so there a running client is known by its command line (RunsPollingClient).
    ''' </summary>
    Private pollingClient As Process
    Private monitorLock As New Object

    ''' <summary>
    ''' True when the process is the runtime running BribeRio.Client.Polling.exe, as its command line
    ''' (/proc/id/cmdline on Linux, arguments separated by NUL) names it.
    ''' </summary>
    Private Function RunsPollingClient(ByVal theProcess As Process) As Boolean
        Try
            If Not theProcess.ProcessName.StartsWith("mono", StringComparison.OrdinalIgnoreCase) Then Return False
            Dim args() As String = IO.File.ReadAllText("/proc/" & theProcess.Id & "/cmdline").Split(ChrW(0))
            Return args.Any(Function(arg) String.Equals(IO.Path.GetFileName(arg), "BribeRio.Client.Polling.exe", StringComparison.OrdinalIgnoreCase))
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes the entry to the event log logName under the source appName, creating the source
    ''' in that log first if it does not exist. Returns False when the entry could not be written.
    ''' </summary>
    Public Function WriteToEventLog(ByVal entry As String, ByVal appName As String, ByVal eventType As EventLogEntryType, ByVal logName As String) As Boolean
        Dim objEventLog As New EventLog
        Try
            If Not EventLog.SourceExists(appName) Then
                EventLog.CreateEventSource(appName, logName)
            End If
            objEventLog.Log = logName
            objEventLog.Source = appName
            objEventLog.WriteEntry(entry, eventType)
            Return True
        Catch ex As Exception
            Return False
        Finally
            objEventLog.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Keeps the POSLink polling client running: when it is not running, it is started from the
    ''' service's own folder.
    ''' </summary>
    Public Sub monitorPOSLink()
        Dim processList As Process()
        SyncLock monitorLock
            Try
                If pollingClient IsNot Nothing AndAlso Not pollingClient.HasExited Then Exit Sub
                processList = Process.GetProcesses()
                For i = 0 To processList.Length - 1
                    If String.Equals(processList(i).ProcessName.Trim.ToUpper(), "BRIBERIO.CLIENT.POLLING") OrElse RunsPollingClient(processList(i)) Then Exit Sub
                Next
                WriteToEventLog("Starting SyreRio Polling Client", "SyreRio WatchDog", EventLogEntryType.Warning, "SyreRio")
                pollingClient = Process.Start(IO.Path.Combine(My.Application.Info.DirectoryPath, "BribeRio.Client.Polling.exe"))
            Catch ex As Exception
                WriteToEventLog("SyreRio Polling Client Start Attempt Failed: " & ex.Message, "SyreRio WatchDog", EventLogEntryType.Warning, "SyreRio")
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Keeps Aloha (IBER or IBERQS) running through the batch file named by WATCHDOG.INI
    ''' [WATCHDOG] SYRERIOCMD in the service's folder, then the polling client as monitorPOSLink does.
    ''' </summary>
    Public Sub monitorAlohaAndSyreRio()
        Dim processList As Process()
        Dim alohaRunning As Boolean = False
        Try
            processList = Process.GetProcesses()
            For i = 0 To processList.Length - 1
                If String.Equals(processList(i).ProcessName.Trim.ToUpper(), "IBER") Or String.Equals(processList(i).ProcessName.Trim.ToUpper(), "IBERQS") Then
                    alohaRunning = True
                End If
            Next
            If Not alohaRunning Then
                Dim strReturnValue As String = New String(Chr(0), 256)
                Dim intLen As Integer = BribeRio.Common.Win32Declares.GetPrivateProfileStringByKeyName("WATCHDOG", "SYRERIOCMD", "", strReturnValue, 255, IO.Path.Combine(My.Application.Info.DirectoryPath, "WATCHDOG.INI"))
                WriteToEventLog("Starting Aloha", "SyreRio WatchDog", EventLogEntryType.Warning, "SyreRio")
                Process.Start(strReturnValue.Substring(0, intLen))
            End If
        Catch ex As Exception
            WriteToEventLog("Aloha Start Attempt Failed: " & ex.Message, "SyreRio WatchDog", EventLogEntryType.Warning, "SyreRio")
        End Try
        monitorPOSLink()
    End Sub

End Module
