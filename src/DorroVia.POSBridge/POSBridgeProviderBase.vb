' Defines the operations every bridge provider must implement on the .NET provider model, so a
' concrete provider can be chosen from configuration. Each operation receives an IReport for
' feedback.
Imports System.Configuration.Provider
Imports DorroVia.Common.InfrastructureServices.Log4Net

Public MustInherit Class POSBridgeProviderBase
    Inherits ProviderBase

    Public MustOverride Function SubmitOrders(ByVal xmlRequest As String, ByVal feedback As IReport) As String
    Public MustOverride Function SubmitPrintJobs(ByVal xmlRequest As String, ByVal feedback As IReport) As String
    ''' <summary>
    ''' Success is reported as a Boolean; the menu itself goes to targetFile.
    ''' </summary>
    Public MustOverride Function ExtractMenu(ByVal targetFile As String, ByVal menuFilter As String, ByVal subscriberId As Integer, ByVal licenseeSiteId As String, ByVal feedback As IReport) As Boolean
    Public MustOverride Function IsTerminalReady(ByVal feedback As IReport) As Boolean
    Public MustOverride Function GetSiteProperties(ByVal feedback As IReport) As String
End Class
