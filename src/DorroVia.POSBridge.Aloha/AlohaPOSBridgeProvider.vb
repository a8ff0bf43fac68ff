' Adapts the generic POS bridge calls to an Aloha terminal: menu extraction, order and query
' submission, print jobs, terminal readiness and site properties. Requests arrive as XML strings,
' and most query commands return the request document with their results appended inside the
' matching element. Each query command opens its own AlohaInterface and always disposes it. The
' add-check, print and terminal-check paths instead share module-level state: gloPOSResponse,
' gloInterfaceCredentials and gloAlohaCmd, set up by pgmInit and initIberFuncsInterface and
' released by resetIberFuncsInterface. Failures are reported through IReport and turned into an
' empty string or False rather than thrown.
Imports System.Web

Imports System.Xml
Imports System.IO

Imports DorroVia.POSBridge
Imports DorroVia.Common.InfrastructureServices.Log4Net
Imports DorroVia.POSLink.SecureConfiguration

Public Class AlohaPOSBridgeProvider
    Inherits POSBridgeProviderBase

    ''' <summary>
    ''' When True, alohaAddCheckRequest skips pgmInit and initIberFuncsInterface and runs against
    ''' MockIberFuncs with fixed login values.
    ''' </summary>
    Public Property UnitTestingActive As Boolean = False
    ''' <summary>
    ''' Assigned into gloAlohaCmd only on the UnitTestingActive path of alohaAddCheckRequest.
    ''' </summary>
    Public Property MockIberFuncs As IberLib53.IberFuncs = Nothing

    ''' <summary>
    ''' Delegates to MenuExtraction.getXMLMenu; any exception is reported and the result becomes
    ''' False.
    ''' </summary>
    Public Overrides Function ExtractMenu(ByVal targetFile As String, menuFilter As String, ByVal subscriberId As Integer, ByVal licenseeSiteId As String, ByVal feedback As IReport) As Boolean
        Try
            Return MenuExtraction.getXMLMenu(targetFile, menuFilter, subscriberId, licenseeSiteId, feedback)
        Catch ex As Exception
            feedback.ReportEx(ex)
        End Try
        Return False

    End Function

    ''' <summary>
    ''' Routes the request by plain substring search on the raw XML, so the first matching keyword
    ''' in this order wins. For example, a request that contains both GETCHECKDETAILS and SPLITCHECK
    ''' is handled as GETCHECKDETAILS.
    ''' </summary>
    Public Overrides Function SubmitOrders(xmlRequest As String, ByVal feedback As IReport) As String
        Dim loggedIn As Boolean = False

        Try
            If xmlRequest.Contains("FORCELOGOUT") Then
                Return ForceLogout(xmlRequest, feedback)
            ElseIf xmlRequest.Contains("GETCHECKDETAILS") Then
                Return GetCheckDetails(xmlRequest, feedback)
            ElseIf xmlRequest.Contains("GETACTIVEEMPLOYEES") Then
                Return GetActiveEmployees(xmlRequest, feedback)
            ElseIf xmlRequest.Contains("GETOPENCHECKSONTABLE") Then
                Return GetOpenChecksOnTable(xmlRequest, feedback)
            ElseIf xmlRequest.Contains("GETCLOSEDCHECKS") Then
                Return GetClosedChecks(xmlRequest, feedback)
            ElseIf xmlRequest.Contains("GETTABLES") Then
                Return GetTables(xmlRequest, feedback)
            Else
                ' The flag is set before the call so the Finally block still logs the terminal out
                ' when SplitCheck or alohaAddCheckRequest throws; the read-only commands above
                ' never trigger that logout.
                loggedIn = True
                If xmlRequest.Contains("SPLITCHECK") Then
                    Return SplitCheck(xmlRequest, feedback)
                Else
                    Return alohaAddCheckRequest(xmlRequest, feedback)
                End If
            End If
        Catch ex As Exception
            feedback.ReportEx(ex)
            Return String.Empty
        Finally
            ' Runs after the return value has been computed, so the logout result is discarded and
            ' does not alter the response.
            If loggedIn Then
                Dim result As String = String.Empty
                ForceLogout(feedback, result)
            End If
        End Try
    End Function


    ''' <summary>
    ''' Any exception from the print path is reported and becomes an empty response.
    ''' </summary>
    Public Overrides Function SubmitPrintJobs(xmlRequest As String, feedback As IReport) As String
        Try
            Return alohaPrintRequest(xmlRequest, feedback)
        Catch ex As Exception
            feedback.ReportEx(ex)
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Thin wrapper; alohaTermOK does the settings update, login attempt and terminal reset.
    ''' </summary>
    Public Overrides Function IsTerminalReady(feedback As IReport) As Boolean
        Try
            feedback.ReportDebug(150, "IsTerminalReady", False)
            Return alohaTermOK(feedback)
        Catch ex As Exception
            feedback.ReportEx(ex)
            Return False
        End Try
    End Function

    Public Overrides Function GetSiteProperties(feedback As IReport) As String
        Try
            Dim sb As New Text.StringBuilder
            Dim sec1 As String
            Dim sec2 As String
            Dim sec3 As String
            Dim sec4 As String
            Dim sec5 As String
            Dim sec6 As String
            Dim unitName As String
            Dim unitNumber As String
            Dim addr1 As String
            Dim addr2 As String
            Dim phone As String

            ' Each of the six SEC values is always emitted as k1 to k6 in that order, even when
            ' the ini value is empty.
            sec1 = modIniFileFuncs.GetAlohaIniValue("SEC1", feedback)
            sec2 = modIniFileFuncs.GetAlohaIniValue("SEC2", feedback)
            sec3 = modIniFileFuncs.GetAlohaIniValue("SEC3", feedback)
            sec4 = modIniFileFuncs.GetAlohaIniValue("SEC4", feedback)
            sec5 = modIniFileFuncs.GetAlohaIniValue("SEC5", feedback)
            sec6 = modIniFileFuncs.GetAlohaIniValue("SEC6", feedback)

            unitName = modIniFileFuncs.GetAlohaIniValue("UNITNAME", feedback)
            unitNumber = modIniFileFuncs.GetAlohaIniValue("UNITNUMBER", feedback)
            addr1 = modIniFileFuncs.GetAlohaIniValue("ADDRESS1", feedback)
            addr2 = modIniFileFuncs.GetAlohaIniValue("ADDRESS2", feedback)
            phone = modIniFileFuncs.GetAlohaIniValue("PHONE", feedback)

            sb.AppendFormat("&k1={0}&k2={1}&k3={2}&k4={3}&k5={4}&k6={5}", sec1, sec2, sec3, sec4, sec5, sec6)
            ' The remaining fields are optional: each is appended only when non-empty and is
            ' URL-encoded, so an empty UNITNAME leaves no uname key at all.
            If Not String.IsNullOrEmpty(unitName) Then
                sb.AppendFormat("&uname={0}", HttpUtility.UrlEncode(unitName))
            End If
            If Not String.IsNullOrEmpty(unitNumber) Then
                sb.AppendFormat("&unum={0}", HttpUtility.UrlEncode(unitNumber))
            End If
            If Not String.IsNullOrEmpty(addr1) Then
                sb.AppendFormat("&addr1={0}", HttpUtility.UrlEncode(addr1))
            End If
            If Not String.IsNullOrEmpty(addr2) Then
                sb.AppendFormat("&addr2={0}", HttpUtility.UrlEncode(addr2))
            End If
            If Not String.IsNullOrEmpty(phone) Then
                sb.AppendFormat("&phone1={0}", HttpUtility.UrlEncode(phone))
            End If
            Return sb.ToString()
        Catch ex As Exception
            feedback.ReportEx(ex)
        End Try
        Return String.Empty
    End Function


