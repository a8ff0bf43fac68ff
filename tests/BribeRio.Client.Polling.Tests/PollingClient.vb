Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports DorroVia.POSLink.SecureConfiguration
Imports Xunit

''' <summary>
''' A store's machine in a temporary folder: a copy of the installation folder bin/ with its own
''' settings store, a copy of the POS sample data stubs/Aloha as IBERDIR, the order server stand-in,
''' and the polling client started from there as a user starts it (mono, on the test run's display).
''' Requests go through the in-store web service stand-in, which reads the address from the store.
''' </summary>
Public Class PollingClient
    Implements IDisposable

    ' the tests build into tests/BribeRio.Client.Polling.Tests/bin/Debug/
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "polling-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Install As String = Path.Combine(Folder, "bin")
    Public ReadOnly Orders As String = Path.Combine(Folder, "orders")
    Public ReadOnly PubDir As String = Path.Combine(Folder, "pub")
    Public ReadOnly IberDir As String = Path.Combine(Folder, "Aloha")
    Private ReadOnly m_processes As New List(Of Process)

    Public Sub New()
        Me.New(Nothing)
    End Sub

    ''' <param name="providerType">Nothing: starts the program as installed and waits until it is ready;
    ''' else the provider type written into the program's .config, and nothing is started.</param>
    Friend Sub New(providerType As String)
        For Each d In {Install, Orders, PubDir}
            Directory.CreateDirectory(d)
        Next
        ' the programs' logs of earlier runs stay behind
        For Each f In Directory.GetFiles(Path.Combine(Root, "bin")).Where(Function(name) Not name.EndsWith(".log"))
            File.Copy(f, Path.Combine(Install, Path.GetFileName(f)))
        Next
        For Each f In Directory.GetFiles(Path.Combine(Root, "stubs", "Aloha"), "*", SearchOption.AllDirectories)
            Dim target = Path.Combine(IberDir, f.Substring(Path.Combine(Root, "stubs", "Aloha").Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            File.Copy(f, target)
        Next
        Dim orderServerPort = FreePort()
        Dim settings = AppSettings.InitializeNew()
        settings.Password = "store"
        settings.SetValue("GENERAL", "SITEID", "1001")
        settings.SetValue("INSTORESERVICES", "INSTORESERVICESENABLED", "True")
        settings.SetValue("INSTORESERVICES", "SERVICEIPADDRESS", "127.0.0.1")
        settings.SetValue("INSTORESERVICES", "SERVICETCPPORT", FreePort().ToString())
        settings.SetValue("INSTORESERVICES", "PUBDIR", PubDir)
        settings.SetValue("HTTP", "SECURESERVICEURL", "http://127.0.0.1:" & orderServerPort & "/")
        settings.SetValue("HTTP", "REQUESTTIMEOUT", "10")
        ' the POS terminal and login the provider works with (stubs/Aloha/DATA/IBERLIB53.XML), and the delivery tickets' printer
        For Each key In {"TERMID=1", "COMEMPID=100", "COMEMPJC=10", "COMEMPPW=1234", "QUEUEID=1", "DEFAULTTBLID=10", "DELTICKETPRINTERID=2"}
            settings.SetValue("ALOHAINT", key.Split("="c)(0), key.Split("="c)(1))
        Next
        Assert.True(settings.Save(), settings.LastErrorMessage)
        File.Copy(AppSettings.SecureConfigurationPath(), Path.Combine(Install, "SecureConfiguration.scfg"), True)

        If providerType Is Nothing Then
            Try
                Run("OrderServer.exe", orderServerPort & " " & Orders)
                Run("BribeRio.Client.Polling.exe", "")
                WaitFor(Function() Log().Contains("ORDER BRIDGE INTERFACE INIT COMPLETED"))
            Catch
                Dispose()
                Throw
            End Try
        Else
            Dim config = Path.Combine(Install, "BribeRio.Client.Polling.exe.config")
            File.WriteAllText(config, File.ReadAllText(config).Replace("DorroVia.POSBridge.Aloha.AlohaPOSBridgeProvider,", providerType & ","))
        End If
    End Sub

    ''' <summary>Starts a program of the installation copy with mono; it is ended on Dispose.</summary>
    Public Function Run(program As String, arguments As String, Optional captureOutput As Boolean = False) As Process
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(Install, program) & """ " & arguments) With {
            .UseShellExecute = False, .WorkingDirectory = Install, .RedirectStandardOutput = captureOutput}
        start.EnvironmentVariables("IBERDIR") = IberDir
        start.EnvironmentVariables("MONO_IOMAP") = "all"
        start.EnvironmentVariables.Remove("LOCALDIR")
        Dim p = Process.Start(start)
        m_processes.Add(p)
        Return p
    End Function

    ''' <summary>Sends the request file's text with the web service stand-in; its reply, or "FAIL: reason".</summary>
    Public Function Send(request As String) As String
        Dim file = Path.Combine(Folder, "request.xml")
        IO.File.WriteAllText(file, request)
        Dim client = Run("InStoreWebService.exe", """" & file & """", True)
        Dim reply = client.StandardOutput.ReadToEnd()
        client.WaitForExit()
        Return reply.Trim()
    End Function

    ''' <summary>The polling client's log so far (its log4net file in the installation folder).</summary>
    Public Function Log() As String
        Dim file = Path.Combine(Install, "BribeRio.Client.Polling.log")
        If Not IO.File.Exists(file) Then Return ""
        Using reader As New StreamReader(New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            Return reader.ReadToEnd()
        End Using
    End Function

    Public Shared Sub WaitFor(condition As Func(Of Boolean))
        Dim until = Now.AddSeconds(60)
        While Not condition()
            Assert.True(Now < until, "timed out")
            Thread.Sleep(200)
        End While
    End Sub

    Private Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p In m_processes
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        Directory.Delete(Folder, True)
    End Sub
End Class
