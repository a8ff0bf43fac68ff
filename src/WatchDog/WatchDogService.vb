' Runs as a Windows service that watches a point-of-sale setup on a timer, in one of two modes
' picked by a constant. OnStart either checks at once when the NoStartupDelay setting is on, or
' enables a startup timer whose first tick switches on the recurring watchdog timer. Each watchdog
' tick calls the current mode's monitor routine. OnStop disables both timers, then either kills
' processes by name (first mode) or runs the monitor routine once more (second mode).
Imports System.Runtime.InteropServices.Marshal
Imports System.Environment
Imports System.ComponentModel
Imports System.Timers.Timer
Public Class WatchDogService

    Private Const watchAloha As Integer = 1
    Private Const watchMicros As Integer = 2
    ''' <summary>
    ''' Read by OnStart, OnStop and every tick to pick the mode; it starts in the second mode and
    ''' nothing here changes it.
    ''' </summary>
    Private watchDogType As Integer = watchMicros
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub


    Protected Overrides Sub OnStart(ByVal args() As String)

        If (My.Settings.NoStartupDelay) Then
            WriteToEventLog("Starting WatchDog - No Startup Delay", "SyreRio WatchDog", EventLogEntryType.Information, "SyreRio")
            ' The first mode runs its check before enabling the timer, while the second mode
            ' enables the timer before its first check.
            Select Case watchDogType
                Case watchAloha
                    monitorAlohaAndSyreRio()
                    tmrWatchDog.Enabled = True
                Case watchMicros
                    tmrWatchDog.Enabled = True
                    monitorPOSLink()
            End Select
        Else
            WriteToEventLog("Starting WatchDog", "SyreRio WatchDog", EventLogEntryType.Information, "SyreRio")
            ' On this path no check runs until tmrStartup elapses and enables tmrWatchDog.
            tmrStartup.Enabled = True
        End If
    End Sub

    Protected Overrides Sub OnStop()
        WriteToEventLog("Stopping WatchDog", "SyreRio WatchDog", EventLogEntryType.Information, "SyreRio")
        ' Both timers are disabled first so that no further ticks start monitoring while the
        ' shutdown steps run.
        tmrWatchDog.Enabled = False
        tmrStartup.Enabled = False
        Select Case watchDogType
            Case watchAloha
                Dim processList As Process()
                Dim theProcess As Process

                'terminate Aloha
                Try
                    ' Names are trimmed and upper-cased, so the match ignores case. An exception
                    ' on any process ends this loop early and logs a single warning.
                    processList = Process.GetProcesses()
                    For i = 0 To processList.Length - 1
                        theProcess = processList(i)
                        If String.Equals(theProcess.ProcessName.Trim.ToUpper(), "IBER") Or String.Equals(theProcess.ProcessName.Trim.ToUpper(), "IBERQS") Then
                            WriteToEventLog("Terminating Aloha", "SyreRio WatchDog", EventLogEntryType.Warning, "SyreRio")
                            theProcess.Kill()
                        End If
                    Next
                Catch ex As Exception
                    WriteToEventLog("Aloha Termination Attempt Failed", "SyreRio WatchDog", EventLogEntryType.Warning, "SyreRio")
                End Try

                'terminate the SyreRio polling client
                Try
                    ' A fresh process list is taken, so this search still runs even if the first
                    ' loop failed.
                    processList = Process.GetProcesses()
                    For i = 0 To processList.Length - 1
                        theProcess = processList(i)
                        If String.Equals(theProcess.ProcessName.Trim.ToUpper(), "BRIBERIO.CLIENT.POLLING") Then
                            WriteToEventLog("Terminating SyreRio Polling Client", "SyreRio WatchDog", EventLogEntryType.Warning, "SyreRio")
                            theProcess.Kill()
                        End If
                    Next
                Catch ex As Exception
                    WriteToEventLog("SyreRio Termination Attempt Failed", "SyreRio WatchDog", EventLogEntryType.Warning, "SyreRio")
                End Try

            Case watchMicros
                monitorPOSLink()
        End Select
    End Sub

    Private Sub tmrStartup_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrStartup.Elapsed
        ' Disabling tmrStartup right after enabling the watchdog makes this handler act only once.
        tmrWatchDog.Enabled = True
        tmrStartup.Enabled = False
    End Sub

    Private Sub tmrWatchDog_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrWatchDog.Elapsed
        Select Case watchDogType
            Case watchAloha
                monitorAlohaAndSyreRio()
            Case watchMicros
                monitorPOSLink()
        End Select
    End Sub

End Class