#Region "Commands"

    ''' <summary>
    ''' Returns the result of LogOut. Any exception, whether from construction or from the logout
    ''' itself, is swallowed: failReason is set and the result is False. When LogOut simply returns
    ''' False, failReason keeps the caller's value.
    ''' </summary>
    Private Shared Function ForceLogout(feedback As IReport, ByRef failReason As String) As Boolean
        Dim aloha As AlohaInterface = Nothing

        Try
            aloha = New AlohaInterface(True)
            Return aloha.LogOut(feedback)
        Catch ex As Exception
            failReason = "No One Logged In"
        Finally
            If aloha IsNot Nothing Then
                aloha.Dispose()
            End If
        End Try
        Return False
    End Function


    ''' <summary>
    ''' Echoes the request back with the first FORCELOGOUT element's text replaced by the outcome.
    ''' If that element is missing, the InnerText assignment throws, and the caught exception yields
    ''' an empty string.
    ''' </summary>
    Private Shared Function ForceLogout(requestXml As String, feedback As IReport) As String
        Try
            feedback.ReportDebug(100, "ForceLogout", False)

            Dim xdoc As XmlDocument = New XmlDocument()
            Dim forceLogoutElement As XmlElement

            xdoc.LoadXml(requestXml)

            forceLogoutElement = xdoc.SelectSingleNode(String.Format("//{0}", "FORCELOGOUT"))

            Dim failReason As String = String.Empty

            If ForceLogout(feedback, failReason) Then
                forceLogoutElement.InnerText = "Terminal Logout Successful"
            Else
                ' This may be empty when LogOut returned False without throwing, because the
                ' caller starts failReason as String.Empty.
                forceLogoutElement.InnerText = failReason
            End If
            Return xdoc.OuterXml
        Catch ex As Exception
            feedback.ReportEx(ex)
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Expects a SPLITCHECK element whose INTCHECKID and LOGINEMPLOYEE attributes and direct ENTRY
    ''' children's ID attributes all convert to Integer; a missing attribute fails conversion and
    ''' ends in an empty response.
    ''' </summary>
    Private Shared Function SplitCheck(requestXml As String, feedback As IReport) As String
        Dim aloha As AlohaInterface = Nothing

        Try
            Dim xdoc As XmlDocument = New XmlDocument()
            Dim splitEl As XmlElement
            Dim entries As XmlNodeList

            xdoc.LoadXml(requestXml)

            splitEl = xdoc.SelectSingleNode(String.Format("//{0}", "SPLITCHECK"))

            Dim intCheckId As Integer = splitEl.GetAttribute("INTCHECKID")
            Dim intEmpId As Integer = splitEl.GetAttribute("LOGINEMPLOYEE")

            entries = splitEl.SelectNodes("ENTRY")

            Dim entryIds As New List(Of Integer)

            For Each entry As XmlElement In entries
                entryIds.Add(CInt(entry.GetAttribute("ID")))
            Next

            aloha = New AlohaInterface(True)

            ' SplitCheck returns the id of the newly created check, which holds the listed
            ' entries.
            Dim intNewCheckId As Integer = aloha.SplitCheck(intEmpId, intCheckId, entryIds, feedback)

            ' Builds a fresh response instead of echoing the request. For example, splitting check
            ' 5 into new check 7 gives POSRESPONSE/SPLITCHECK INTCHECKID=5 containing
            ' GETCHECKDETAILS 5 and then GETCHECKDETAILS 7, both filled through the same aloha
            ' instance.
            Dim xmlResponse As New XmlDocument()
            Dim posresponseEl As XmlElement = xmlResponse.CreateElement("POSRESPONSE")
            xmlResponse.AppendChild(posresponseEl)

            splitEl = xmlResponse.CreateElement("SPLITCHECK")
            splitEl.SetAttribute("INTCHECKID", intCheckId.ToString)
            posresponseEl.AppendChild(splitEl)

            Dim getCheckDetailsEl As XmlElement
            getCheckDetailsEl = xmlResponse.CreateElement("GETCHECKDETAILS")
            getCheckDetailsEl.SetAttribute("INTCHECKID", intCheckId.ToString)
            splitEl.AppendChild(getCheckDetailsEl)

            GetCheckDetails(aloha, getCheckDetailsEl, feedback)

            getCheckDetailsEl = xmlResponse.CreateElement("GETCHECKDETAILS")
            getCheckDetailsEl.SetAttribute("INTCHECKID", intNewCheckId.ToString)
            splitEl.AppendChild(getCheckDetailsEl)

            GetCheckDetails(aloha, getCheckDetailsEl, feedback)

            Return xmlResponse.OuterXml()
        Catch ex As Exception
            feedback.ReportEx(ex)
        Finally
            If (Not IsNothing(aloha)) Then
                aloha.Dispose()
            End If
        End Try

        Return String.Empty
    End Function


    ''' <summary>
    ''' TABLENUMBER goes through CInt, so a non-numeric or missing value throws and the method
    ''' returns an empty string.
    ''' </summary>
    Private Shared Function GetOpenChecksOnTable(requestXml As String, feedback As IReport) As String
        Dim aloha As AlohaInterface = Nothing

        Try
            Dim xdoc As XmlDocument = New XmlDocument()
            Dim openChecksEl As XmlElement

            xdoc.LoadXml(requestXml)

            openChecksEl = xdoc.SelectSingleNode(String.Format("//{0}", "GETOPENCHECKSONTABLE"))
            Dim tableNumber As String = openChecksEl.GetAttribute("TABLENUMBER")

            aloha = New AlohaInterface(False)

            ' Each open check id becomes an INTCHECKID child of the request element, so the reply
            ' is the original request with the ids appended.
            For Each checkId As Integer In aloha.GetOpenChecksOnTable(CInt(tableNumber), feedback)
                Dim el As XmlElement = xdoc.CreateElement("INTCHECKID")
                openChecksEl.AppendChild(el)
                el.InnerText = checkId.ToString
            Next

            Return xdoc.OuterXml()
        Catch ex As Exception
            feedback.ReportEx(ex)
        Finally
            If (aloha IsNot Nothing) Then
                aloha.Dispose()
            End If
        End Try
        Return String.Empty
    End Function


    ''' <summary>
    ''' Like the other list queries, this appends results into the request element and returns the
    ''' whole request document.
    ''' </summary>
    Private Shared Function GetTables(requestXml As String, feedback As IReport) As String
        Dim aloha As AlohaInterface = Nothing

        Try
            Dim xdoc As XmlDocument = New XmlDocument()
            Dim tablesEl As XmlElement

            xdoc.LoadXml(requestXml)

            tablesEl = xdoc.SelectSingleNode(String.Format("//{0}", "GETTABLES"))

            aloha = New AlohaInterface(False)

            ' One TABLE per open table is appended into the request element itself.
            For Each table As AlohaInterface.AlohaIntTable In aloha.GetTables(feedback)
                Dim el As XmlElement = xdoc.CreateElement("TABLE")
                tablesEl.AppendChild(el)
                el.SetAttribute("ID", table.ID.ToString)
                el.SetAttribute("TABLEDEF_ID", table.TabledefId.ToString)
                el.SetAttribute("NAME", table.Name)
                el.SetAttribute("NUM_GUESTS", table.Guests.ToString)
                ' Each table object is disposed once its four fields have been copied into
                ' attributes.
                table.Dispose()
            Next

            Return xdoc.OuterXml()
        Catch ex As Exception
            feedback.ReportEx(ex)
        Finally
            If (aloha IsNot Nothing) Then
                aloha.Dispose()
            End If
        End Try
        Return String.Empty
    End Function


    ''' <summary>
    ''' Lists closed check ids as INTCHECKID children of the GETCLOSEDCHECKS element.
    ''' </summary>
    Private Shared Function GetClosedChecks(requestXml As String, feedback As IReport) As String
        Dim aloha As AlohaInterface = Nothing

        Try
            Dim xdoc As XmlDocument = New XmlDocument()
            Dim closedChecksEl As XmlElement

            xdoc.LoadXml(requestXml)

            closedChecksEl = xdoc.SelectSingleNode(String.Format("//{0}", "GETCLOSEDCHECKS"))
            Dim tableNumber As String = closedChecksEl.GetAttribute("TABLENUMBER")

            aloha = New AlohaInterface(False)

            For Each checkId As Integer In aloha.GetClosedChecks(feedback)
                Dim el As XmlElement = xdoc.CreateElement("INTCHECKID")
                closedChecksEl.AppendChild(el)
                el.InnerText = checkId.ToString
            Next

            Return xdoc.OuterXml()
        Catch ex As Exception
            feedback.ReportEx(ex)
        Finally
            If (aloha IsNot Nothing) Then
                aloha.Dispose()
            End If
        End Try

        Return String.Empty
    End Function

    ''' <summary>
    ''' Every employee is read, but only those with Terminated set to False produce an EMPLOYEE
    ''' element; JOBCODES is copied from JobCodeIdList unchanged.
    ''' </summary>
    Private Shared Function GetActiveEmployees(requestXml As String, feedback As IReport) As String
        Dim aloha As AlohaInterface = Nothing

        Try
            Dim xdoc As XmlDocument = New XmlDocument()
            Dim getActiveEmployeesElements As XmlElement

            xdoc.LoadXml(requestXml)

            getActiveEmployeesElements = xdoc.SelectSingleNode(String.Format("//{0}", "GETACTIVEEMPLOYEES"))

            aloha = New AlohaInterface(False)

            For Each emp As AlohaInterface.AlohaEmployee In aloha.AllEmployees()
                If Not emp.Terminated Then
                    Dim el As XmlElement = xdoc.CreateElement("EMPLOYEE")
                    getActiveEmployeesElements.AppendChild(el)
                    el.SetAttribute("ID", emp.ID.ToString)
                    el.SetAttribute("FIRSTNAME", emp.FirstName)
                    el.SetAttribute("LASTNAME", emp.LastName)
                    el.SetAttribute("JOBCODES", emp.JobCodeIdList)
                End If
            Next

            Return xdoc.OuterXml()
        Catch ex As Exception
            feedback.ReportEx(ex)
        Finally
            If (aloha IsNot Nothing) Then
                aloha.Dispose()
            End If
        End Try
        Return String.Empty
    End Function

    ''' <summary>
    ''' Fills one GETCHECKDETAILS element using a caller-owned aloha instance, which this method
    ''' never disposes. It appends a CHECK subtree containing, in order, ENTRIES, then PAYMENTS,
    ''' PROMOS and COMPS. Each of the last three is present only when its collection is not Nothing.
    ''' </summary>
    Private Shared Sub GetCheckDetails(aloha As AlohaInterface, getCheckDetailsElement As XmlElement, feedback As IReport)
        Dim getCheckDetailsResponse As XmlDocument = getCheckDetailsElement.OwnerDocument
        Dim intCheckId As Integer = getCheckDetailsElement.GetAttribute("INTCHECKID")

        feedback.ReportErr("getCheckDetails = checkId" & intCheckId.ToString, False)

        Dim check As AlohaInterface.AlohaCheck = aloha.LoadAlohaCheck(intCheckId)
        Dim checkEl As XmlElement = check.ToXml(getCheckDetailsResponse)

        getCheckDetailsElement.AppendChild(checkEl)

        Dim entriesEl As XmlElement = getCheckDetailsResponse.CreateElement("ENTRIES")
        checkEl.AppendChild(entriesEl)
        Dim lastNonModEntry As AlohaInterface.AlohaEntry = Nothing

        For Each entry As AlohaInterface.AlohaEntry In check.Entries
            Dim el As XmlElement = entry.ToXml(getCheckDetailsResponse)
            ' Only item and combo-root entries are emitted; entries of any other type are skipped
            ' entirely and never become a parent.
            If entry.AlohaEntryType = AlohaInterface.AlohaEntry.popEntryType.popEntTypeItem Or
               entry.AlohaEntryType = AlohaInterface.AlohaEntry.popEntryType.popEntTypeComboRoot Then
                ' lastNonModEntry is updated after every emitted entry, nested ones included. For
                ' example, with ID 1 at level 0, ID 2 at level 1 and ID 3 at level 2, entry 2 gets
                ' PARENTENTRY=1 and entry 3 gets PARENTENTRY=2.
                If entry.Level > 0 Then
                    ' The last non modifier entry becomes the parent.

                    el.SetAttribute("PARENTENTRY", lastNonModEntry.ID.ToString())
                End If
                entriesEl.AppendChild(el)
                lastNonModEntry = entry
            End If
        Next

        Dim paymentsEl As XmlElement
        Dim paymentObj As AlohaInterface.AlohaPayments = check.Payments()
        ' A non-null but empty collection still produces an empty PAYMENTS element, and the same
        ' holds for PROMOS and COMPS below.
        If paymentObj IsNot Nothing Then
            paymentsEl = getCheckDetailsResponse.CreateElement("PAYMENTS")
            checkEl.AppendChild(paymentsEl)

            For Each p As AlohaInterface.AlohaPayment In paymentObj
                paymentsEl.AppendChild(p.ToXml(getCheckDetailsResponse))
            Next
        End If

        Dim promosEl As XmlElement
        Dim promoObj As AlohaInterface.AlohaPromos = check.Promos()
        If promoObj IsNot Nothing Then
            promosEl = getCheckDetailsResponse.CreateElement("PROMOS")
            checkEl.AppendChild(promosEl)

            For Each p As AlohaInterface.AlohaPromo In promoObj
                promosEl.AppendChild(p.ToXml(getCheckDetailsResponse))
            Next
        End If

        Dim compsEl As XmlElement
        Dim compObj As AlohaInterface.AlohaComps = check.Comps()
        If compObj IsNot Nothing Then
            compsEl = getCheckDetailsResponse.CreateElement("COMPS")
            checkEl.AppendChild(compsEl)

            For Each p As AlohaInterface.AlohaComp In compObj
                compsEl.AppendChild(p.ToXml(getCheckDetailsResponse))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Opens a separate AlohaInterface for each element. Its Catch means a failure on one check is
    ''' only reported, leaving that element without a CHECK child while the caller continues with
    ''' the rest.
    ''' </summary>
    Private Shared Sub GetCheckDetails(getCheckDetailsElement As XmlElement, feedback As IReport)
        Dim aloha As AlohaInterface = Nothing

        Try
            aloha = New AlohaInterface(True)
            GetCheckDetails(aloha, getCheckDetailsElement, feedback)
        Catch ex As Exception
            feedback.ReportEx(ex)
        Finally
            If (aloha IsNot Nothing) Then
                aloha.Dispose()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Fills every GETCHECKDETAILS element in the request in place. The special case is a single
    ''' element with INTCHECKID=0: the request root is then replaced by POSRESPONSE, with one
    ''' GETCHECKDETAILS per open check.
    ''' </summary>
    Private Shared Function GetCheckDetails(requestXml As String, feedback As IReport) As String
        Dim aloha As AlohaInterface = Nothing

        Try
            Dim xdoc As XmlDocument = New XmlDocument()
            Dim posresponseEl As XmlElement = Nothing

            xdoc.LoadXml(requestXml)
            Dim noCheckSpecified As Boolean = False

            Dim getCheckDetailsElements As XmlNodeList = xdoc.GetElementsByTagName(
                "GETCHECKDETAILS")

            ' The get-all case is checked only when exactly one element exists; with several
            ' elements, each one is processed with whatever id it carries.
            If getCheckDetailsElements.Count = 1 Then
                Dim requestEl As XmlElement = getCheckDetailsElements.Item(0)
                Dim checkId As Integer = requestEl.GetAttribute("INTCHECKID")

                If checkId = 0 Then
                    noCheckSpecified = True
                    ' The original request root is dropped here, so in the get-all case the reply
                    ' contains only the generated POSRESPONSE.
                    xdoc.RemoveChild(xdoc.DocumentElement)
                    posresponseEl = xdoc.CreateElement("POSRESPONSE")
                    xdoc.AppendChild(posresponseEl)
                End If

            End If
            If noCheckSpecified Then
                feedback.ReportDebug(150, "GetCheckDetails - GET ALL", False)
                aloha = New AlohaInterface(True)
                ' This instance only lists the open check ids; each detail lookup below opens its
                ' own instance through the two-argument overload.
                For Each id As Integer In aloha.GetQSOpenChecks(feedback)
                    Dim el As XmlElement = xdoc.CreateElement("GETCHECKDETAILS")
                    el.SetAttribute("INTCHECKID", id.ToString)
                    posresponseEl.AppendChild(el)
                Next

                ' The list is re-queried because the original element was removed along with the
                ' old root.
                getCheckDetailsElements = xdoc.GetElementsByTagName("GETCHECKDETAILS")
            End If

            For Each el As XmlElement In getCheckDetailsElements
                GetCheckDetails(el, feedback)
            Next
            Return xdoc.OuterXml()
        Catch ex As Exception
            feedback.ReportEx(ex)
        Finally
            If (aloha IsNot Nothing) Then
                aloha.Dispose()
            End If
        End Try
        Return String.Empty
    End Function

#End Region

    ''' <summary>
    ''' Adds the check described by the request to the terminal and returns gloPOSResponse. If the
    ''' interface fails to initialise, gloPOSResponse is returned as it stands, without loading the
    ''' request.
    ''' </summary>
    Private Function alohaAddCheckRequest(ByVal XMLRequest As String, ByVal feedback As IReport) As String
        feedback.ReportDebug(150, "XMLCmdInterface.alohaAddCheckRequest - START", False)
        Dim loXMLRequest As New XmlDocument
        Dim loCheck As clsAlohaCheck

        If Me.UnitTestingActive Then
            ' The test path fixes the login on gloInterfaceCredentials and swaps gloAlohaCmd for
            ' the mock, so later code runs unchanged against it.
            prepareForRequest()
            Dim loLogin As New clsAlohaLogin
            loLogin.COMEmployeeID = 100
            loLogin.COMEmployeeJobCode = 10
            loLogin.COMEmployeeLoginPassword = "1234"

            gloInterfaceCredentials.AlohaLogin = loLogin
            gloAlohaCmd = Me.MockIberFuncs
        Else
            pgmInit(feedback)
            If Not initIberFuncsInterface(feedback) Then
                Return gloPOSResponse.OuterXml
            End If
        End If

        Err.Clear()

        Try
            loXMLRequest.LoadXml(XMLRequest)
        Catch ex As Exception
            ' An unparsable request is recorded as an ERROR element in gloPOSResponse, if it has
            ' an ERRORS element, and returned without any check being added.
            ReportException(gloPOSResponse, ex, "Aloha Order Bridge: Failed Loading XML", feedback)
            Return gloPOSResponse.OuterXml
        End Try

        Try
            loCheck = New clsAlohaCheck(feedback)

            loCheck.AddCheckToQS(loXMLRequest.DocumentElement, 0, 0, False)
            ' The three error counters choose the log level. All zero gives a success debug entry
            ' at level 40. Only tender errors give a level-10 debug summary. Any system or item
            ' error gives an error report. In every case processing continues.
            If loCheck.GenErrors = 0 And loCheck.ItemErrors = 0 And loCheck.TenderErrors = 0 Then
                feedback.ReportDebug(40, _
                                                       "External Order ID " & loCheck.currOrderID & " which is Aloha Check ID " & loCheck.currCheckIDString & " processed with no errors.", _
                                                       False)
            ElseIf loCheck.GenErrors = 0 And loCheck.ItemErrors = 0 And loCheck.TenderErrors > 0 Then
                feedback.ReportDebug(10,
                                     "External Order ID " & loCheck.currOrderID &
                                         " Aloha Check ID '" & loCheck.currCheckIDString &
                                         "' error summary: Sys Errors:" & loCheck.GenErrors.ToString &
                                         "; Item Errors:" & loCheck.ItemErrors.ToString &
                                         "; Tender Errors:" & loCheck.TenderErrors.ToString, False)

            Else
                feedback.ReportErr("External Order ID " & loCheck.currOrderID &
                                         " Aloha Check ID '" & loCheck.currCheckIDString &
                                         "' error summary: Sys Errors:" & loCheck.GenErrors.ToString &
                                         "; Item Errors:" & loCheck.ItemErrors.ToString &
                                         "; Tender Errors:" & loCheck.TenderErrors.ToString, False)
            End If

            ' The shared interface is reset before the check details are read, because
            ' GetCheckDetails opens and disposes its own AlohaInterface.
            resetIberFuncsInterface()
            feedback.ReportDebug(100, String.Format("XMLCmdInterface.alohaAddCheckRequest={0}", _
                                               gloPOSResponse.OuterXml), False)
            feedback.ReportDebug(150, "XMLCmdInterface.alohaAddCheckRequest - END", False)
            ' Writes the new check's details into the element the check exposes; the response
            ' returned is still gloPOSResponse.
            GetCheckDetails(loCheck.GetCheckDetailsElement, feedback)
        Catch ex As Exception
            ReportException(gloPOSResponse, ex, "Caught Unexpected Exception", feedback)
        End Try
        Return gloPOSResponse.OuterXml
    End Function

    ''' <summary>
    ''' Any runtime error during loading or processing of the print XML jumps to LoadXMLError, which
    ''' logs Err.Description and still resets the shared interface.
    ''' </summary>
    Private Function alohaPrintRequest(ByVal XMLRequest As String, ByVal feedback As IReport) As String
        Dim initialized As Boolean

        pgmInit(feedback)

        Dim xmlRequestDoc As New XmlDocument

        initialized = initIberFuncsInterface(feedback)

        If Not initialized Then
            Return gloPOSResponse.OuterXml
        End If

        On Error GoTo LoadXMLError

        xmlRequestDoc.LoadXml(XMLRequest)
        initialized = processPrintRequests(xmlRequestDoc.DocumentElement)

        ' The interface is reset on the success path too, before the shared response is returned.
        resetIberFuncsInterface()

        Return gloPOSResponse.OuterXml
