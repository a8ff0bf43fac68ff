' Routes messages to the log4net logger that frmMain_Load stores in LOGGER, mapping the three
' LogTypes values to the error, warning and info levels.
Option Strict Off
Option Explicit On

Imports System.Diagnostics
Imports log4net

Module modEventLogFuncs

    Public LOGGER As ILog  'logging class of interest, replacing old Eventlog class



    Enum LogTypes
        EVENTLOG_ERROR = &H1
        EVENTLOG_WARNING = &H2
        EVENTLOG_INFORMATION = &H4
    End Enum

    ''' <summary>
    ''' Any other value is dropped without logging.
    ''' </summary>
    Sub LogEvent(ByVal evtString As String, ByRef logType As LogTypes)
        If logType = LogTypes.EVENTLOG_ERROR Then
            LOGGER.Error(evtString)
        ElseIf logType = LogTypes.EVENTLOG_INFORMATION Then
            LOGGER.Info(evtString)
        ElseIf logType = LogTypes.EVENTLOG_WARNING Then
            LOGGER.Warn(evtString)
        Else
            'do nothing
        End If
    End Sub
    ''' <summary>
    ''' Defaults to error level, so WriteEvent(msg) with no type logs as an error.
    ''' </summary>
    Public Sub WriteEvent(ByRef msg As String, Optional ByRef logType As modEventLogFuncs.LogTypes = LogTypes.EVENTLOG_ERROR)
        Call modEventLogFuncs.LogEvent(msg, logType)
    End Sub

End Module
