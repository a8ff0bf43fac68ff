' Reads Events.cfg from the Aloha data path and turns its menu and price-change commands into
' clsMenuEvent entries in gloMenuEvents. Section headers set the period that every following
' command line inherits until the next header; each command line gives an effective time, a
' command word and an ID. gloPriceChangeID is overwritten by each event, so afterwards it holds
' the value from the last one.
Option Strict Off
Option Explicit On
Imports System
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO.FileSystem

Module modEventFileProcessor

    ''' <summary>
    ''' Filled by loadMenuEvents in file order; entries are only ever added here, never cleared.
    ''' </summary>
    Public gloMenuEvents As New Collection

    Public Function loadMenuEvents() As Boolean

        Dim step_number As Short
        Dim eventFilePath As String
        Dim command As String
        Dim thisLine As String
        Dim periodCategory As String = ""
        Dim cmdArgs() As String
        Dim command2 As String

        Dim thisMenuEvent As clsMenuEvent
        loadMenuEvents = True

        On Error GoTo hell

        step_number = 1
        ' gloDatabasePath is joined directly with the file name, so it must end with a path
        ' separator.
        eventFilePath = gloDatabasePath & "Events.cfg"

        On Error GoTo bye

        ' Only the open runs under the bye handler, so a missing file is logged as a warning with
        ' its path; later errors go to hell, which closes the file and stops reading, keeping the
        ' events already added.
        FileOpen(1, eventFilePath, OpenMode.Input)

        On Error GoTo hell

        Dim thisMenuID As Integer
        Dim thisPriceChange As Integer
        Dim validEvent As Boolean
        Dim command1 As String
        While Not EOF(1)
            validEvent = False
            thisMenuID = 0
            thisPriceChange = 0
            thisLine = LineInput(1)
            command = Trim(UCase(thisLine))
            step_number = 2
            ' Headers are matched on the trimmed, upper-cased line; weekday numbers run from 0 for
            ' Sunday and month numbers from 0 for January.
            Select Case command
                Case "[DAILY]"
                    periodCategory = "DAILY"
                Case "[WEEKDAY.0]"
                    periodCategory = "SUNDAY"
                Case "[WEEKDAY.1]"
                    periodCategory = "MONDAY"
                Case "[WEEKDAY.2]"
                    periodCategory = "TUESDAY"
                Case "[WEEKDAY.3]"
                    periodCategory = "WEDNESDAY"
                Case "[WEEKDAY.4]"
                    periodCategory = "THURSDAY"
                Case "[WEEKDAY.5]"
                    periodCategory = "FRIDAY"
                Case "[WEEKDAY.6]"
                    periodCategory = "SATURDAY"
                Case "[MONTH.0]"
                    periodCategory = "JANUARY"
                Case "[MONTH.1]"
                    periodCategory = "FEBRUARY"
                Case "[MONTH.2]"
                    periodCategory = "MARCH"
                Case "[MONTH.3]"
                    periodCategory = "APRIL"
                Case "[MONTH.4]"
                    periodCategory = "MAY"
                Case "[MONTH.5]"
                    periodCategory = "JUNE"
                Case "[MONTH.6]"
                    periodCategory = "JULY"
                Case "[MONTH.7]"
                    periodCategory = "AUGUST"
                Case "[MONTH.8]"
                    periodCategory = "SEPTEMBER"
                Case "[MONTH.9]"
                    periodCategory = "OCTOBER"
                Case "[MONTH.10]"
                    periodCategory = "NOVEMBER"
                Case "[MONTH.11]"
                    periodCategory = "DECEMBER"
            End Select
            step_number = 3

            command2 = ""

            If Len(Trim(thisLine)) = 0 Then
                GoTo nextevent
            End If

            ' Tokens come from the untrimmed line split on single spaces, so extra spaces shift
            ' token positions; a header line yields one token and so no command.
            cmdArgs = Split(thisLine, " ")

            command1 = cmdArgs(0)
            If UBound(cmdArgs) > 0 Then
                command2 = UCase(Trim(cmdArgs(1)))
            End If

            ' For example, "0800 SETMENUGROUP 1 4" gives time 0800 and menu 4, while "0800
            ' SETSERVERMENU 4" takes the menu from the third token. A missing or non-numeric ID
            ' raises an error that ends the read.
            Select Case command2
                Case "SETMENUGROUP"
                    thisMenuID = cmdArgs(3)
                    validEvent = True
                Case "SETMENUBYTERMINALANDJOBCODE"
                    thisMenuID = cmdArgs(3)
                    validEvent = True
                Case "SETSERVERMENU"
                    thisMenuID = cmdArgs(2)
                    validEvent = True
                Case "SETBARMENU"
                    thisMenuID = cmdArgs(2)
                    validEvent = True
                Case "SETCASHIERMENU"
                    thisMenuID = cmdArgs(2)
                    validEvent = True
                Case "SETPRICECHANGE"
                    thisPriceChange = cmdArgs(2)
                    validEvent = True
            End Select

            step_number = 4

            If validEvent Then
                thisMenuEvent = New clsMenuEvent
                thisMenuEvent.EffectivePeriod = periodCategory
                thisMenuEvent.EffectiveTime = command1
                thisMenuEvent.MenuID = thisMenuID
                thisMenuEvent.PriceChangeID = thisPriceChange
                ' Menu events set it too, to 0, so it keeps a price change ID only if the last
                ' valid event is SETPRICECHANGE.
                gloPriceChangeID = thisPriceChange
                gloMenuEvents.Add(thisMenuEvent)
            End If
nextevent:
        End While

        FileClose(1)

        Exit Function
hell:
        FileClose(1)
        Exit Function
bye:
        Dim errmsg As String
        errmsg = Err.Description & "; FILE:" & eventFilePath
        WriteEvent(errmsg, LogTypes.EVENTLOG_WARNING)

    End Function

End Module