LoadXMLError:
        feedback.ReportErr("Aloha POS Order Bridge: Unable to Load XML:" & Err.Description, False)
        resetIberFuncsInterface()
    End Function

    'This hack is necessary in order to avoid Iberlib5 modules trying to load 4.3 dll's.
    <System.Runtime.CompilerServices.MethodImplAttribute(System.Runtime.CompilerServices.MethodImplOptions.NoInlining Or System.Runtime.CompilerServices.MethodImplOptions.NoOptimization)>
    Private Function alohaTermOK(ByVal feedback As IReport) As Boolean
        ' Returns True only when the settings are valid, initIberFuncsInterface succeeds and
        ' ResetTerminal raises no error.
        Dim loggedIn As Boolean

        Dim settings As AppSettings = AppSettings.AuthorizedInternalOpen()

        If settings.IsValid Then
            settings.SetValue("POSORDERBRIDGE",
                              "PGMPATH",
                              String.Format("{0}\{1}.exe",
                                               My.Application.Info.DirectoryPath,
                                               My.Application.Info.AssemblyName))
            settings.SetValue("POSORDERBRIDGE", "VERSION", String.Format("{0}.{1}.{2}",
                                                                         My.Application.Info.Version.Major,
                                                                         My.Application.Info.Version.Minor,
                                                                         My.Application.Info.Version.Revision))
            settings.Save()
            pgmInit(feedback)
            loggedIn = initIberFuncsInterface(feedback)

            If loggedIn Then
                ' The error handler is armed only on this branch, so a ResetTerminal failure goes
                ' to loginError, which reports it and returns False.
                On Error GoTo loginError
                gloAlohaCmd.ResetTerminal(gloInterfaceCredentials.COMTermID)
            Else
                ' On a failed login with gloReadDebout set, the tail of this terminal's DEBOUT
                ' file is read and forwarded through ReportOptional.
                If gloReadDebout Then
                    Dim debout As String = String.Empty
                    Dim log As New ArrayList(50)
                    Dim dinfo As IO.DirectoryInfo
                    Dim i As Integer
                    Dim finfo As IO.FileInfo

                    dinfo = New IO.DirectoryInfo(Environ("IBERDIR") & "\TMP")

                    i = gloInterfaceCredentials.COMTermID
                    Dim haveDebout As Boolean = False

                    ' Files are matched by DEBOUT in the name and a numeric extension equal to the
                    ' terminal id, skipping .txt and .svr. For example, DEBOUT.12 is chosen for
                    ' terminal 12, and the first match ends the search.
                    For Each finfo In dinfo.GetFiles("*.*")
                        If finfo.Name.Contains("DEBOUT") And Not haveDebout Then
                            If finfo.Extension <> ".txt" And finfo.Extension <> ".svr" Then
                                Dim ioTerm As Integer
                                ioTerm = CInt(finfo.Extension.Substring(1))
                                If ioTerm = i Then
                                    haveDebout = True
                                    debout = finfo.FullName
                                End If
                            End If
                            If haveDebout Then
                                Exit For
                            End If
                        End If
                    Next

                    Dim reader As StreamReader
                    Dim line As String
                    reader = File.OpenText(debout)
                    line = reader.ReadLine()

                    Do While line IsNot Nothing
                        ' Inserting at the front and trimming past 50 keeps the last 50 lines of
                        ' the file, newest first.
                        log.Insert(0, line)
                        If log.Count > 50 Then
                            log.RemoveAt(log.Count - 1)
                        End If
                        line = reader.ReadLine()
                    Loop
                    reader.Close()

                    Dim result As String = String.Empty
                    Dim s As String = String.Empty
                    Dim x As Integer
                    ' Lines are joined newest first, each prefixed with a bar, and the loop stops
                    ' at the first empty line. For example, a file ending in a, b, c yields
                    ' |c|b|a.
                    For x = 0 To log.Count - 1
                        s = log(x)
                        If s = String.Empty Then
                            Exit For
                        Else
                            result = result & "|" & s
                        End If
                    Next
                    feedback.ReportOptional(result, True)
                End If
            End If
            ' The shared interface is reset whether or not the login succeeded, but only when the
            ' settings were valid.
            resetIberFuncsInterface()
        Else
            loggedIn = False
        End If

        Return loggedIn
