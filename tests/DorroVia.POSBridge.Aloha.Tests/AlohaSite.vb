Imports System.Configuration
Imports System.IO
Imports System.Xml
Imports DorroVia.Common.InfrastructureServices.Log4Net
Imports DorroVia.POSBridge
Imports DorroVia.POSLink.SecureConfiguration
Imports Xunit

' The POS stand-in, the settings store and IBERDIR belong to the process: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A restaurant for one test: a fresh copy of the POS sample data stubs/Aloha as IBERDIR (so the
''' POS stand-in starts again from its seed data), the settings store beside the test assembly with
''' the provider's ALOHAINT keys, and the provider loaded from this assembly's .config as 004's
''' UsePOSBridge loads it for every call.
''' </summary>
Public Class AlohaSite
    Implements IDisposable

    ' the tests build into tests/DorroVia.POSBridge.Aloha.Tests/bin/Debug/
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))
    Public ReadOnly IberDir As String = Path.Combine(Path.GetTempPath(), "aloha-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Feedback As New Feedback
    ' Read once: in the test's AppDomain, Mono's System.Web (the provider's HttpUtility) then swaps in
    ' its web configuration, which has no such section.
    Private Shared ReadOnly Section As POSBridgeProviderConfigurationSection = DirectCast(ConfigurationManager.GetSection("POSBridgeProvider"), POSBridgeProviderConfigurationSection)

    ''' <param name="keys">Store keys besides the defaults, as "SECTION/KEY=value".</param>
    Public Sub New(ParamArray keys() As String)
        Directory.CreateDirectory(Path.Combine(IberDir, "DATA"))
        For Each f In Directory.GetFiles(Path.Combine(Root, "stubs", "Aloha", "DATA"))
            File.Copy(f, Path.Combine(IberDir, "DATA", Path.GetFileName(f)))
        Next
        Environment.SetEnvironmentVariable("IBERDIR", IberDir)
        Environment.SetEnvironmentVariable("LOCALDIR", Nothing)

        ' terminal 99 is also the one the read-only jobs use when no job has read the store yet
        Dim settings = AppSettings.InitializeNew()
        settings.Password = "store"
        For Each k In {"ALOHAINT/TERMID=99", "ALOHAINT/COMEMPID=100", "ALOHAINT/COMEMPJC=10", "ALOHAINT/COMEMPPW=1234",
                       "ALOHAINT/QUEUEID=1", "ALOHAINT/DEFAULTTBLID=10", "ALOHAINT/COMMANAGERID=101"}.Concat(keys)
            Dim sectionKey = k.Substring(0, k.IndexOf("="c)).Split("/"c)
            settings.SetValue(sectionKey(0), sectionKey(1), k.Substring(k.IndexOf("="c) + 1))
        Next
        Assert.True(settings.Save(), settings.LastErrorMessage)
    End Sub

    ''' <summary>The provider, as 004's UsePOSBridge makes it: section, provider collection, default provider.</summary>
    Public Function Provider() As POSBridgeProviderBase
        Dim section = AlohaSite.Section
        Dim providers As New POSBridgeProviderCollection
        System.Web.Configuration.ProvidersHelper.InstantiateProviders(section.Providers, providers, GetType(POSBridgeProviderBase))
        Return providers.Item(section.DefaultProvider)
    End Function

    ''' <summary>SubmitOrders through a new provider; the reply as a document.</summary>
    Public Function Submit(request As String) As XmlDocument
        Dim reply As New XmlDocument
        reply.LoadXml(Provider().SubmitOrders(request, Feedback))
        Return reply
    End Function

    ''' <summary>The POS's terminal functions, as a cashier at the POS uses them.</summary>
    Public Function Pos() As IberLib53.IberFuncs
        Return New IberLib53.IberFuncsClass
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(IberDir, True)
    End Sub
End Class

''' <summary>The host's IReport (004's MainForm): keeps what the provider reports.</summary>
Public Class Feedback
    Implements IReport

    Public ReadOnly Errors As New List(Of String)

    Public Sub ReportLog(msg As String, Optional eventlog As Boolean = False) Implements IReport.ReportLog
    End Sub

    Public Sub ReportDebug(level As Short, msg As String, Optional eventlog As Boolean = False) Implements IReport.ReportDebug
    End Sub

    Public Sub ReportErr(msg As String, Optional eventlog As Boolean = False) Implements IReport.ReportErr
        Errors.Add(msg)
    End Sub

    Public Sub ReportEx(ex As Exception) Implements IReport.ReportEx
        Errors.Add(ex.ToString())
    End Sub

    Public Sub ReportOptional(data As String, Optional writeToDebug As Boolean = False) Implements IReport.ReportOptional
    End Sub
End Class
