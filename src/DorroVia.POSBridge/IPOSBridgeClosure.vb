' Declares a startup step that reports through an IReport and returns whether it succeeded.
Imports DorroVia.Common.InfrastructureServices.Log4Net

Public Interface IPOSBridgeClosure

    Function Startup(ByVal feedback As IReport) As Boolean

End Interface
