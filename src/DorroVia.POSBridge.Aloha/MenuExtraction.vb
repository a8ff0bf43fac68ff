Imports DorroVia.Common.InfrastructureServices.Log4Net
Imports System.Web
Imports System.Security.Cryptography
Imports DorroVia.POSLink.SecureConfiguration
Imports System.IO
Imports BribeRio.Common

''' <summary>
''' Launches the menu export tool and waits for it, reporting progress and errors through the
''' given feedback object.
''' </summary>
Module MenuExtraction
    ''' <summary>Generates an XML menu of the sort used by online ordering. </summary>
    ''' <param name="targetFile">Full path to the target file</param>
    ''' <param name="menuFilter">Filter tags, usually AVAILABLE_ONLINE </param>
    ''' <param name="subscriberId">Identity DB subscriber Id</param>
    ''' <param name="licenseeSiteId">Identity DB site id</param>
    ''' <param name="feedback">Error Reporting object</param>
    ''' <returns>True on success </returns>
    Public Function getXMLMenu(targetFile As String, menuFilter As String, subscriberId As Integer, licenseeSiteId As String, feedback As IReport) As Boolean
        ' Any runtime error from here on jumps to errexit, which logs Err.Description and
        ' returns False.
        On Error GoTo errexit
        Dim capCmd As String

        feedback.ReportLog("Generating XML Menu", False)

        ' Path.Combine joins with the platform's separator, so the program's folder is found on Mono too.
        capCmd = IO.Path.Combine(My.Application.Info.DirectoryPath, "AlohaMenuExtractor.exe") & " /SUBSCRIBERID " & subscriberId &
            " /LOCATIONID " & licenseeSiteId &
            " /S " & menuFilter &
            " /XMLFULLPATH " & targetFile & getPOSMenuDataDir()
        feedback.ReportDebug(4, capCmd, False)
        ' Shell with Wait False returns the process ID at once, and that ID is handed to
        ' WaitForProcess. True only means the tool started and the wait returned, because the
        ' tool's own result is not read here.
        CommonHelpers.WaitForProcess(Shell(capCmd, AppWinStyle.MinimizedFocus, False))

        ' This return keeps the success path from falling into the error handler below.
        Return True

errexit:
        feedback.ReportErr("getXMLMenu:" & Err.Description, False)
        Return False
    End Function

End Module
