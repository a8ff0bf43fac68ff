' Wraps the Aloha IberLib53 COM objects in one .NET class. Lazily created depot, funcs and printer
' objects back every call. Depot enumerations are wrapped in nested IDisposable classes, and each
' collection is also its own IEnumerator, so callers walk employees, then open tables, then
' checks, then entries with For Each. Most lookups find a check's table or owner by scanning every
' employee's open tables. SplitCheck works through IberFuncs: it logs the terminal in, selects
' entries and moves them to a new check. Aloha times count seconds from a base moment that shifts
' one hour with daylight saving, and raw COM error numbers map to readable texts.
Imports System.Reflection
Imports System.Text


''' <summary>
''' This class represents the Aloha COM API 
''' with higher level and well documented methods.
''' </summary>
Partial Public Class AlohaInterface : Implements IDisposable

    ''' <summary>
    ''' Created the first time the IberFuncs property is read, or at once when the constructor is
    ''' passed True. Dispose drops the reference, so the next read creates a fresh object.
    ''' </summary>
    Private _alohaIberFuncs As IberLib53.IberFuncsClass = Nothing
    ''' <summary>
    ''' The depot behind every GetEnum and FindObjectFromId call in the outer class, created on
    ''' first use by the IberDepot property. The nested AlohaCheck keeps a separate depot of its own
    ''' for its table scans.
    ''' </summary>
    Private _alohaIberDepot As IberLib53.IberDepotClass = Nothing

    ''' <summary>
    ''' Created on first read of the IberPrinter property and dropped in Dispose like the other COM
    ''' references.
    ''' </summary>
    Private _alohaIberPrinter As IberLib53.IberPrinter = Nothing

    ''' <summary>
    ''' -1 means the local state has not been read yet. LocalTerminalID replaces it with TERMINAL_ID
    ''' once a load succeeds and keeps that value from then on.
    ''' </summary>
    Private _localTerminalID As Integer = -1
    ''' <summary>
    ''' Shared by every AlohaInterface instance. It maps an order queue ID to that queue's DEFOMODE
    ''' value and is filled only by GetOrderModeID. Only successful lookups are stored, so a queue
    ''' ID that is not found is rescanned on every call.
    ''' </summary>
    Private Shared _orderQueueOrderMode As Hashtable = Nothing

    ''' <summary>
    ''' Named mutex handed out by IberLock. Dispose closes the handle, and the next IberLock read
    ''' opens a new handle under the same name.
    ''' </summary>
    Private _iberLock As Threading.Mutex
    Private _iberPrinterLock As Threading.Mutex = Nothing

    ' Daylight saving time ranges, indexed by (year - 2006)
    Private Shared DST_START() As DateTime = {#4/2/2006#, #3/11/2007#, #3/9/2008#, #3/8/2009#, #3/14/2010#, #3/13/2011#, #3/11/2012#, #3/10/2013#, #3/9/2014#, #3/8/2015#, #3/13/2016#, #3/12/2017#, #3/11/2018#}
    ''' <summary>
    ''' DST_END(i) belongs to the same year as DST_START(i). ALOHA_START_DATE reads both at index
    ''' (current year - 2006), e.g. 2012 gives index 6; later years follow the same rule.
    ''' </summary>
    Private Shared DST_END() As DateTime = {#10/29/2006#, #11/4/2007#, #11/2/2008#, #11/1/2009#, #11/7/2010#, #11/6/2011#, #11/4/2012#, #11/3/2013#, #11/2/2014#, #11/1/2015#, #11/6/2016#, #11/5/2017#, #11/4/2018#}


    ''' <summary>
    ''' The lazy properties create their COM object on the first read and return that same object
    ''' until Dispose clears the field behind it.
    ''' </summary>
    Private ReadOnly Property IberFuncs() As IberLib53.IberFuncs
        Get
            If IsNothing(_alohaIberFuncs) Then _alohaIberFuncs = New IberLib53.IberFuncsClass
            Return _alohaIberFuncs
        End Get
    End Property

    Private ReadOnly Property IberDepot() As IberLib53.IberDepot
        Get
            If IsNothing(_alohaIberDepot) Then _alohaIberDepot = New IberLib53.IberDepotClass
            Return _alohaIberDepot
        End Get
    End Property

    Private ReadOnly Property IberPrinter() As IberLib53.IberPrinter
        Get
            If IsNothing(_alohaIberPrinter) Then _alohaIberPrinter = New IberLib53.IberPrinterClass
            Return _alohaIberPrinter
        End Get
    End Property

    ''' <summary>
    ''' The mutex is named after the executing assembly's full name, so every process that loads
    ''' this same assembly opens one system-wide mutex instead of a private one. It is created
    ''' unowned, and callers wait on it and release it themselves around their IberLib53 work.
    ''' </summary>
    Public ReadOnly Property IberLock() As Threading.Mutex
        Get
            If IsNothing(_iberLock) Then _iberLock = New Threading.Mutex(False, Reflection.Assembly.GetExecutingAssembly.FullName)
            Return _iberLock
        End Get
    End Property

    ''' <summary>
    ''' Reads TERMINAL_ID from the local state on first use. If the local state cannot be loaded,
    ''' the field stays -1: callers see -1 and the next read tries again.
    ''' </summary>
    Public ReadOnly Property LocalTerminalID() As Integer
        Get
            Dim localState As AlohaLocalState

            If _localTerminalID = -1 Then
                localState = LoadLocalState()
                If Not IsNothing(localState) Then _localTerminalID = localState.TerminalID
            End If

            Return _localTerminalID
        End Get
    End Property

    ''' <summary>
    ''' Looks up this workstation's terminal record and returns its QUEUE value. Any failure gives 0
    ''' and is swallowed, including a missing terminal, where the Nothing reference throws on
    ''' OrderQueueID. The Finally block disposes the wrapper whenever one was loaded.
    ''' </summary>
    Public ReadOnly Property LocalTerminalOrderQueueID() As Integer
        Get
            Dim terminal As AlohaTerminal
            Dim queueId As Integer = 0
            terminal = Nothing

            Try
                terminal = LoadAlohaTerminal(LocalTerminalID)
                queueId = terminal.OrderQueueID
            Catch ex As Exception
            Finally
                If Not IsNothing(terminal) Then
                    terminal.Dispose()
                    terminal = Nothing
                End If
            End Try

            Return queueId
        End Get
    End Property

    ''' <summary>
    ''' Returns the DEFOMODE of the queue whose ID equals orderingQueueID. The queue file is read
    ''' only on a cache miss, and the result is shared through the class-wide table.
    ''' </summary>
    Private Function GetOrderModeID(ByVal orderingQueueID As Integer, ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As Integer
        feedback.ReportDebug(50, String.Format("GetOrderModeID(QID={0})", orderingQueueID), False)

        Dim queues As IberLib53.IberEnum
        Dim queueObj As IberLib53.IIberObject
        Dim orderMode As Integer, queueId As Integer

        ' The cache is shared, so whichever instance calls first creates it.
        If IsNothing(_orderQueueOrderMode) Then
            feedback.ReportDebug(50, "HashTable Is Nothing", False)
            _orderQueueOrderMode = New Hashtable
        End If

        If _orderQueueOrderMode.ContainsKey(orderingQueueID) Then
            feedback.ReportDebug(50, "CacheHit!", False)
            Return CInt(_orderQueueOrderMode(orderingQueueID))
        Else
            ' On a miss, the queue file is walked row by row from its first record.
            queues = IberDepot.GetEnum(AlohaType.FILE_QUE)

            If Not IsNothing(queues) Then
                Try
                    queueObj = queues.First

                    ' The loop ends only on a matching ID or on an exception from First, Next or a
                    ' field read, which the empty Catch swallows; in that case 0 is returned and
                    ' nothing is cached. E.g. for queue 3 with DEFOMODE 2, the first call scans
                    ' and stores 3 -> 2, and later calls from any instance return 2 from the
                    ' table.
                    While True
                        queueId = queueObj.GetLongVal("ID")

                        If queueId = orderingQueueID Then
                            orderMode = queueObj.GetLongVal("DEFOMODE")
                            feedback.ReportDebug(50, String.Format("OrderQueue Found; OrderMode={0}", orderMode), False)
                            _orderQueueOrderMode.Add(orderingQueueID, orderMode)
                            feedback.ReportDebug(50, String.Format("NumberOfCachedItems={0}", _orderQueueOrderMode.Count), False)
                            Return orderMode
                        End If

                        queueObj = queues.Next
                    End While
                Catch ex As Exception
                End Try
            End If

            Return 0
        End If
    End Function

    ''' <summary>
    ''' With True, the funcs object is created here. Otherwise the IberFuncs property creates it on
    ''' first use, and the depot and printer objects are always lazy.
    ''' </summary>
    Public Sub New(Optional ByVal initializeIberFuncs As Boolean = False)
        If initializeIberFuncs Then _alohaIberFuncs = New IberLib53.IberFuncsClass
    End Sub

    ''' <summary>
    ''' Closes the two mutex handles and drops the COM references. The instance stays usable
    ''' afterwards, because the lazy properties create new objects on their next read.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not IsNothing(_iberLock) Then
            _iberLock.Close()
            _iberLock = Nothing
        End If

        If Not IsNothing(_alohaIberDepot) Then _alohaIberDepot = Nothing
        If Not IsNothing(_alohaIberFuncs) Then _alohaIberFuncs = Nothing
        If Not IsNothing(_alohaIberPrinter) Then _alohaIberPrinter = Nothing

        If Not IsNothing(_iberPrinterLock) Then
            _iberPrinterLock.Close()
            _iberPrinterLock = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Terminal number passed to every IberFuncs call: the configured COM terminal ID, or 99 when
    ''' that setting is 0.
    ''' </summary>
    Private Shared ReadOnly Property TerminalId() As Integer
        Get
            If Globals.gloInterfaceCredentials.COMTermID <> 0 Then
                Return Globals.gloInterfaceCredentials.COMTermID
            Else
                Return 99
            End If
        End Get
    End Property

#Region "           Aloha Session"


    ''' <summary>
    ''' Logs the COM terminal out. It returns True whenever IberFuncs.LogOut returns; an exception
    ''' from that call reaches the caller instead.
    ''' </summary>
    Public Function LogOut(ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As Boolean
        Dim termId As Integer = TerminalId
        feedback.ReportDebug(110, String.Format("AlohaInterface.LogOut(termId={0})", termId), False)
        IberFuncs.LogOut(termId)
        Return (True)
    End Function


#End Region

#Region "           ORDER OPERATIONS HERE"

    ''' <summary>
    ''' This API will create a new Aloha Check entity 
    ''' and move the identified level-0 entries and their dependent child entries
    ''' to the new check.  
    ''' </summary>
    ''' <param name="employeeNum">The Aloha Employee number who is the server for this command</param>
    ''' <param name="internalCheckId">The Aloha internal InternalID of the check from which entries will be moved.</param>
    ''' <param name="levelZeroEntriesToMove">
    ''' A list of the InternalIDs of the level-0 entries on the source check to be moved to the new check.
    ''' The API will move any dependent child entries of each Level 0 entry.
    ''' </param>
    ''' <param name="feedback"></param>
    ''' <returns>The internal ID of the newly created Aloha check.</returns>
    Public Function SplitCheck(ByVal employeeNum As Integer, ByVal internalCheckId As Integer, ByVal levelZeroEntriesToMove As List(Of Integer), ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As Integer
        ' Remains 0 unless AddCheck returns. The outer Catch also resets it to 0 after any later
        ' failure, so callers see a single value for every failure.
        Dim newCheckId As Integer

        Try

            Dim termId As Integer = TerminalId
            feedback.ReportDebug(110, String.Format("gloInterfaceCredentials.COMTermId: {0}", Globals.gloInterfaceCredentials.COMTermID), False)


            ' The comma list is built only for the debug line. E.g. entries 11, 14 and 20 are
            ' logged as [11,14,20].
            Dim levelZeroEntriesToMoveString As StringBuilder = New StringBuilder
            For Each l0e As Integer In levelZeroEntriesToMove
                If levelZeroEntriesToMoveString.Length > 0 Then levelZeroEntriesToMoveString.Append(","c)
                levelZeroEntriesToMoveString.Append(l0e)
            Next

            feedback.ReportDebug(110, String.Format("AlohaInterface.SplitCheck(termId={0},checkId={1},levelZeroEntries=[{2}])", termId, internalCheckId, levelZeroEntriesToMoveString), False)

            ' A login failure is only reported, and the split goes on to the selection steps.
            Try
                IberFuncs.LogIn(termId, employeeNum, String.Empty, String.Empty)
            Catch ex As Exception
                feedback.ReportEx(ex)
            End Try


            ' With an empty list, the (0) index throws here and is reported like any other
            ' selection failure. The steps below then run with no entries selected.
            Try
                IberFuncs.SelectEntry(termId, internalCheckId, levelZeroEntriesToMove(0))
            Catch ex2 As Exception
                feedback.ReportEx(ex2)
            End Try

            ' Clears every selection on the terminal, including the one just made, so only the
            ' entries chosen in the loop below are moved.
            IberFuncs.DeselectAllEntries(termId)

            ' Selects each level-0 entry together with its child entries on the source check, one
            ' call per listed ID.
            For Each l0e As Integer In levelZeroEntriesToMove
                IberFuncs.SelectEntryAndChildren(termId, internalCheckId, l0e)
            Next

            ' Remember the table ID before the entries are moved
            Dim workingCheck As AlohaCheck = LoadAlohaCheck(internalCheckId)

            ' LoadAlohaCheck returns Nothing for an unknown check ID. ToString then throws, and
            ' the outer Catch returns 0 before any new check exists.
            feedback.ReportDebug(110, workingCheck.ToString, False)

            ' GetTableId scans every employee's open tables for this check. It yields that table's
            ' internal ID, as AddCheck takes it, or 0 when no open table lists the check.
            Dim tableId As Integer = GetTableId(internalCheckId, feedback)
            workingCheck.Dispose()

            ' Creates the empty target check on the same internal table as the source. A tableId
            ' of 0 from GetTableId is passed on unchanged.
            newCheckId = IberFuncs.AddCheck(termId, tableId)

            ' Moves whatever is selected on this terminal from the source check to the new check.
            ' An exception from this call leaves the new check in place and returns 0.
            IberFuncs.MoveSelectedEntries(termId, 0, internalCheckId, newCheckId)

        Catch ex As Exception
            ' Every failure ends here and is reported as an error, and 0 is returned: no check was
            ' created, or the move into the new one failed (that check stays on the POS, empty).
            feedback.ReportErr(String.Format("Outer Split Check Handler. Ex: {0}", ex.ToString), False)
            newCheckId = 0
        End Try

        Return newCheckId
    End Function

    ''' <summary>
    ''' Collects the IDs of every employee's closed checks in employee order, with no
    ''' de-duplication. A failure part-way through is reported, and the IDs gathered so far are
    ''' returned.
    ''' </summary>
    Public Function GetClosedChecks(ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As List(Of Integer)

        Dim closedChecks As List(Of Integer) = New List(Of Integer)

        Try
            Dim alohaEmps As AlohaEmployees = New AlohaEmployees(IberDepot.GetEnum(AlohaType.INTERNAL_EMPLOYEES))
            If Not IsNothing(alohaEmps) Then
                For Each alohaEmp As AlohaEmployee In alohaEmps
                    ' ClosedChecks returns an empty collection instead of throwing when its
                    ' enumeration cannot be read, so an employee without closed checks does not
                    ' stop the scan.
                    Dim closeChecks As AlohaChecks = alohaEmp.ClosedChecks
                    For Each closeCheck As AlohaCheck In closeChecks
                        feedback.ReportDebug(25, String.Format("AlohaInterface.GetOpenCheckOnTable; Considering ticket {0}",
                                              closeCheck.ID), False)
                        closedChecks.Add(closeCheck.ID)
                    Next
                    closeChecks.Dispose()
                Next
                alohaEmps.Dispose()
            End If
        Catch ex As Exception
            feedback.ReportEx(ex)
        End Try

        Return closedChecks

    End Function


    ''' <summary>
    ''' Returns the IDs of open checks on every open table whose TABLEDEF_ID equals externalTableId,
    ''' scanning all employees; 0 matches every table. E.g. externalTableId 12 collects the checks
    ''' of each open table defined as 12, whichever employee holds it. Errors are reported, and the
    ''' partial list is returned.
    ''' </summary>
    Public Function GetOpenChecksOnTable(ByVal externalTableId As Integer, ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As List(Of Integer)

        feedback.ReportDebug(25, String.Format("AlohaInterface.GetOpenCheckOnTable(tableNumber={0})",
            externalTableId), False)

        ' The working list of open checks on the requested table
        Dim openChecks As New List(Of Integer)

        Try
            Dim alohaEmps As AlohaEmployees = New AlohaInterface.AlohaEmployees(IberDepot.GetEnum(AlohaType.INTERNAL_EMPLOYEES))
            If Not IsNothing(alohaEmps) Then
                ' For every employee enumerated in the systemwide list
                For Each alohaEmp As AlohaInterface.AlohaEmployee In alohaEmps

                    ' Enumerate the open tables for the employee
                    Dim openTables As AlohaInterface.AlohaIntTables = alohaEmp.OpenTables
                    ' For each of the employee's open tables
                    For Each openTable As AlohaInterface.AlohaIntTable In openTables
                        ' TabledefId is the table's definition number, not the internal table ID
                        ' that GetTableId returns and AddCheck takes.
                        Dim tableid As Integer = openTable.TabledefId
                        feedback.ReportDebug(25, String.Format("AlohaInterface.GetOpenCheckOnTable; Considering Table {0}",
                            tableid), False)

                        ' 0 denotes that we want all the checks from all tables (used by the QS case)
                        If tableid = externalTableId Or externalTableId = 0 Then
                            ' Enumerate open checks on the table
                            Dim tableChecks As AlohaInterface.AlohaChecks = openTable.OpenChecks
                            ' Add the checks on the table to the master list of open checks
                            For Each tableCheck As AlohaInterface.AlohaCheck In tableChecks
                                ' Each check wrapper is disposed as soon as its ID is taken; only
                                ' the IDs leave this method.
                                openChecks.Add(tableCheck.ID)
                                tableCheck.Dispose()
                            Next
                            tableChecks.Dispose()
                        End If

                        openTable.Dispose()
                    Next
                    openTables.Dispose()
                Next
                alohaEmps.Dispose()
            End If
        Catch ex As Exception
            feedback.ReportEx(ex)
        End Try

        Return openChecks
    End Function


    ''' <summary>
    ''' Every table that some employee holds open. A failure returns the tables found so far; the
    ''' caller disposes each one.
    ''' </summary>
    Public Function GetTables(ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As List(Of AlohaIntTable)

        feedback.ReportDebug(25, "AlohaInterface.GetTables()", False)

        Dim tables As New List(Of AlohaIntTable)

        Try
            Dim alohaEmps As AlohaEmployees = New AlohaInterface.AlohaEmployees(IberDepot.GetEnum(AlohaType.INTERNAL_EMPLOYEES))
            If Not IsNothing(alohaEmps) Then
                ' For every employee enumerated in the systemwide list
                For Each alohaEmp As AlohaInterface.AlohaEmployee In alohaEmps
                    ' Enumerate the open tables for the employee
                    Dim openTables As AlohaInterface.AlohaIntTables = alohaEmp.OpenTables
                    ' The table wrappers are added without being disposed. The collection's
                    ' Dispose only clears its own references, so the listed wrappers stay readable
                    ' until the caller disposes them.
                    For Each openTable As AlohaInterface.AlohaIntTable In openTables
                        tables.Add(openTable)
                    Next
                    openTables.Dispose()
                Next
                alohaEmps.Dispose()
            End If
        Catch ex As Exception
            feedback.ReportEx(ex)
        End Try

        Return tables
    End Function


    ''' <summary>
    ''' Finds the open table that lists the check and returns that table's internal ID, not its
    ''' TABLEDEF_ID; the result is 0 when no open table lists it. After a match, later tables are
    ''' still enumerated, but their checks are not read. Errors are reported and return the value
    ''' found so far.
    ''' </summary>
    Public Function GetTableId(ByVal internalCheckId As Integer, ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As Integer

        feedback.ReportDebug(25, String.Format("AlohaInterface.GetOpenCheckOnTable(tableNumber={0})",
            internalCheckId), False)

        Dim myTblId As Integer = 0

        Try
            Dim alohaEmps As AlohaInterface.AlohaEmployees = _
                New AlohaInterface.AlohaEmployees(IberDepot.GetEnum(AlohaType.INTERNAL_EMPLOYEES))
            If Not IsNothing(alohaEmps) Then
                ' For every employee enumerated in the systemwide list
                For Each alohaEmp As AlohaInterface.AlohaEmployee In alohaEmps

                    ' Enumerate the open tables for the employee
                    Dim openTables As AlohaInterface.AlohaIntTables = alohaEmp.OpenTables
                    ' For each of the employee's open tables
                    For Each openTable As AlohaInterface.AlohaIntTable In openTables
                        Dim tableid As Integer = openTable.TabledefId
                        feedback.ReportDebug(25, String.Format("AlohaInterface.GetOpenCheckOnTable; Considering Table {0}",
                            tableid), False)

                        ' Once myTblId is non-zero, this guard skips reading the checks of the
                        ' remaining tables.
                        If myTblId = 0 Then
                            ' Enumerate open checks on the table
                            Dim tableChecks As AlohaInterface.AlohaChecks = openTable.OpenChecks
                            For Each tableCheck As AlohaInterface.AlohaCheck In tableChecks
                                If tableCheck.ID = internalCheckId Then
                                    ' Takes the internal ID, because SplitCheck passes this value
                                    ' to AddCheck.
                                    myTblId = openTable.ID
                                End If
                            Next
                            tableChecks.Dispose()
                        End If

                        openTable.Dispose()
                    Next
                    openTables.Dispose()
                Next
                alohaEmps.Dispose()
            End If
        Catch ex As Exception
            feedback.ReportEx(ex)
        End Try

        Return myTblId
    End Function

    ''' <summary>
    ''' Collects the IDs of checks that are not closed. It walks each order queue's tables in head
    ''' order and reads every check on those tables, not only the open-check list. A failure on one
    ''' table skips only that table; a failure in the queue walk ends the scan and returns the IDs
    ''' found so far.
    ''' </summary>
    Public Function GetQSOpenChecks(ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As List(Of Integer)
        ' The working list of open checks
        Dim openChecks As New List(Of Integer)

        Try
            Dim queues As New AlohaInterface.AlohaQueues(IberDepot.GetEnum(AlohaType.INTERNAL_QUEUES))
            For Each queue As AlohaInterface.AlohaQueue In queues
                For Each table As AlohaInterface.AlohaIntTable In queue.IntTables
                    Try
                        ' Enumerate open checks on the table
                        For Each check As AlohaInterface.AlohaCheck In table.TableChecks
                            If Not check.IsClosed Then
                                openChecks.Add(check.ID)
                                ' Each open check found is also written out through ReportErr
                                ' together with its ID.
                                feedback.ReportErr("GetQSOpenChecks - open check:" + check.ID.ToString, False)
                            End If
                        Next
                    Catch
                    End Try
                Next
            Next
            queues.Dispose()
        Catch ex As Exception
            feedback.ReportErr("GetQSOpenChecks:" + ex.Message, False)
        End Try

        Return openChecks

    End Function


#End Region

    ''' <summary>
    ''' Finds a terminal by its internal ID. A lookup error is swallowed and gives Nothing.
    ''' Otherwise the first object of the result is wrapped, and an error from First reaches the
    ''' caller.
    ''' </summary>
    Public Function LoadAlohaTerminal(ByVal termID As Integer) As AlohaTerminal
        Dim alohaTerm As AlohaTerminal = Nothing
        Dim terms As IberLib53.IberEnum = Nothing

        Try
            terms = IberDepot.FindObjectFromId(AlohaType.INTERNAL_TERMINALS, termID)
        Catch ex As Exception
        End Try

        If Not IsNothing(terms) Then
            alohaTerm = New AlohaTerminal(terms.First)
            terms = Nothing
        End If

        Return alohaTerm
    End Function


    ''' <summary>
    ''' Scans every queue for a matching ID and returns that wrapper, or Nothing if no queue
    ''' matches. Wrappers that do not match are disposed. The collection's Dispose only clears its
    ''' reference to the current wrapper, so the returned queue keeps its COM object. Errors from
    ''' GetEnum are not caught here.
    ''' </summary>
    Public Function LoadAlohaQueue(ByVal queueID As Integer) As AlohaQueue
        Dim q As AlohaQueue = Nothing
        Dim qs As AlohaQueues = New AlohaQueues(IberDepot.GetEnum(AlohaType.INTERNAL_QUEUES))

        For Each q2 As AlohaQueue In qs
            If q2.ID = queueID Then
                q = q2
                Exit For
            End If
            q2.Dispose()
        Next

        qs.Dispose()
        Return q
    End Function

    ''' <summary>
    ''' Same lookup pattern as LoadAlohaTerminal, applied to internal tables by their internal table
    ''' ID.
    ''' </summary>
    Public Function LoadAlohaTable(ByVal tableID As Integer) As AlohaIntTable
        Dim alohaTable As AlohaIntTable = Nothing
        Dim tables As IberLib53.IberEnum = Nothing

        Try
            tables = IberDepot.FindObjectFromId(AlohaType.INTERNAL_TABLES, tableID)
        Catch ex As Exception
        End Try

        If Not IsNothing(tables) Then
            alohaTable = New AlohaIntTable(tables.First)
            tables = Nothing
        End If

        Return alohaTable
    End Function

    ''' <summary>
    ''' Only checks loaded here carry the funcs object that AlohaCheck.ToXml needs for
    ''' GetCheckTotal. Checks produced by enumerating AlohaChecks have none.
    ''' </summary>
    Public Function LoadAlohaCheck(ByVal checkID As Integer) As AlohaCheck

        Dim check As AlohaCheck = Nothing
        Dim checks As IberLib53.IberEnum = Nothing

        Try
            checks = IberDepot.FindObjectFromId(AlohaType.INTERNAL_CHECKS, checkID)
        Catch ex As Exception
        End Try

        ' pass IberFuncs to the AlohaCheck so that it can 
        ' get the check totals.
        If Not IsNothing(checks) Then
            check = New AlohaCheck(checks.First(), IberFuncs)
            checks = Nothing
        End If

        Return check
    End Function

    ''' <summary>
    ''' Reads the employee file (FILE_EMP), not the live INTERNAL_EMPLOYEES list that the scans in
    ''' this class use. The caller disposes the result.
    ''' </summary>
    Public Function AllEmployees() As AlohaEmployees
        Return (New AlohaEmployees(IberDepot.GetEnum(AlohaType.FILE_EMP)))
    End Function

    ''' <summary>
    ''' Same lookup pattern as LoadAlohaTerminal, applied to live employees by their internal ID.
    ''' </summary>
    Public Function LoadAlohaEmployee(ByVal employeeID As Integer) As AlohaEmployee

        Dim alohaEmp As AlohaEmployee = Nothing
        Dim emps As IberLib53.IberEnum = Nothing

        Try
            emps = IberDepot.FindObjectFromId(AlohaType.INTERNAL_EMPLOYEES, employeeID)
        Catch ex As Exception
        End Try

        If Not IsNothing(emps) Then
            alohaEmp = New AlohaEmployee(emps.First)
            emps = Nothing
        End If

        Return alohaEmp
    End Function


    ''' <summary>
    ''' Wraps the first local-state object. It returns Nothing when the depot returns no enumeration
    ''' or when any call throws.
    ''' </summary>
    Public Function LoadLocalState(Optional ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport = Nothing) As AlohaLocalState

        Dim stateEnum As IberLib53.IberEnum
        Dim localState As AlohaLocalState = Nothing

        Try
            stateEnum = IberDepot.GetEnum(AlohaType.INTERNAL_LOCALSTATE)
            If Not IsNothing(stateEnum) Then
                localState = New AlohaLocalState(stateEnum.First)
            End If

        Catch ex As Exception
            localState = Nothing
        End Try

        stateEnum = Nothing
        Return localState
    End Function

#Region "           Aloha errors"

    ''' <summary>
    ''' Keeps the low 12 bits of the raw COM number as the Aloha error code. E.g. rawNum 4118 is
    ''' 4096 + 22, so the result is "[Aloha ERROR #22: Invalid check.]".
    ''' </summary>
    Friend Shared Function AlohaException(ByVal rawNum As Integer) As String
        Dim errNum As Integer = rawNum And 4095
        Return String.Format("[Aloha ERROR #{0}: {1}.]", errNum, getAlohaErrorText(rawNum))
    End Function

    ''' <summary>
    ''' Applies the same 12-bit mask as AlohaException, narrowed to Short. The mask keeps the value
    ''' between 0 and 4095, so CShort cannot overflow.
    ''' </summary>
    Private Function getAlohaErrorNum(ByRef rawNum As Integer) As Short
        Return CShort(rawNum And 4095)
    End Function

    ''' <summary>
    ''' Maps the masked code to its message. Codes without a case, such as 0, 63 or anything above
    ''' 77, give an empty string. The padded literals are trimmed before they are returned.
    ''' </summary>
    Private Shared Function getAlohaErrorText(ByRef rawNum As Integer) As String
        Dim errNum As Short = CShort(rawNum And 4095)
        Dim errText As String

        Select Case errNum
            Case 1
                errText = "   Unauthorized terminal       "
            Case 2
                errText = "   Someone already logged in       "
            Case 3
                errText = "   Could not find employee     "
            Case 4
                errText = "   Invalid employee password       "
            Case 5
                errText = "   Invalid Magcard     "
            Case 6
                errText = "   Employee logged in on other terminal        "
            Case 7
                errText = "   No one logged in        "
            Case 8
                errText = "   Already clocked in      "
            Case 9
                errText = "   Too many shifts today       "
            Case 10
                errText = "   Invalid jobcode for employee        "
            Case 11
                errText = "   Unknown employee clock in error     "
            Case 12
                errText = "   Not clocked in      "
            Case 13
                errText = "   Need to checkout first      "
            Case 14
                errText = "   Unknown employee clock out error        "
            Case 15
                errText = "   No checkout     "
            Case 16
                errText = "   Already checked out     "
            Case 17
                errText = "   Invalid queue       "
            Case 18
                errText = "   Invalid table       "
            Case 19
                errText = "   Open checks on table        "
            Case 20
                errText = "   Table is closed     "
            Case 21
                errText = "   Only one check per table allowed        "
            Case 22
                errText = "   Invalid check       "
            Case 23
                errText = "   Check has unordered items       "
            Case 24
                errText = "   Check not fully tendered        "
            Case 25
                errText = "   Invalid payment     "
            Case 26
                errText = "   No local printer        "
            Case 27
                errText = "   Invalid tender      "
            Case 28
                errText = "   Check is closed     "
            Case 29
                errText = "   Check is empty      "
            Case 30
                errText = "   Employee not assigned to drawer     "
            Case 31
                errText = "   Employee drawer not on local terminal       "
            Case 32
                errText = "   Table in use on other terminal      "
            Case 33
                errText = "   Invalid item        "
            Case 34
                errText = "   No entry        "
            Case 35
                errText = "   Invalid order mode      "
            Case 36
                errText = "   Invalid void reason     "
            Case 37
                errText = "   Invalid entry       "
            Case 38
                errText = "   Unavailable item        "
            Case 39
                errText = "   Invalid ModCode     "
            Case 40
                errText = "   Modifier not allowed for parent item        "
            Case 41
                errText = "   Modifier requirements not met       "
            Case 42
                errText = "   Item is not an open item        "
            Case 43
                errText = "   Need more payment info      "
            Case 44
                errText = "   Employee drawer balance not confirmed       "
            Case 45
                errText = "   Jobcode cannot close checks     "
            Case 46
                errText = "   Bad payment track info      "
            Case 47
                errText = "   Illegal declared tips amount        "
            Case 48
                errText = "   Illegal declared cash amount        "
            Case 49
                errText = "   Table not found     "
            Case 50
                errText = "   Table in use        "
            Case 51
                errText = "   No local cashier        "
            Case 52
                errText = "   Employee cannot tender cash     "
            Case 53
                errText = "   Check is missing items from required category       "
            Case 54
                errText = "   Check has pending payments      "
            Case 55
                errText = "   Check is full       "
            Case 56
                errText = "   Could not print Back Office gift certificate        "
            Case 57
                errText = "   Too many checks on table        "
            Case 58
                errText = "   Entry already selected      "
            Case 59
                errText = "   Invalid special message     "
            Case 60
                errText = "   Invalid menu        "
            Case 61
                errText = "   No pivot seating        "
            Case 62
                errText = "   Too many seats      "
            Case 64
                errText = "   Not supported in Quick Service      "
            Case 65
                errText = "   Not supported in Table Service      "
            Case 66
                errText = "   Cannot adjust finalized gift card payment       "
            Case 67
                errText = "   Finalizing gift card payment, must wait to close check      "
            Case 68
                errText = "   Check is from previous shift        "
            Case 69
                errText = "   Employee is checked out     "
            Case 70
                errText = "   Invalid exception modifier group        "
            Case 71
                errText = "   Item not in exception modifier group        "
            Case 72
                errText = "   No entries selected     "
            Case 73
                errText = "   No entries moved        "
            Case 74
                errText = "   Invalid CompType        "
            Case 75
                errText = "   Invalid Promotion       "
            Case 76
                errText = "   Invalid Comp        "
            Case 77
                errText = "   Invalid Promo       "
            Case Else
                errText = ""
        End Select

        Return errText.Trim
    End Function

    ''' <summary>
    ''' Unlike AlohaException, this form starts with a space and has no brackets, e.g. " ALOHA ERROR
    ''' #22: Invalid check".
    ''' </summary>
    Private Function GetAlohaErrNumAndText(ByVal rawNum As Integer) As String
        Return String.Format(" ALOHA ERROR #{0}: {1}", getAlohaErrorNum(rawNum), getAlohaErrorText(rawNum))
    End Function

    ''' <summary>
    ''' Public entry point to the same text that GetAlohaErrNumAndText builds.
    ''' </summary>
    Public Function FormattedAlohaCOMError(ByVal rawNum As Integer) As String
        Return GetAlohaErrNumAndText(rawNum)
    End Function

#End Region

#Region "           Aloha time"

    ''' <summary>
    ''' The invalid-date marker is the same moment as Aloha time 0, so a missing time and a stored 0
    ''' cannot be told apart.
    ''' </summary>
    Private Shared ReadOnly Property INVALID_DATE() As DateTime
        Get
            Return ALOHA_START_DATE
        End Get
    End Property

    ' Reads the TIMEZONE setting of the Aloha installation (cached)
    Private Shared Function ObservesDST() As Boolean
        ' The Static value caches the two-character TIMEZONE setting across calls. While it is
        ' still empty, because no file or key was found, the whole lookup runs again on every
        ' call.
        Static timeZone As String = String.Empty
        Dim fi As IO.FileInfo
        Dim iberRoot, server, cfgText As String
        Dim endIdx, startIdx, tzIdx As Integer
        Dim iniText As String

        If timeZone = String.Empty Then
            Try
                ' The install location comes from the SERVER and IBERROOT environment variables.
                ' If either one is empty, both are read from a fixed config batch file instead.
                server = Environ("SERVER")
                iberRoot = Environ("IBERROOT")

                If server = "" OrElse iberRoot = "" Then
                    fi = New IO.FileInfo("c:\alohaqs\ibercfg.bat")
                    If fi.Exists Then
                        cfgText = IO.File.ReadAllText(fi.FullName)

                        ' Each value runs from just after its prefix (7 characters for SERVER=, 9
                        ' for IBERROOT=) up to the next CRLF. A value on a final line with no CRLF
                        ' is not taken.
                        startIdx = cfgText.IndexOf("SERVER=")
                        If Not startIdx = -1 Then
                            endIdx = cfgText.IndexOf(vbCrLf, startIdx)
                            If Not endIdx = -1 Then server = cfgText.Substring(startIdx + 7, endIdx - (startIdx + 7))
                        End If

                        startIdx = cfgText.IndexOf("IBERROOT=")
                        If Not startIdx = -1 Then
                            endIdx = cfgText.IndexOf(vbCrLf, startIdx)
                            If Not endIdx = -1 Then iberRoot = cfgText.Substring(startIdx + 9, endIdx - (startIdx + 9))
                        End If
                    End If
                End If

                ' The INI file is read from the server's BOOTDRV share, under the IBERROOT folder.
                fi = New IO.FileInfo("\\" & server & "\BOOTDRV\" & iberRoot & "\data\aloha.ini")
                If Not IsNothing(fi) AndAlso fi.Exists Then
                    iniText = IO.File.ReadAllText(fi.FullName)
                    tzIdx = iniText.IndexOf("TIMEZONE=")
                    ' Only the two characters after TIMEZONE= are kept, so YES becomes "YE" and NO
                    ' stays "NO". If fewer than two characters follow, Substring throws.
                    If Not tzIdx = -1 Then timeZone = iniText.Substring(tzIdx + 9, 2)
                End If
            Catch ex As Exception
                ' Any error, including a share that cannot be read, is treated as observing DST,
                ' and that answer is cached.
                timeZone = "YES"
            End Try
        End If

        ' Only an exact "NO" turns DST off. An empty value, from a missing file or key, counts as
        ' observing DST.
        Return Not (timeZone = "NO")
    End Function

    ''' <summary>
    ''' The base moment that Aloha seconds count from: 4 PM on the fixed 1899 base day, or 5 PM when
    ''' the installation observes DST and the current time is inside this year's DST window. It is
    ''' worked out on the first read only, and the Static variable then keeps it for the life of the
    ''' process.
    ''' </summary>
    Private Shared ReadOnly Property ALOHA_START_DATE() As DateTime
        Get
            Static startDate As DateTime = DateTime.MinValue
            Dim yearIdx As Integer
            Dim currentTime As DateTime
            Dim dstStart, dstEnd As DateTime

            If startDate = DateTime.MinValue Then
                If ObservesDST() Then
                    currentTime = DateTime.Now
                    yearIdx = currentTime.Year - 2006
                    ' Years covered by the tables use them; any later year falls through to the
                    ' computed rule.
                    If yearIdx < DST_START.Length Then
                        dstStart = DST_START(yearIdx)
                        dstEnd = DST_END(yearIdx)
                    Else
                        ' Past the tables, their rule: the second Sunday of March to the first Sunday of November.
                        dstStart = New DateTime(currentTime.Year, 3, 8)
                        ' (7 - DayOfWeek) Mod 7 moves forward to the next Sunday, or by 0 days if
                        ' the day is already a Sunday. E.g. if the 8th is a Friday (5), (7 - 5)
                        ' Mod 7 = 2 days are added, giving the 10th. The same step from the 1st of
                        ' November gives that month's first Sunday.
                        dstStart = dstStart.AddDays((7 - dstStart.DayOfWeek) Mod 7)
                        dstEnd = New DateTime(currentTime.Year, 11, 1)
                        dstEnd = dstEnd.AddDays((7 - dstEnd.DayOfWeek) Mod 7)
                    End If

                    ' dstStart is inclusive and dstEnd exclusive. Both are midnight values
                    ' compared against the current local time.
                    If currentTime < dstStart OrElse currentTime >= dstEnd Then
                        startDate = #12/30/1899 4:00:00 PM#
                    Else
                        startDate = #12/30/1899 5:00:00 PM#
                    End If
                Else
                    startDate = #12/30/1899 4:00:00 PM#
                End If
            End If

            Return startDate
        End Get
    End Property

    ''' <summary>
    ''' E.g. alohaTime 3600 gives the base moment plus one hour.
    ''' </summary>
    Private Shared Function DateFromAlohaTime(ByVal alohaTime As Long) As DateTime
        Return ALOHA_START_DATE.AddSeconds(alohaTime)
    End Function

#End Region

#Region "           All Classes defined here"

    ''' <summary>
    ''' Thin wrapper over one terminal object. Its properties read fields on demand and fail once
    ''' Dispose has cleared the reference.
    ''' </summary>
    Public Class AlohaTerminal : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property

        Public ReadOnly Property OrderQueueID As Integer
            Get
                Return _object.GetLongVal("QUEUE")
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A collection that is also its own enumerator. GetEnumerator returns the same instance
    ''' without resetting it, so a second For Each continues from the current position until Reset
    ''' is called. A Nothing current object marks the position before the first row. The end of the
    ''' rows is detected only by an exception from First or Next, which MoveNext turns into False; a
    ''' Nothing source enum yields no rows. Every step wraps a new object, so a wrapper taken from
    ''' Current stays apart from later ones. The nested collections below all follow this pattern.
    ''' </summary>
    Public Class AlohaTerminals : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaTerminal
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        ''' <summary>
        ''' Calls First on the initial step and Next after that. Whether a row exists is known only
        ''' from the call not throwing.
        ''' </summary>
        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True
                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaTerminal(_enum.First)
                    Else
                        _curObj = New AlohaTerminal(_enum.Next)
                    End If
                Catch ex As Exception
                    r = False
                End Try
                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        ''' <summary>
        ''' Drops the references only. The current wrapper is not disposed, so a wrapper that a
        ''' caller still holds keeps working.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class

    ''' <summary>
    ''' Wraps one order queue; its tables come from the queue's head-order enumeration.
    ''' </summary>
    Public Class AlohaQueue : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property

        ''' <summary>
        ''' Returns the internal table IDs in head order. Each table wrapper is disposed as soon as
        ''' its ID has been read.
        ''' </summary>
        Public ReadOnly Property TableIDList As System.Collections.IEnumerable
            Get
                Dim list As ArrayList = New ArrayList
                Dim tables As AlohaIntTables = IntTables
                For Each table As AlohaIntTable In tables
                    list.Add(table.ID)
                    table.Dispose()
                Next
                tables.Dispose()

                Return (list)
            End Get
        End Property

        ''' <summary>
        ''' An enumeration error gives an empty collection instead of an exception.
        ''' </summary>
        Public ReadOnly Property IntTables() As AlohaIntTables
            Get
                Dim ot As AlohaIntTables = Nothing
                Try
                    ot = New AlohaIntTables(_object.GetEnum(AlohaType.INTERNAL_QUEUES_HEAD_ORDER))
                Catch ex As Exception
                    ot = New AlohaIntTables(Nothing)
                End Try
                Return (ot)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Private queue collection, enumerated as in AlohaTerminals, and used by GetQSOpenChecks and
    ''' LoadAlohaQueue.
    ''' </summary>
    Private Class AlohaQueues : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaQueue
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True

                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaQueue(_enum.First)
                    Else
                        _curObj = New AlohaQueue(_enum.Next)
                    End If
                Catch ex As Exception
                    r = False
                End Try

                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class

    ''' <summary>
    ''' Wraps one internal table. ID is the internal table ID that AddCheck and GetTableId use.
    ''' TabledefId is the table's definition number, which GetOpenChecksOnTable matches and
    ''' AlohaCheck.TableID reports.
    ''' </summary>
    Public Class AlohaIntTable : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property

        Public ReadOnly Property Closed_Checks As Integer
            Get
                Return _object.GetLongVal("CLOSED_CHECKS")
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _object.GetStringVal("NAME")
            End Get
        End Property

        Public ReadOnly Property TabledefId As Integer
            Get
                Return _object.GetLongVal("TABLEDEF_ID")
            End Get
        End Property

        ' Returns the number of guests at the table.
        Public ReadOnly Property Guests As Integer
            Get
                Return (_object.GetLongVal("NUM_GUESTS"))
            End Get
        End Property

        ' Revenue Center
        Public ReadOnly Property RevenueCenter() As Integer
            Get
                Return _object.GetLongVal("REV_ID")
            End Get
        End Property

        Public ReadOnly Property OwnerEmployee As AlohaEmployee
            Get
                Dim iem As AlohaEmployee = Nothing
                ' No Try here, so an error from GetEnum reaches the caller.
                Dim ienums As IberLib53.IberEnum = _object.GetEnum(AlohaType.INTERNAL_TABLES_OWNER_EMP)
                If Not IsNothing(ienums) Then
                    ' The first object of the owner enumeration is taken; the result is Nothing
                    ' when the table returns no enumeration.
                    iem = New AlohaEmployee(ienums.First)
                End If
                Return (iem)
            End Get
        End Property

        ' Returns the list of the open checks on the table.
        Public ReadOnly Property OpenChecks As AlohaChecks

            Get

                ' Lists the table's open checks, while TableChecks enumerates every check on the
                ' table. Errors from GetEnum are not caught in either property.
                Return (New AlohaChecks(_object.GetEnum(AlohaType.INTERNAL_TABLES_OPEN_CHECKS)))

            End Get

        End Property

        ' Returns the list of the checks on the table.
        Public ReadOnly Property TableChecks() As AlohaChecks
            Get
                Return (New AlohaChecks(_object.GetEnum(AlohaType.INTERNAL_TABLES_CHECKS)))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Table collection with the AlohaTerminals pattern, returned by OpenTables, ClosedTables and
    ''' IntTables.
    ''' </summary>
    Public Class AlohaIntTables : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaIntTable
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True

                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaIntTable(_enum.First)
                    Else
                        _curObj = New AlohaIntTable(_enum.Next)
                    End If
                Catch ex As Exception
                    r = False
                End Try

                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class

    ' AlohaInterface.AlohaCheck object - based on the CHECK
    Public Class AlohaCheck : Implements IDisposable

        Private _object As IberLib53.IberObject
        ''' <summary>
        ''' Set only when the check comes from LoadAlohaCheck; ToXml calls GetCheckTotal through it.
        ''' </summary>
        Private _iberFuncs As IberLib53.IberFuncs
        ''' <summary>
        ''' Per-check depot, created on first read by the nested IberDepot property and used by the
        ''' table scans and the order-mode lookup.
        ''' </summary>
        Private _alohaIberDepot As IberLib53.IberDepotClass = Nothing

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject, Optional ByVal funcs As IberLib53.IberFuncs = Nothing)
            _object = sourceObject
            _iberFuncs = funcs

        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property

        Public ReadOnly Property IsClosed As Boolean
            Get
                ' GetBoolVal returns a number here; any positive value counts as closed.
                Return (_object.GetBoolVal("CLOSED") > 0)
            End Get
        End Property

        ' The human-readable check number
        Public ReadOnly Property CheckNumber() As Integer
            Get
                ' Derived from the internal ID by CheckNumberFromCheckID, so it costs one field
                ' read.
                Return (CheckNumberFromCheckID(Me.ID))
            End Get
        End Property


        ' Get Sub Total of the check.
        Public ReadOnly Property SubTotal() As Double
            Get
                Return (_object.GetDoubleVal("SUBTOTAL"))
            End Get
        End Property


        ' Get total tax for the check.
        Public ReadOnly Property Tax() As Double
            Get
                Return (_object.GetDoubleVal("TAX"))
            End Get
        End Property

        Public ReadOnly Property RevCenter() As Double
            Get
                ' REV_ID is read as a double; ToXml writes it with Double.ToString.
                Return (_object.GetDoubleVal("REV_ID"))
            End Get
        End Property

        ' This function returns which order mode the check is in.
        Public ReadOnly Property OrderMode() As Integer
            Get
                Return _object.GetLongVal("ORDERMODE")
            End Get
        End Property

        ' Returns the number of guests ordered for a particular
        ' check. There may be more guests at the table 
        ' than ordered on each check.
        Public ReadOnly Property Guests() As Double
            Get
                Return (_object.GetDoubleVal("GUESTS"))
            End Get
        End Property
        Public ReadOnly Property OrderModeStr() As String
            Get
                Return (_object.GetStringVal("ORDERMODEDESC"))
            End Get
        End Property

        ' Returns the complete total of all entries 
        ' (checked in and checked out).
        Public ReadOnly Property CompleteTotal() As Double
            Get
                Return (_object.GetDoubleVal("COMPLETETOTAL"))
            End Get
        End Property

        ' Returns the number used by the POS at check closing.
        ' A value of 0 means the check is not closed.
        Public ReadOnly Property CheckOutNumber() As Integer
            Get
                Return (_object.GetLongVal("CHECKOUTNUMBER"))
            End Get
        End Property

        Public ReadOnly Property ServerCheckOutNumber() As Byte
            Get
                ' CByte of the string field: non-numeric text, or a value outside 0 to 255,
                ' throws.
                Return CByte(_object.GetStringVal("SERVERCHECKOUTNUM"))
            End Get
        End Property

        Public ReadOnly Property CashierCheckOutNumber() As Byte
            Get
                ' Same conversion and range rule as ServerCheckOutNumber.
                Return CByte(_object.GetStringVal("CASHIERCHECKOUTNUM"))
            End Get
        End Property

        ' Returns the time that the check was opened at the local
        ' workstation.
        Public ReadOnly Property OpenTime() As DateTime
            Get
                Dim t As DateTime
                Try
                    ' A field that does not parse as Long falls back to the base moment, the same
                    ' value as time 0.
                    t = DateFromAlohaTime(Long.Parse(_object.GetStringVal("OPENTIME")))
                Catch ex As Exception
                    t = ALOHA_START_DATE
                End Try
                Return (t)
            End Get
        End Property

        ' Returns the time of the first payment for the check.
        Public ReadOnly Property FirstPayment() As DateTime
            Get
                Dim t As DateTime
                Try
                    ' Same fallback as OpenTime for a value that cannot be parsed.
                    t = DateFromAlohaTime(Long.Parse(_object.GetStringVal("FIRSTPAYMENTTIME")))
                Catch ex As Exception
                    t = ALOHA_START_DATE
                End Try

                Return (t)
            End Get
        End Property

        ' Returns the time that the check was Closed
        ' at the local workstation.
        Public ReadOnly Property CloseTime() As DateTime
            Get
                Dim t As DateTime
                Try
                    ' Same fallback as OpenTime; ToXml reads this only for closed checks.
                    t = DateFromAlohaTime(Long.Parse(_object.GetStringVal("CLOSETIME")))
                Catch ex As Exception
                    t = ALOHA_START_DATE
                End Try

                Return (t)
            End Get
        End Property

        ' Returns whether the check has a first order time.
        Public ReadOnly Property HasBeenOrdered() As Boolean
            Get
                ' No fallback here: a non-numeric FIRSTORDERTIME throws from Long.Parse.
                Return (Long.Parse(_object.GetStringVal("FIRSTORDERTIME")) > 0)
            End Get
        End Property
        Public ReadOnly Property FirstOrderTime() As DateTime
            Get
                Dim t As DateTime
                Try
                    t = DateFromAlohaTime(Long.Parse(_object.GetStringVal("FIRSTORDERTIME")))
                Catch ex As Exception
                    t = ALOHA_START_DATE
                End Try

                Return (t)
            End Get
        End Property

        ''' <summary>
        ''' Scans every employee's open tables for this check and returns the ID of the first
        ''' employee whose table lists it. When no table lists it, the getter ends without a Return
        ''' and yields 0, the Integer default.
        ''' </summary>
        Public ReadOnly Property OwnerEmpID As Integer
            Get
                ' Uses this check's own depot, not the one of the enclosing AlohaInterface.
                Dim employees As AlohaEmployees = New AlohaEmployees(IberDepot.GetEnum(AlohaType.INTERNAL_EMPLOYEES))
                Dim empID As Integer = 0
                Dim curCheckID As Integer = Me.ID

                If Not IsNothing(employees) Then
                    For Each emp As AlohaEmployee In employees
                        ' Enumerate the open tables for the employee
                        Dim openTables As AlohaInterface.AlohaIntTables = emp.OpenTables
                        ' For each of the employee's open tables
                        For Each oTable As AlohaInterface.AlohaIntTable In openTables
                            Dim tabledefId As Integer = oTable.TabledefId

                            If empID = 0 Then
                                Dim tableChecks As AlohaInterface.AlohaChecks = oTable.OpenChecks
                                For Each tableCheck As AlohaInterface.AlohaCheck In tableChecks
                                    If tableCheck.ID = curCheckID Then
                                        empID = oTable.TabledefId
                                        Return emp.ID
                                    End If
                                    tableCheck.Dispose()
                                Next
                                tableChecks.Dispose()
                            End If

                            oTable.Dispose()
                        Next
                        openTables.Dispose()
                    Next
                    employees.Dispose()
                End If
            End Get
        End Property

        ''' <summary>
        ''' Returns NUM_GUESTS of the open table holding this check, a table-level count, or 0 when
        ''' no open table lists the check. The scan stops at the first match.
        ''' </summary>
        Public ReadOnly Property GuestNumber As Integer
            Get
                Dim employees As AlohaEmployees = New AlohaEmployees(IberDepot.GetEnum(AlohaType.INTERNAL_EMPLOYEES))
                Dim authEmpID As Integer
                Dim guestNum As Integer = 0
                Dim curCheckID As Integer = Me.ID

                If Not IsNothing(employees) Then
                    For Each emp As AlohaEmployee In employees
                        ' Enumerate the open tables for the employee
                        Dim openTables As AlohaInterface.AlohaIntTables = emp.OpenTables
                        ' For each of the employee's open tables
                        For Each otable As AlohaInterface.AlohaIntTable In openTables
                            Dim tabledefId As Integer = otable.TabledefId

                            If guestNum = 0 Then
                                Dim tableChecks As AlohaInterface.AlohaChecks = otable.OpenChecks
                                For Each tableCheck As AlohaInterface.AlohaCheck In tableChecks
                                    If tableCheck.ID = curCheckID Then
                                        guestNum = otable.Guests
                                        authEmpID = emp.ID
                                        Return (guestNum)
                                    End If

                                    tableCheck.Dispose()
                                Next
                                tableChecks.Dispose()
                            End If

                            otable.Dispose()
                        Next
                        openTables.Dispose()
                    Next
                    employees.Dispose()
                End If

                Return (guestNum)
            End Get
        End Property

        ''' <summary>
        ''' Returns the TABLEDEF_ID of the open table holding this check, or 0 when none does.
        ''' AlohaInterface.GetTableId returns the internal ID instead.
        ''' </summary>
        Public ReadOnly Property TableID As Integer
            Get
                Dim employees As AlohaEmployees = New AlohaEmployees(IberDepot.GetEnum(AlohaType.INTERNAL_EMPLOYEES))
                Dim tblID As Integer = 0
                Dim curCheckID As Integer = Me.ID
                Dim authEmpID As Integer = 0
                If Not IsNothing(employees) Then
                    For Each emp As AlohaEmployee In employees
                        ' Enumerate the open tables for the employee
                        Dim openTables As AlohaInterface.AlohaIntTables = emp.OpenTables
                        ' For each of the employee's open tables
                        For Each otable As AlohaInterface.AlohaIntTable In openTables
                            Dim tabledefId As Integer = otable.TabledefId

                            If tblID = 0 Then
                                Dim tableChecks As AlohaInterface.AlohaChecks = otable.OpenChecks
                                For Each tableCheck As AlohaInterface.AlohaCheck In tableChecks
                                    If tableCheck.ID = curCheckID Then
                                        tblID = otable.TabledefId
                                        Return tblID
                                    End If

                                    tableCheck.Dispose()

                                Next
                                tableChecks.Dispose()
                            End If

                            otable.Dispose()
                        Next
                        openTables.Dispose()
                    Next
                    employees.Dispose()
                End If


                Return (tblID)
            End Get
        End Property
        ''' <summary>
        ''' Returns the name of the open table holding this check, or the string "0" when none does.
        ''' tblID is never set here, so every table is scanned and the last match wins.
        ''' </summary>
        Public ReadOnly Property TableName As String
            Get
                Dim employees As AlohaEmployees = New AlohaEmployees(IberDepot.GetEnum(AlohaType.INTERNAL_EMPLOYEES))
                Dim tblID As Integer = 0
                Dim curCheckID As Integer = Me.ID
                Dim authEmpID As Integer = 0
                Dim tName As String = "0"
                If Not IsNothing(employees) Then
                    For Each emp As AlohaEmployee In employees
                        ' Enumerate the open tables for the employee
                        Dim openTables As AlohaInterface.AlohaIntTables = emp.OpenTables
                        ' For each of the employee's open tables
                        For Each otable As AlohaInterface.AlohaIntTable In openTables
                            Dim tabledefId As Integer = otable.TabledefId

                            If tblID = 0 Then
                                Dim tableChecks As AlohaInterface.AlohaChecks = otable.OpenChecks
                                For Each tableCheck As AlohaInterface.AlohaCheck In tableChecks
                                    If tableCheck.ID = curCheckID Then
                                        tName = otable.Name
                                    End If

                                    tableCheck.Dispose()

                                Next
                                tableChecks.Dispose()
                            End If

                            otable.Dispose()
                        Next
                        openTables.Dispose()
                    Next
                    employees.Dispose()
                End If


                Return (tName)
            End Get
        End Property

        ''' <summary>
        ''' Writes a named custom attribute on this check through a new IIberFuncs6 object, keyed by
        ''' the check object type and this check's ID. GetCustomAttribute reads it back the same
        ''' way.
        ''' </summary>
        Public Sub SetCustomAttribute(ByVal aAttribute As String, ByVal aValue As String)
            Dim f As IberLib53.IIberFuncs6 = New IberLib53.IberFuncsClass
            f.SetObjectAttribute(AlohaType.INTERNAL_CHECKS, ID, aAttribute, aValue)
        End Sub

        Public Function GetCustomAttribute(ByVal aAttribute As String) As String
            Dim f As IberLib53.IIberFuncs6 = New IberLib53.IberFuncsClass
            Return (f.GetObjectAttribute(AlohaType.INTERNAL_CHECKS, ID, aAttribute))
        End Function

        ''' <summary>
        ''' Bits from 20 upward give the AAA part and the low 16 bits give the BBBB part; bits 16 to
        ''' 19 are dropped. E.g. ID 3145740 = 3 * 1048576 + 12 gives 3 * 10000 + 12 = 30012.
        ''' </summary>
        Public Shared Function CheckNumberFromCheckID(ByVal checkID As Integer) As Integer
            ' Number is in format AAABBBB (A is table, B is check number)
            Return ((checkID >> 20) * 10000 + (checkID And 65535))
        End Function


        ' Reads bit &H8 of the check's status mask.
        Default Public ReadOnly Property IsAllBumped(ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As Boolean
            Get
                ' A default property, so check(feedback) reads it. The result starts True, so a
                ' missing or unparsable STATUSMASK, or any other error, reports all bumped. E.g.
                ' mask &H1A has bit &H8 set and gives True; &H13 gives False.
                Dim allBumped As Boolean = True
                Try
                    feedback.ReportDebug(10, "IsAllBumped; CheckNumber=" + CheckNumber.ToString, False)
                    Dim mask As Long = Long.Parse(_object.GetStringVal("STATUSMASK"))

                    allBumped = ((mask And &H8) > 0)

                    feedback.ReportDebug(10, String.Format("Status Mask = {0:X}", mask), False)

                Catch ex As Exception
                    feedback.ReportErr("IsAllBumped EX: " + ex.ToString, False)
                End Try

                Return (allBumped)
            End Get
        End Property

        ' Returns the IDs of the entries on the check that can be voided.
        Public ReadOnly Property VoidableEntries(ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As ArrayList
            Get
                ' IDs of entries whose CanBeVoided is true, in check order; entryIdx only numbers
                ' the debug lines.
                Dim xentries As ArrayList = New ArrayList
                Dim checkEntries As AlohaEntries = Me.Entries
                Dim entryIdx As Integer = 0

                For Each entry As AlohaEntry In checkEntries
                    If entry.CanBeVoided Then
                        feedback.ReportDebug(10, String.Format("VoidableEntries({0}) = {1}", entryIdx, entry.DisplayName), False)
                        xentries.Add(entry.ID)
                    End If

                    entry.Dispose()
                    entryIdx += 1
                Next

                checkEntries.Dispose()
                Return (xentries)
            End Get
        End Property


        Public ReadOnly Property HasUnorderedEntries(ByVal feedback As DorroVia.Common.InfrastructureServices.Log4Net.IReport) As Boolean
            Get
                ' Only level-0 entries count, and the loop stops at the first one that is not
                ' ordered. An error is reported and the value found so far is returned. The
                ' Finally block disposes the entries collection in either case.
                Dim atLeastOneUnorderedEntry As Boolean = False
                Dim checkEntries As AlohaEntries = Nothing

                Try
                    checkEntries = Me.Entries
                    For Each entry As AlohaEntry In checkEntries
                        If entry.Level = 0 AndAlso Not entry.IsOrdered Then
                            atLeastOneUnorderedEntry = True
                        End If

                        entry.Dispose()

                        ' break out early since we only care about finding
                        ' at least ONE unordered entry.
                        If (atLeastOneUnorderedEntry) Then Exit For
                    Next
                Catch exErr As Exception
                    feedback.ReportEx(exErr)
                Finally
                    If Not (IsNothing(checkEntries)) Then
                        checkEntries.Dispose()
                    End If
                End Try


                Return (atLeastOneUnorderedEntry)
            End Get
        End Property

        Public ReadOnly Property Entries() As AlohaEntries
            Get
                Dim ent As AlohaEntries = Nothing
                Try
                    ' An enumeration error gives an empty collection. Comps, Promos and Payments
                    ' below follow the same rule.
                    ent = New AlohaEntries(_object.GetEnum(AlohaType.INTERNAL_CHECKS_ENTRIES))
                Catch ex As Exception
                    ent = New AlohaEntries(Nothing)
                End Try
                Return (ent)
            End Get
        End Property

        ' Returns the list of all the comps on the check.
        Public ReadOnly Property Comps() As AlohaComps
            Get
                Dim ent As AlohaComps = Nothing
                Try
                    ent = New AlohaComps(_object.GetEnum(AlohaType.INTERNAL_CHECKS_COMPS))
                Catch ex As Exception
                    ent = New AlohaComps(Nothing)
                End Try
                Return (ent)
            End Get
        End Property

        ' Returns the list of all the promos on the check.
        Public ReadOnly Property Promos() As AlohaPromos
            Get
                Dim ent As AlohaPromos = Nothing
                Try
                    ent = New AlohaPromos(_object.GetEnum(AlohaType.INTERNAL_CHECKS_PROMOS))
                Catch ex As Exception
                    ent = New AlohaPromos(Nothing)
                End Try
                Return (ent)
            End Get
        End Property

        ' Returns the list of all the tenders on the check.
        Public ReadOnly Property Payments() As AlohaPayments
            Get
                Dim ent As AlohaPayments = Nothing
                Try
                    ent = New AlohaPayments(_object.GetEnum(AlohaType.INTERNAL_CHECKS_PAYMENTS))
                Catch ex As Exception
                    ent = New AlohaPayments(Nothing)
                End Try
                Return (ent)
            End Get
        End Property

        ''' <summary>
        ''' Builds a CHECK element and needs a check from LoadAlohaCheck, since only those carry the
        ''' funcs for GetCheckTotal. TableID, TableName, OwnerEmpID and GuestNumber each scan all
        ''' employees' open tables, so one call walks them four times.
        ''' </summary>
        Public Function ToXml(ByVal xdoc As System.Xml.XmlDocument) As System.Xml.XmlElement
            Dim subTotal1 As Double
            Dim tax1 As Double

            ' GetCheckTotal returns the real time totals for the check.
            _iberFuncs.GetCheckTotal(Me.ID, subTotal1, tax1)
            ' COMPLETETOTAL here is the live subtotal plus tax, not the stored COMPLETETOTAL
            ' field. E.g. 10.00 + 0.80 is written as 10.8.
            Dim compTotal As Double = subTotal1 + tax1
            Dim e As System.Xml.XmlElement = xdoc.CreateElement("CHECK")
            e.SetAttribute("ID", Me.CheckNumber.ToString)
            e.SetAttribute("SUBTOTAL", subTotal1.ToString)
            e.SetAttribute("TAX", tax1.ToString)
            e.SetAttribute("COMPLETETOTAL", compTotal.ToString)
            e.SetAttribute("ORDERMODE", Me.OrderMode.ToString)
            e.SetAttribute("OPENTIME", Me.OpenTime.ToString)
            e.SetAttribute("FIRST", Me.FirstPayment.ToString)
            e.SetAttribute("TABLE_ID", Me.TableID.ToString)
            e.SetAttribute("TABLE_NAME", Me.TableName.ToString)
            e.SetAttribute("OWNEREMP", Me.OwnerEmpID.ToString)
            e.SetAttribute("REVCENTER", Me.RevCenter.ToString)
            e.SetAttribute("ORDERMODESTR", Me.GetOrderModeDescription(Me.OrderMode))

            ' CLOSETIME is written only for closed checks. The guest attributes are written in
            ' both branches, so every CHECK element carries them.
            If IsClosed Then
                e.SetAttribute("CLOSETIME", Me.CloseTime.ToString)
                e.SetAttribute("GUESTCOUNT", CStr(Me.Guests))
                e.SetAttribute("GUESTNUMBER", Me.GuestNumber.ToString)
            End If


            If Not IsClosed Then
                e.SetAttribute("GUESTCOUNT", CStr(Me.Guests))
                e.SetAttribute("GUESTNUMBER", Me.GuestNumber.ToString)
            End If

            Return (e)
        End Function


#Region "               IberDepot "
        Private ReadOnly Property IberDepot As IberLib53.IberDepot
            Get
                ' The depot is created on first read and kept for the life of this check wrapper.
                If IsNothing(_alohaIberDepot) Then _alohaIberDepot = New IberLib53.IberDepotClass
                Return _alohaIberDepot
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Looks up through this check's depot. Returns "" when no FILE_ORD
        ''' row has the ID or a row cannot be read.
        ''' </summary>
        Private Function GetOrderModeDescription(ByRef orderMode As Integer) As String
            Dim orderModeId As Integer
            Dim orderModes As IberLib53.IberEnum
            Dim orderModeObj As IberLib53.IberObject = Nothing
            GetOrderModeDescription = String.Empty
            Dim moreRows As Boolean = True

            ' While this handler is active, an error from GetEnum, First or Next jumps to
            ' NoMoreRows. That handler clears moreRows and resumes at the next statement, so the
            ' loop ends; this is how running past the last row is detected.
            On Error GoTo NoMoreRows
            orderModes = IberDepot.GetEnum(AlohaType.FILE_ORD) 'Order mode

            If moreRows Then
                orderModeObj = orderModes.First
            End If

            While moreRows
                ' Field reads go to ReportError instead, which reports the error and leaves the
                ' function with the value set so far.
                On Error GoTo ReportError
                orderModeId = orderModeObj.GetLongVal("ID")

                If orderModeId = orderMode Then
                    GetOrderModeDescription = orderModeObj.GetStringVal("NAME")
                    Exit While
                End If

                ' The handler is switched back before Next, so reaching the end of the rows ends
                ' the loop instead of being reported.
                On Error GoTo NoMoreRows
                orderModeObj = orderModes.Next
            End While

            orderModes = Nothing
            orderModeObj = Nothing
            Exit Function

NoMoreRows:
            moreRows = False
            Resume Next

ReportError:
            modBridgeFuncs.reportErr(9, "Aloha Order Bridge:GetOrderModeDescription:" & Err.Description)
        End Function

    End Class

    ''' <summary>
    ''' Check collection with the AlohaTerminals pattern. Its checks are built without funcs, so
    ''' their ToXml cannot get totals; load a check by ID with LoadAlohaCheck for that.
    ''' </summary>
    Public Class AlohaChecks : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaCheck
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True

                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaCheck(_enum.First)
                    Else
                        _curObj = New AlohaCheck(_enum.Next)
                    End If
                Catch ex As Exception
                    r = False
                End Try

                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class

    ''' <summary>
    ''' Wraps one employee object. Its OpenTables collection is where every check and table scan in
    ''' this class begins.
    ''' </summary>
    Public Class AlohaEmployee : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property

        Public ReadOnly Property Usernumber As Integer
            Get
                Return _object.GetLongVal("USERNUMBER")
            End Get
        End Property

        ' Returns the terminal number that the employee has logged in to.
        ' A value of 0 means the employee is not logged in.
        Public ReadOnly Property LogInTerminal() As Integer
            Get
                Return _object.GetLongVal("LOGINTERMINAL")
            End Get
        End Property

        ' Returns true if the employee is on break
        Public ReadOnly Property IsOnBreak As Boolean
            Get
                ' GetBoolVal returns a number; any positive value counts as true. IsClockedIn and
                ' IsCheckedOut use the same test.
                Return (_object.GetBoolVal("ON_BREAK") > 0)
            End Get
        End Property

        Public ReadOnly Property IsClockedIn As Boolean
            Get
                Return (_object.GetBoolVal("CLOCKED_IN") > 0)
            End Get
        End Property

        Public ReadOnly Property IsCheckedOut As Boolean
            Get
                Return (_object.GetBoolVal("CHECKED_OUT") > 0)
            End Get
        End Property

        Public ReadOnly Property JobCode1() As Integer
            Get
                Return (_object.GetLongVal("JOBCODE1"))
            End Get
        End Property

        ' Return the flag indicating the employee was terminated.
        Public ReadOnly Property Terminated As Boolean
            Get
                Dim pterm As Boolean = False
                ' Boolean.TryParse accepts only True or False text, in any case. Anything else,
                ' such as 1 or an empty string, leaves the result False.
                Boolean.TryParse(_object.GetStringVal("TERMINATED"), pterm)
                Return (pterm)

            End Get
        End Property


        ' Returns a comma separated list of (up to 10) jobcode IDs for the employee.
        ' The list stops at the first empty jobcode.
        Public ReadOnly Property JobCodeIdList As String
            Get
                Dim sb As New StringBuilder
                Dim jobCodeId As Integer, lp As Integer

                ' Reads JOBCODE1 to JOBCODE10 in order and stops at the first 0. E.g. values 5, 9,
                ' 0, 7 give "5,9", and the 7 after the gap is never read.
                For lp = 1 To 10
                    jobCodeId = _object.GetLongVal(String.Format("JOBCODE{0}", lp))

                    If 0 = jobCodeId Then Exit For

                    If sb.Length > 0 Then sb.Append(",")
                    sb.Append(jobCodeId)
                Next

                Return sb.ToString
            End Get
        End Property

        ' Returns the employee's jobcode with the given sequence number ("JOBCODEn").
        Default Public ReadOnly Property JobCodeBySeqNo(ByVal idx As Integer) As Integer
            Get
                ' A default property, so employee(2) reads JOBCODE2. The index is not
                ' range-checked here.
                Return (_object.GetLongVal(String.Format("JOBCODE{0}", idx)))
            End Get
        End Property

        Public ReadOnly Property JobCodeCount As Integer
            Get
                Return (_object.GetLongVal("NUM_JOBCODES"))
            End Get
        End Property

        ' Optional - pointInTime - find the jobcode of the shift covering this point in time
        Public Function JobCode(Optional ByVal pointInTime As System.DateTime = #1/1/2000#) As Integer
            ' Holds the job code found. It stays 0 when no shift matches or when a read fails
            ' outside the per-shift Try.
            Dim employeeId As Integer = 0

            Try
                Dim shifts As Integer = _object.GetLongVal("NUM_SHIFTS")
                Dim foundit As Boolean, enumd As IberLib53.IberEnum, iobj As IberLib53.IberObject
                Dim shiftnum As Integer

                ' The default 1/1/2000 means no point in time was given. In that case the shift at
                ' index NUM_SHIFTS is read directly and its JOBCODE returned.
                If Not (pointInTime = #1/1/2000#) Then
                    foundit = False
                    shiftnum = 0

                    ' Tries shifts 0 to NUM_SHIFTS inclusive, each read from the enumeration type
                    ' INTERNAL_EMP_SHIFT0 plus its index, and stops at the first shift that covers
                    ' pointInTime. A shift whose read or parse fails is skipped.
                    Do While Not foundit And shiftnum <= shifts
                        Try
                            enumd = _object.GetEnum(AlohaType.INTERNAL_EMP_SHIFT0 + shiftnum)
                            iobj = enumd.First()
                            ' IN and OUT are times of day placed on pointInTime's own date. E.g.
                            ' IN 09:00 and OUT 17:00 with a pointInTime of 12:30 that day gives
                            ' start <= 12:30 <= stop, which is a match.
                            Dim startDT As DateTime = DateTime.Parse(pointInTime.ToString("MM/dd/yy") + " " + iobj.GetStringVal("IN"))
                            Dim stopDT As DateTime
                            Dim outdt As String = iobj.GetStringVal("OUT")

                            ' The last shift with OUT 00:00 counts as still open: stopDT takes the
                            ' INVALID_DATE marker, and any pointInTime at or after its start
                            ' matches.
                            If shiftnum = shifts AndAlso (outdt = "00:00") Then
                                stopDT = INVALID_DATE
                            Else
                                stopDT = DateTime.Parse(pointInTime.ToString("MM/dd/yy") + " " + outdt)
                            End If

                            If Not (startDT > pointInTime) AndAlso ((stopDT = INVALID_DATE) OrElse (pointInTime <= stopDT)) Then
                                foundit = True
                                employeeId = iobj.GetLongVal("JOBCODE")
                            Else
                                shiftnum = shiftnum + 1
                            End If
                        Catch ex As Exception
                            shiftnum = shiftnum + 1
                        End Try
                    Loop
                Else
                    enumd = _object.GetEnum(AlohaType.INTERNAL_EMP_SHIFT0 + shifts)
                    iobj = enumd.First()
                    employeeId = iobj.GetLongVal("JOBCODE")
                End If

            Catch ex As Exception

            End Try

            Return (employeeId)
        End Function

        Public ReadOnly Property FullName As String
            Get
                Dim middleName As String = _object.GetStringVal("MIDDLENAME")

                ' The middle name is included only when it is non-blank after trimming, so an
                ' empty middle name adds no extra space.
                If middleName.Trim.Length > 0 Then
                    Return _object.GetStringVal("FIRSTNAME") + " " + middleName + " " + _object.GetStringVal("LASTNAME")
                Else
                    Return _object.GetStringVal("FIRSTNAME") + " " + _object.GetStringVal("LASTNAME")
                End If
            End Get
        End Property

        Public ReadOnly Property FirstName As String
            Get
                Return _object.GetStringVal("FIRSTNAME")
            End Get
        End Property

        Public ReadOnly Property MiddleName As String
            Get
                Return _object.GetStringVal("MIDDLENAME")
            End Get
        End Property

        Public ReadOnly Property LastName As String
            Get
                Return _object.GetStringVal("LASTNAME")
            End Get
        End Property

        Public ReadOnly Property Nickname As String
            Get
                Return _object.GetStringVal("NICKNAME")
            End Get
        End Property

        ' Returns the open tables of the employee.
        Public ReadOnly Property OpenTables As AlohaIntTables
            Get
                Dim ot As AlohaIntTables
                Try
                    ' An enumeration error gives an empty collection, so the scans treat the
                    ' employee as having no open tables. ClosedTables and ClosedChecks follow the
                    ' same rule.
                    ot = New AlohaIntTables(_object.GetEnum(AlohaType.INTERNAL_EMP_OPEN_TABLES))
                Catch ex As Exception
                    ot = New AlohaIntTables(Nothing)
                End Try
                Return (ot)
            End Get
        End Property

        ' Returns closed tables of the employee.
        Public ReadOnly Property ClosedTables As AlohaIntTables
            Get
                Dim ct As AlohaIntTables
                Try
                    ct = New AlohaIntTables(_object.GetEnum(AlohaType.INTERNAL_EMP_CLOSED_TABLES))
                Catch ex As Exception
                    ct = New AlohaIntTables(Nothing)
                End Try
                Return (ct)
            End Get
        End Property

        ' Returns closed checks of the employee
        Public ReadOnly Property ClosedChecks As AlohaChecks
            Get
                Dim ct As AlohaChecks
                Try
                    ct = New AlohaChecks(_object.GetEnum(AlohaType.INTERNAL_EMP_CLOSED_CHECKS))
                Catch ex As Exception
                    ct = New AlohaChecks(Nothing)
                End Try
                Return (ct)
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Employee collection with the AlohaTerminals pattern. The scans in this class build it over
    ''' INTERNAL_EMPLOYEES, while AllEmployees builds it over FILE_EMP.
    ''' </summary>
    Public Class AlohaEmployees : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaEmployee

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True
                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaEmployee(_enum.First)
                    Else
                        _curObj = New AlohaEmployee(_enum.Next)
                    End If

                Catch ex As Exception
                    r = False
                End Try
                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class

#Region "           AlohaEntry object - based on the ENTRY"

    ''' <summary>
    ''' Wraps one entry of a check or promo. Entries form a tree by LEVEL, with level 0 as the main
    ''' item. Voidability, ordering and voiding are all derived from the TYPE, MODE and MOD_CODE
    ''' fields.
    ''' </summary>
    Public Class AlohaEntry : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub


        ' Return a unique immutable identifier for the current entry.
        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property

        Public ReadOnly Property Mod_String As String
            Get
                Return _object.GetStringVal("MOD_STRING")
            End Get
        End Property

        ' You can only VOID an entry the same emp put it in.
        Public ReadOnly Property Employee_Num As Integer
            Get
                Return _object.GetLongVal("EMP_NUMBER")
            End Get
        End Property


        ' The kitchen item name to display.
        Public ReadOnly Property DisplayName As String
            Get
                Return _object.GetStringVal("DISP_NAME")
            End Get
        End Property


        ' The number of items of the current entity.
        Public ReadOnly Property Quantity() As Byte
            Get
                ' Byte.Parse of the field: non-numeric text or a quantity above 255 throws.
                Return Byte.Parse(_object.GetStringVal("QUANTITY"))
            End Get
        End Property

        ''' <summary>
        ''' The entry types that GETCHECKDETAILS writes out: an item, and the root entry of a combo.
        ''' </summary>
        Public Enum popEntryType As Byte
            popEntTypeItem = EntryType.ET_ITEM
            popEntTypeComboRoot = 104
        End Enum

        ' The type of the entry (see EntryType).
        Public ReadOnly Property AlohaEntryType As Byte
            Get
                Return Byte.Parse(_object.GetStringVal("TYPE"))
            End Get
        End Property

        ''' <summary>
        ''' Reads the same TYPE field as AlohaEntryType, for use inside this class.
        ''' </summary>
        Private ReadOnly Property Type As Byte
            Get
                Return Byte.Parse(_object.GetStringVal("TYPE"))
            End Get
        End Property

        ' Only level-0 items and revenue items that are neither ordered nor voided
        Public ReadOnly Property CanBeVoided As Boolean
            Get
                ' Any read or parse error gives False. E.g. a level-0 item (TYPE 0) in mode 80
                ' with mod code 0 is neither ordered nor voided, so it can be voided. The same
                ' item in mode 0 is ordered and cannot be.
                Dim r As Boolean = False
                Try
                    Dim lvl As Byte = Level
                    If lvl = 0 Then
                        Select Case Type
                            Case EntryType.ET_ITEM, EntryType.ET_REVENUE_ITEM
                                r = Not (IsOrdered OrElse IsVoided)
                        End Select
                    End If
                Catch ex As Exception

                End Try

                Return (r)
            End Get
        End Property

        Public ReadOnly Property Price As Double
            Get
                Return _object.GetDoubleVal("PRICE")
            End Get
        End Property

        Public ReadOnly Property OPrice As Double
            Get
                Return _object.GetDoubleVal("OPRICE")
            End Get
        End Property

        Public ReadOnly Property DispPrice As String
            Get
                Return _object.GetStringVal("DISP_PRICE")
            End Get
        End Property

        ' The large name displayed on the screen
        Public ReadOnly Property DispLongName As String
            Get
                Return _object.GetStringVal("DISP_LONGNAME")
            End Get
        End Property

        Public ReadOnly Property IsItem As Boolean
            Get
                Return (Type = EntryType.ET_ITEM)
            End Get
        End Property

        Public ReadOnly Property IsRevenueItem As Boolean
            Get
                Return (Type = EntryType.ET_REVENUE_ITEM)
            End Get
        End Property


        ' The order mode of the entry
        Public ReadOnly Property Mode As Integer
            Get
                Return _object.GetLongVal("MODE")
            End Get
        End Property

        Public ReadOnly Property Item_Mod() As Integer
            Get
                ' The modification code for the entity.
                Return _object.GetLongVal("CHANGED")
            End Get
        End Property

        ' The seat used for the item.
        ' 0 seat: entry wasn't used
        ' 1.... seat number used
        Public ReadOnly Property Seat As Byte
            Get
                Dim seat1 As Byte = 0

                Try
                    seat1 = Byte.Parse(_object.GetStringVal("SEAT"))

                Catch ex As Exception

                End Try

                Return (seat1)
            End Get
        End Property


        ' Returns the time period of the entry
        Public ReadOnly Property Period As Integer
            Get
                Return (_object.GetLongVal("PERIOD"))
            End Get
        End Property


        ' An entry is ordered unless its mode is not-ordered, saved or held.
        Public ReadOnly Property IsOrdered() As Boolean
            Get
                ' Modes 80, 81 and 82 are not ordered; every other mode, 0 included, counts as
                ' ordered.
                Select Case Mode
                    Case OrderModeType.OM_HELD, OrderModeType.OM_SAVED, OrderModeType.OM_NOT_ORDERED
                        Return (False)
                    Case Else
                        Return (True)
                End Select
            End Get
        End Property


        ' An entry is voided when its mod code is deleted or printed-deleted.
        Public ReadOnly Property IsVoided() As Boolean
            Get
                ' Only mod codes 8 and 12 count as voided.
                Select Case ModCode
                    Case ModCodeType.MOD_DELETED, ModCodeType.MOD_PRINTED_DELETED
                        Return (True)
                    Case Else
                        Return (False)
                End Select
            End Get
        End Property

        ' The level of the entry within the check's entry tree.
        ' Level 0 - Main Item
        ' Level 1 - Item Modifiers and Condiments
        ' etc...
        Public ReadOnly Property Level() As Byte
            Get
                Return Byte.Parse(_object.GetStringVal("LEVEL"))
            End Get
        End Property

        Public ReadOnly Property ModCode() As Byte
            Get
                Return Byte.Parse(_object.GetStringVal("MOD_CODE"))
            End Get
        End Property

        Public ReadOnly Property ModCodeDescription As String
            Get
                Dim str As String = String.Empty

                ' Codes with no case, such as WITH, MESSAGE or DELETED, give an empty string.
                Select Case ModCode
                    Case ModCodeType.MOD_NO
                        str = "NO "
                    Case ModCodeType.MOD_EXTRA
                        str = "EXTRA "
                    Case ModCodeType.MOD_SIDE
                        str = "SIDE "
                    Case ModCodeType.MOD_NONE
                        str = "NONE "
                    Case ModCodeType.MOD_SUBSTITUTE
                        str = "SUB "
                    Case ModCodeType.MOD_FOR
                        str = "FOR "
                    Case ModCodeType.MOD_SUBSTITUE_EXTRA
                        str = "SUB EXTRA"
                    Case ModCodeType.MOD_SUBSTITUTE_SIDE
                        str = "SUB SIDE "
                    Case ModCodeType.MOD_LIGHT
                        str = "LIGHT "
                    Case ModCodeType.MOD_HEAVY
                        str = "HEAVY "
                    Case ModCodeType.MOD_ONLY
                        str = "ONLY "
                    Case ModCodeType.MOD_HALF
                        str = "HALF "
                    Case ModCodeType.MOD_QUARTER
                        str = "QUARTER "
                    Case ModCodeType.MOD_ADD
                        str = "ADD "
                End Select

                Return (str)
            End Get
        End Property

        ' This returns the menu item ID of the specified entry
        Public ReadOnly Property MenuItemID() As Integer
            Get
                ' DATA holds the menu item ID only for item and revenue entries; other types give
                ' -1.
                Select Case Type
                    Case EntryType.ET_ITEM, EntryType.ET_REVENUE_ITEM
                        Return _object.GetLongVal("DATA")
                    Case Else
                        Return (-1)
                End Select
            End Get
        End Property


        Public ReadOnly Property MenuItem As AlohaMenuItem
            Get
                Dim menuItem1 As AlohaMenuItem = Nothing
                ' The first object of the entry's item-data enumeration is wrapped; the result is
                ' Nothing when none is returned. Errors from GetEnum or First reach the caller.
                Dim ienums As IberLib53.IberEnum = _object.GetEnum(AlohaType.INTERNAL_ENTRIES_ITEM_DATA)

                If Not IsNothing(ienums) Then
                    Dim mii As IberLib53.IberObject = ienums.First

                    If Not IsNothing(ienums) Then
                        menuItem1 = New AlohaMenuItem(mii)
                    End If

                End If

                Return menuItem1
            End Get
        End Property


        ' Returns the time the entry was punched.
        Public ReadOnly Property Time() As DateTime
            Get
                Dim t As DateTime
                Try
                    ' A TIME that cannot be parsed falls back to INVALID_DATE, which equals the
                    ' base moment.
                    t = DateFromAlohaTime(Long.Parse(_object.GetStringVal("TIME")))
                Catch ex As Exception
                    t = INVALID_DATE
                End Try

                Return (t)
            End Get
        End Property

        ' If the entry has been split between guests at the table, 
        ' the Split field represents the guest number.
        Public ReadOnly Property Split() As Byte
            Get
                ' Byte.Parse: non-numeric text or a value above 255 throws.
                Return Byte.Parse(_object.GetStringVal("SPLIT"))
            End Get
        End Property

        ''' <summary>
        ''' Builds an ENTRY element. MOD_CODE is written only when above 0, and ITEMID only when
        ''' MenuItemID is above 0, so non-item entries (-1) carry no ITEMID. MOD_CODE_NEW always
        ''' carries the CHANGED field.
        ''' </summary>
        Public Function ToXml(ByVal xdoc As System.Xml.XmlDocument) As System.Xml.XmlElement
            Dim itemId As Integer
            Dim e As System.Xml.XmlElement = xdoc.CreateElement("ENTRY")
            e.SetAttribute("ID", Me.ID.ToString)
            e.SetAttribute("ENTRYTYPE", Me.Type.ToString)
            e.SetAttribute("ORDERMODE", Me.Mode.ToString)
            e.SetAttribute("QUANTITY", Me.Quantity.ToString)
            e.SetAttribute("PRICE", Me.Price.ToString)
            e.SetAttribute("MODCODEDESC", Me.ModCodeDescription.ToString)
            e.SetAttribute("OPRICE", Me.OPrice.ToString)
            e.SetAttribute("DISP_PRICE", Me.DispPrice.ToString)

            e.SetAttribute("MOD_CODE_NEW", Me.Item_Mod.ToString)
            If Me.ModCode > 0 Then e.SetAttribute("MOD_CODE", Me.ModCode.ToString)
            e.SetAttribute("DISP_NAME", Me.DisplayName)
            itemId = Me.MenuItemID()
            If itemId > 0 Then e.SetAttribute("ITEMID", itemId.ToString)
            Return (e)
        End Function

        ''' <summary>
        ''' Reads every field, so any field that fails to parse (Quantity, Level, ModCode, Split)
        ''' makes ToString throw, while Time falls back instead.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim s As StringBuilder = New StringBuilder
            s.AppendFormat("ID = {0},", Me.ID)
            s.AppendFormat("ENTRYTYPE = {0},", Me.Type)
            s.AppendFormat("ORDERMODE = {0},", Me.Mode)
            s.AppendFormat("QUANTITY = {0},", Me.Quantity)
            s.AppendFormat("PRICE = {0},", Me.Price)
            s.AppendFormat("OPRICE = {0},", Me.OPrice)
            s.AppendFormat("DISP_PRICE = {0},", Me.DispPrice)
            s.AppendFormat("LEVEL = {0},", Me.Level)
            s.AppendFormat("MOD_CODE = {0},", Me.ModCode)
            s.AppendFormat("TIME = {0},", Me.Time.ToString("MM/dd/yyyy hh:mm:ss"))
            s.AppendFormat("MenuItemID = {0},", Me.MenuItemID())
            s.AppendFormat("Split = {0},", Me.Split)
            s.AppendFormat("NAME = {0}", Me.DisplayName)
            s.AppendFormat("NAME = {0}", Mod_String)
            Return (s.ToString)
        End Function

        ''' <summary>
        ''' Same as the check version, but keyed by the entry object type and this entry's ID.
        ''' </summary>
        Public Sub SetCustomAttribute(ByVal aAttribute As String, ByVal aValue As String)
            Dim f As IberLib53.IIberFuncs6 = New IberLib53.IberFuncsClass
            f.SetObjectAttribute(AlohaType.INTERNAL_CHECKS_ENTRIES, ID, aAttribute, aValue)
        End Sub

        Public Function GetCustomAttribute(ByVal aAttribute As String) As String
            Dim f As IberLib53.IIberFuncs6 = New IberLib53.IberFuncsClass
            Return (f.GetObjectAttribute(AlohaType.INTERNAL_CHECKS_ENTRIES, ID, aAttribute))
        End Function
    End Class

    ''' <summary>
    ''' Entry collection with the AlohaTerminals pattern, used both for a check's entries and for a
    ''' promo's items.
    ''' </summary>
    Public Class AlohaEntries : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaEntry

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return Me
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum

        End Sub


        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True

                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaEntry(_enum.First)
                    Else
                        _curObj = New AlohaEntry(_enum.Next)
                    End If

                Catch ex As Exception
                    r = False
                End Try

                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class

#End Region

    ' An AlohaMenuItem represents an entry in the MENU file (generally speaking)
    Public Class AlohaMenuItem : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return (_object.GetLongVal("ID"))
            End Get
        End Property

        Public ReadOnly Property LongName As String
            Get
                Return (_object.GetStringVal("LONGNAME"))
            End Get
        End Property

        ' Returns the menu priority of the menu item.  
        Public ReadOnly Property Priority() As Byte
            Get
                ' CByte of the long field: a priority above 255 or below 0 throws.
                Return CByte(_object.GetLongVal("PRIORITY"))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Menu item collection with the AlohaTerminals pattern.
    ''' </summary>
    Public Class AlohaMenuItems : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaMenuItem
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True

                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaMenuItem(_enum.First)
                    Else
                        _curObj = New AlohaMenuItem(_enum.Next)
                    End If

                Catch ex As Exception
                    r = False
                End Try

                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class


    ' Current/Local State of the workstation
    Public Class AlohaLocalState : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property NewOrderID() As Integer
            Get
                Return _object.GetLongVal("NEWORDER")
            End Get
        End Property

        ' Returns the unique terminal ID number 
        ' of the current local workstation.
        Public ReadOnly Property TerminalID() As Integer
            Get
                ' LocalTerminalID reads this value once and caches it in the outer instance.
                Return _object.GetLongVal("TERMINAL_ID")
            End Get
        End Property

        ' Returns the terminal number of the 
        ' current local workstation.
        ' Do not use this number as a unique identifier.
        Public ReadOnly Property TerminalNumber() As Integer
            Get
                Return _object.GetLongVal("TERMINAL_NUM")
            End Get
        End Property

        Public ReadOnly Property CurrentCheckID() As Integer
            Get
                Return _object.GetLongVal("CURRENT_CHECK_ID")
            End Get
        End Property

        Public ReadOnly Property CurrentEntryID() As Integer
            Get
                Return _object.GetLongVal("CURRENT_ENTRY_ID")
            End Get
        End Property

        ' Returns the number of items to display on the screen
        Public ReadOnly Property ItemCount() As Integer
            Get
                Return _object.GetLongVal("ITEM_COUNT")
            End Get
        End Property

        ' Returns the current itemlist of the workstation
        Public ReadOnly Property ItemInfos As AlohaItemInfos
            Get
                Dim [eNum] As AlohaItemInfos = Nothing
                Try
                    ' An enumeration error gives an empty collection instead of an exception.
                    [eNum] = New AlohaItemInfos(_object.GetEnum(AlohaType.INTERNAL_LOCALSTATE_ITEMINFOS))
                Catch ex As Exception
                    [eNum] = New AlohaItemInfos(Nothing)
                End Try
                Return ([eNum])
            End Get
        End Property


    End Class

    Public Class AlohaOrderMode : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _object.GetStringVal("NAME")
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Order mode collection with the AlohaTerminals pattern.
    ''' </summary>
    Public Class AlohaOrderModes : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaOrderMode
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True

                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaOrderMode(_enum.First)
                    Else
                        _curObj = New AlohaOrderMode(_enum.Next)
                    End If

                Catch ex As Exception
                    r = False
                End Try

                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class

    ' An AlohaComp object represents a comp on a check
    Public Class AlohaComp : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property

        Public ReadOnly Property Amount As Decimal
            Get
                ' CDec of the double field. Amount on promos and payments is converted the same
                ' way.
                Return CDec(_object.GetDoubleVal("AMOUNT"))
            End Get
        End Property

        Public ReadOnly Property CompID As Integer
            Get
                Return _object.GetLongVal("COMPTYPE_ID")
            End Get
        End Property


        ' Returns the number of Items covered by the
        ' Specified comp.
        Public ReadOnly Property CompUnit As String
            Get
                ' Read as a string from Num_Items and written to XML as COMPTYPE_Number.
                Return _object.GetStringVal("Num_Items")
            End Get
        End Property

        Public ReadOnly Property CompName As String
            Get
                Return _object.GetStringVal("Name")
            End Get
        End Property


        Public Function ToXml(ByVal xdoc As System.Xml.XmlDocument) As System.Xml.XmlElement
            Dim e As System.Xml.XmlElement = xdoc.CreateElement("COMP")
            e.SetAttribute("ID", Me.ID.ToString)
            e.SetAttribute("AMOUNT", Me.Amount.ToString)
            e.SetAttribute("COMPTYPE_ID", Me.CompID.ToString)
            e.SetAttribute("COMPTYPE_Number", Me.CompUnit.ToString)
            e.SetAttribute("COMPTYPE_Name", Me.CompName.ToString)
            Return (e)
        End Function

    End Class

    ''' <summary>
    ''' Comp collection with the AlohaTerminals pattern.
    ''' </summary>
    Public Class AlohaComps : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaComp
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True

                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaComp(_enum.First)
                    Else
                        _curObj = New AlohaComp(_enum.Next)
                    End If

                Catch ex As Exception
                    r = False
                End Try

                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class

    ' An AlohaPromo object represents a promo on a check
    Public Class AlohaPromo : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property

        Public ReadOnly Property PromoID As Integer
            Get
                Return _object.GetLongVal("PROMOTION_ID")
            End Get
        End Property

        Public ReadOnly Property Amount As Decimal
            Get
                Return CDec(_object.GetDoubleVal("AMOUNT"))
            End Get
        End Property

        Public ReadOnly Property Nr As Decimal
            Get
                Return CDec(_object.GetDoubleVal("NR"))
            End Get
        End Property

        Public ReadOnly Property Original As Decimal
            Get
                Return CDec(_object.GetDoubleVal("ORIGINAL"))
            End Get
        End Property

        Public ReadOnly Property Ident As String
            Get
                Return _object.GetStringVal("IDENT")
            End Get
        End Property

        Public ReadOnly Property NumItems As Integer
            Get
                Return (_object.GetLongVal("NUM_ITEMS"))
            End Get
        End Property


        Public ReadOnly Property Entries As AlohaEntries
            Get
                Dim ent As AlohaEntries = Nothing
                Try
                    ent = New AlohaEntries(_object.GetEnum(AlohaType.INTERNAL_PROMOS_ITEMS))
                Catch ex As Exception
                    ent = New AlohaEntries(Nothing)
                End Try
                Return (ent)
            End Get
        End Property

        ''' <summary>
        ''' Entries always returns a collection, so ENTRIES is always set. It holds the comma-joined
        ''' IDs of the promo's items, e.g. "7,9", or an empty string when there are none.
        ''' </summary>
        Public Function ToXml(ByVal xdoc As System.Xml.XmlDocument) As System.Xml.XmlElement
            Dim e As System.Xml.XmlElement = xdoc.CreateElement("PROMO")

            e.SetAttribute("ID", Me.ID.ToString)
            e.SetAttribute("PROMOTION_ID", Me.PromoID.ToString)
            e.SetAttribute("AMOUNT", Me.Amount.ToString)

            Dim promoEntries As AlohaEntries = Me.Entries

            If promoEntries IsNot Nothing Then
                Dim b As StringBuilder = New StringBuilder

                For Each entry As AlohaInterface.AlohaEntry In promoEntries
                    If b.Length > 0 Then b.Append(",")
                    b.Append(entry.ID)
                Next

                e.SetAttribute("ENTRIES", b.ToString)
            End If

            Return (e)
        End Function

        Public Overrides Function ToString() As String
            Dim s As StringBuilder = New StringBuilder
            s.AppendFormat("ID = {0},", Me.ID)
            s.AppendFormat("PROMOID = {0},", Me.PromoID)
            s.AppendFormat("IDENT = {0},", Me.Ident)
            s.AppendFormat("NUM_ITEMS = {0},", Me.NumItems)
            s.AppendFormat("AMOUNT = {0},", Me.Amount)
            s.AppendFormat("ORIGINAL = {0},", Me.Original)
            s.AppendFormat("NR = {0},", Me.Nr)
            s.AppendFormat("ENTRIES: ")

            ' Entries builds a fresh collection here, so this loop starts at the first item even
            ' after ToXml has read them.
            For Each entry As AlohaInterface.AlohaEntry In Me.Entries
                s.AppendFormat("ID = {0},", entry.ID)
            Next

            Return (s.ToString)
        End Function

    End Class

    ''' <summary>
    ''' Promo collection with the AlohaTerminals pattern.
    ''' </summary>
    Public Class AlohaPromos : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaPromo
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True

                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaPromo(_enum.First)
                    Else
                        _curObj = New AlohaPromo(_enum.Next)
                    End If

                Catch ex As Exception
                    r = False
                End Try

                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class

    Public Class AlohaItemInfo : Implements IDisposable

        ' An entry of the internal menu items list
        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property


        Private ReadOnly Property Type As Byte
            Get
                Return Byte.Parse(_object.GetStringVal("TYPE"))
            End Get
        End Property

        Public ReadOnly Property IsItem As Boolean
            Get
                Return (Type = EntryType.ET_ITEM)
            End Get
        End Property

        Public ReadOnly Property IsRevenueItem As Boolean
            Get
                Return (Type = EntryType.ET_REVENUE_ITEM)
            End Get
        End Property

        Public ReadOnly Property ModCode() As Byte
            Get
                Return Byte.Parse(_object.GetStringVal("MOD_CODE"))
            End Get
        End Property

        Default Public ReadOnly Property ByteVal(ByVal aID As String) As Byte
            Get
                ' A default property, so info("FIELD") parses that field as a Byte and throws on
                ' non-numeric text or values above 255. LongVal, DoubleVal and StringVal read any
                ' field by name without conversion.
                Return Byte.Parse(_object.GetStringVal(aID))
            End Get
        End Property

        Public ReadOnly Property LongVal(ByVal aID As String) As Integer
            Get
                Return (_object.GetLongVal(aID))
            End Get
        End Property

        Public ReadOnly Property DoubleVal(ByVal aID As String) As Double
            Get
                Return (_object.GetDoubleVal(aID))
            End Get
        End Property

        Public ReadOnly Property StringVal(ByVal aID As String) As String
            Get
                Return (_object.GetStringVal(aID))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Item info collection with the AlohaTerminals pattern, returned by AlohaLocalState.ItemInfos.
    ''' </summary>
    Public Class AlohaItemInfos : Implements IEnumerator, IEnumerable, IDisposable


        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaItemInfo
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True

                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaItemInfo(_enum.First)
                    Else
                        _curObj = New AlohaItemInfo(_enum.Next)
                    End If

                Catch ex As Exception
                    r = False
                End Try

                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class


    ' An AlohaPayment object represents a payment on a check
    Public Class AlohaPayment : Implements IDisposable

        Private _object As IberLib53.IberObject

        Friend Sub New(ByVal sourceObject As IberLib53.IberObject)
            _object = sourceObject
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_object) Then _object = Nothing
        End Sub

        Public ReadOnly Property ID As Integer
            Get
                Return _object.GetLongVal("ID")
            End Get
        End Property

        Public ReadOnly Property Amount As Decimal
            Get
                Return CDec(_object.GetDoubleVal("AMOUNT"))
            End Get
        End Property

        Public ReadOnly Property Tip As Decimal
            Get
                Return CDec(_object.GetDoubleVal("TIP"))
            End Get
        End Property

        Public ReadOnly Property TenderID As Integer
            Get
                Return _object.GetLongVal("TENDER_ID")
            End Get
        End Property

        Public ReadOnly Property Ident As String
            Get
                Return _object.GetStringVal("IDENT")
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _object.GetStringVal("NAME")
            End Get
        End Property

        Public ReadOnly Property Timestamp As Long
            Get
                ' The raw TIME value as stored, not converted through the base moment; ToXml
                ' writes it unchanged.
                Return _object.GetLongVal("TIME")
            End Get
        End Property

        Public ReadOnly Property Complete As Integer
            Get
                Return _object.GetLongVal("COMPLETE")
            End Get
        End Property

        Public ReadOnly Property Settled As Integer
            Get
                Return _object.GetLongVal("SETTLED")
            End Get
        End Property

        Public ReadOnly Property TermID As Integer
            Get
                Return _object.GetLongVal("TERMID")
            End Get
        End Property

        Public Function ToXml(ByVal xdoc As System.Xml.XmlDocument) As System.Xml.XmlElement
            Dim e As System.Xml.XmlElement = xdoc.CreateElement("PAYMENT")
            e.SetAttribute("ID", Me.ID.ToString)
            e.SetAttribute("AMOUNT", Me.Amount.ToString)
            e.SetAttribute("TENDERID", Me.TenderID.ToString)
            e.SetAttribute("TIP", Me.Tip.ToString)
            e.SetAttribute("IDENT", Me.Ident.ToString)
            e.SetAttribute("NAME", Me.Name.ToString)
            e.SetAttribute("TIME", Me.Timestamp.ToString)
            e.SetAttribute("COMPLETE", Me.Complete.ToString)
            e.SetAttribute("SETTLED", Me.Settled.ToString)
            e.SetAttribute("TERMID", Me.TermID.ToString)
            Return (e)
        End Function

    End Class

    ''' <summary>
    ''' Payment collection with the AlohaTerminals pattern.
    ''' </summary>
    Public Class AlohaPayments : Implements IEnumerator, IEnumerable, IDisposable

        Private _enum As IberLib53.IberEnum
        Private _curObj As AlohaPayment
        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return (Me)
        End Function

        Friend Sub New(ByVal sourceEnum As IberLib53.IberEnum)
            _curObj = Nothing
            _enum = sourceEnum
        End Sub

        Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
            Get
                Return (_curObj)
            End Get
        End Property

        Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
            If IsNothing(_enum) Then
                Return (False)
            Else
                Dim r As Boolean = True

                Try
                    If IsNothing(_curObj) Then
                        _curObj = New AlohaPayment(_enum.First)
                    Else
                        _curObj = New AlohaPayment(_enum.Next)
                    End If

                Catch ex As Exception
                    r = False
                End Try

                Return (r)
            End If
        End Function

        Public Sub Reset() Implements System.Collections.IEnumerator.Reset
            ' Go back to the first row
            _curObj = Nothing
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(_curObj) Then _curObj = Nothing
            If Not IsNothing(_enum) Then _enum = Nothing
        End Sub

    End Class

#End Region

End Class