loginError:
        Dim strHex As String
        Dim strError As String

        ' Err.Number is logged in hexadecimal next to the description.
        strHex = Hex(Err.Number)

        strError = Err.Description
        feedback.ReportErr("Aloha POS Order Bridge: ResetTerminal failed:" & strError & "#" & strHex, False)
        resetIberFuncsInterface()
        Return False
    End Function

    ''' <summary>
    ''' Always reports the exception. It also appends an ERROR element to the first ERRORS element
    ''' in xdoc when one exists. The TEXT attribute combines a MM/dd HH:mm:ss timestamp, the message
    ''' and the exception text.
    ''' </summary>
    Private Shared Sub ReportException(xdoc As XmlDocument, ex As Exception, errorMessage As String, reporter As IReport)
        reporter.ReportEx(ex)

        Dim errors As XmlElement = xdoc.SelectSingleNode(String.Format("//{0}", "ERRORS"))

        If (errors IsNot Nothing) Then
            Dim errorElement As XmlElement
            Dim currentCountString As String
            Dim currentCount As Integer

            errorElement = xdoc.CreateElement("ERROR")
            Dim ErrorDateTime = Date.Now.ToString("MM/dd HH:mm:ss")
            errorElement.SetAttribute("TEXT", String.Format("{0} {1} (ex:{2})", ErrorDateTime, errorMessage, ex.Message))
            errorElement.SetAttribute("ERRORDATETIME", ErrorDateTime)
            errors.AppendChild(errorElement)

            currentCountString = errors.GetAttribute("COUNT")
            ' COUNT is bumped only when it already holds a number, so COUNT=2 becomes 3, while a
            ' missing or non-numeric COUNT is left unchanged.
            If IsNumeric(currentCountString) Then
                currentCount = Helpers.CIntSafe(currentCountString, reporter, "AlohaPOSBridgeProvider.ReportException")
                errors.SetAttribute("COUNT", String.Format("{0}", currentCount + 1))
            End If
        End If
    End Sub


End Class
