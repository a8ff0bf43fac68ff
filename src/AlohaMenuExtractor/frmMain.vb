' Parses the command-line switches into shared global settings, then drives one extraction run
' from the form's Load event. frmMain_Load sets up log4net first, then calls getCmdLineArgs, then
' points the INI and database settings at the Aloha path, then opens the ADO connection and calls
' buildmenu, so each step relies on globals set by the one before. In silent mode the process ends
' after logging the output file; otherwise the form shows the path. An error anywhere in Load is
' logged with the last step number reached.
Option Strict Off
Option Explicit On

Imports log4net
Imports log4net.Config


Friend Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown in a message box when the command line holds /?; the process then ends.
    ''' </summary>
    Const conArgumentList As String = "ARGUMENTS: /S (Opt. Silent Mode) /SUBMENUFILTER (Opt. Sub Menu Filter) /MENUFILTER (Opt. Menu Filter) /CATFILTER (Opt. Category Filter) /ASSUBMENU (Treat Categories as SubMenus) /XMLPATH (Opt. Output File Path) /ALOHAPATH (Aloha NewData Path) /USEPRICECHANGES (Opt. Price Change IDs to Use) /USEPRICELVLASITEMPRICE (Opt. Use Price Level as Item Price) /IGNOREBLANKSHORTDESC (opt. Ignore items with Blank short desc) /SUBMENUOVERRIDEITEM Y (Submenu price overrides item price) /TAXRATE .XX (set tax rate). Example: /S /SUBMENUFILTER 1,2,3 /XMLPATH C:\MyDir\ /ALOHAPATH C:\Aloha\NewData\ "

    ''' <summary>
    ''' Each piece between switch marks is split on single spaces: the first word names the switch,
    ''' matched without regard to case, and for most switches the value is only the second word, so
    ''' "/ALOHAPATH C:\Aloha Data\" gives "C:\Aloha". A piece that yields a single word is tested
    ''' only against "?", so a flag such as /S counts only when a space follows it.
    ''' </summary>
    Public Sub getCmdLineArgs()
        Dim thisArray() As String
        Dim idx As Short
        ' Where paths begin with "/" as well, a "/" starts a switch only at the start of a word that
        ' holds no other "/", so "/XMLFULLPATH /tmp/menu.xml" keeps its path.
        thisArray = If(IO.Path.DirectorySeparatorChar = "/"c, System.Text.RegularExpressions.Regex.Split(Command(), "(?<=^|\s)/(?=[^/\s]*(?:\s|$))"), Split(Command(), "/"))

        If UBound(thisArray) < 0 Then
            End
        End If

        For idx = LBound(thisArray) To UBound(thisArray)
            Dim thisCmd() As String
            thisCmd = Split(thisArray(idx), " ")

            If UBound(thisCmd) > 0 Then
                If StrComp(thisCmd(0), "S", CompareMethod.Text) = 0 Then
                    gloSilentMode = True
                End If
                If StrComp(thisCmd(0), "CATFILTER", CompareMethod.Text) = 0 Then
                    gloCatFilter = thisCmd(1)
                    filterCount = filterCount + 1
                End If
                If StrComp(thisCmd(0), "MENUFILTER", CompareMethod.Text) = 0 Then
                    gloMenuFilter = thisCmd(1)
                    filterCount = filterCount + 1
                End If
                If StrComp(thisCmd(0), "ASSUBMENU", CompareMethod.Text) = 0 Then
                    gloAsSubMenu = True
                End If
                If StrComp(thisCmd(0), "SUBMENUOVERRIDEITEM", CompareMethod.Text) = 0 Then
                    ' Any value after the switch is ignored; the switch being present is enough to
                    ' set the flag.
                    gloOverRideItemPriceWithSubMenuPrice = True
                End If
                If StrComp(thisCmd(0), "SUBMENUFILTER", CompareMethod.Text) = 0 Then
                    gloSubMenuFilter = thisCmd(1)
                    filterCount = filterCount + 1
                End If
                If StrComp(thisCmd(0), "XMLPATH", CompareMethod.Text) = 0 Then
                    ' Takes everything after the first space, so the path may contain spaces. For
                    ' example, the piece "XMLPATH C:\My Dir\ " yields "C:\My Dir\", the space before
                    ' the next switch dropped. On Windows a path cannot contain "/" because the line was split on it.
                    Dim str As String = thisArray(idx)
                    Dim thispath As String = str.Substring(str.IndexOf(" ") + 1)
                    gloXMLOutputPath = thispath.TrimEnd()
                End If
                If StrComp(thisCmd(0), "XMLFULLPATH", CompareMethod.Text) = 0 Then
                    Dim str As String = thisArray(idx)
                    Dim thispath As String = str.Substring(str.IndexOf(" ") + 1)
                    ' The space before the next switch is dropped, as Windows drops it from a file name.
                    gloXMLFullOutputPath = thispath.TrimEnd()
                End If
                If StrComp(thisCmd(0), "ALOHAPATH", CompareMethod.Text) = 0 Then
                    gloDatabasePath = thisCmd(1)
                End If
                If StrComp(thisCmd(0), "SUBSCRIBERID", CompareMethod.Text) = 0 Then
                    gloSubscriberID = thisCmd(1)
                End If
                If StrComp(thisCmd(0), "LOCATIONID", CompareMethod.Text) = 0 Then
                    gloLocationID = thisCmd(1)
                End If
                If StrComp(thisCmd(0), "TAXRATE", CompareMethod.Text) = 0 Then
                    gloTaxRate = thisCmd(1)
                End If
                If StrComp(thisCmd(0), "USEPRICELVLASITEMPRICE", CompareMethod.Text) = 0 Then
                    gloUsePriceLevelsAsItemPrice = True
                End If
                If StrComp(thisCmd(0), "IGNOREBLANKSHORTDESC", CompareMethod.Text) = 0 Then
                    gloIgnoreItemsWithNoShortDesc = True
                End If
                If StrComp(thisCmd(0), "USEPRICECHANGES", CompareMethod.Text) = 0 Then
                    ' gloPriceChangeIDs is read by InPriceChangeFilter as either ALL or a
                    ' comma-separated list of IDs.
                    gloUseCorpPriceChanges = True
                    gloPriceChangeIDs = thisCmd(1)
                End If
                If StrComp(thisCmd(0), "OTHERDESC", CompareMethod.Text) = 0 Then
                    gloBOHNAME = thisCmd(1).Trim
                End If
            Else
                If StrComp(thisArray(idx), "?", CompareMethod.Text) = 0 Then
                    MsgBox(conArgumentList, MsgBoxStyle.OkOnly, "ALOHA MENU EXTRACTOR COMMAND LINE ARGUMENTS")
                    End
                End If
            End If
        Next

        ' For example, "/MENUFILTER 1 /CATFILTER 2" leaves filterCount at 2, so the run is logged
        ' as invalid and ends; giving the same filter switch twice also counts twice.
        If filterCount > 1 Then
            Dim logmsg As String = "Invalid Command Options."
            WriteEvent(logmsg)
            End
        End If
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        End
    End Sub

    Public Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo bye

        XmlConfigurator.Configure() 'attempt to configure log4net based on doc 'local config
        ' LOGGER must be set before the first WriteEvent call, because LogEvent writes through it.
        LOGGER = LogManager.GetLogger("AlohaMenuExtractor")

        gloDebug = False

        Dim msg As String = "Starting with command line:" & Command()
        Call WriteEvent(msg, LogTypes.EVENTLOG_INFORMATION)

        ' step_number records the last stage reached for the error message; an error inside
        ' getCmdLineArgs reports step 0 and one inside buildmenu reports step 5.
        Dim step_number As Short

        Call getCmdLineArgs()

        step_number = 1

        ' ALOHAPATH has to be parsed before this, since the INI location is taken from it.
        iniFilePath = gloDatabasePath
        iniFileName = "ALOHA.INI"

        gloModifiersUsed = False
        gloPriceLevelsUsed = False ' always set to FALSE (cannot determine from Aloha)

        step_number = 2
        If gloDebug Then
            msg = "DB Path:" & gloDatabasePath
            WriteEvent(msg, LogTypes.EVENTLOG_ERROR)
        End If
        Call setConnectionPath(gloDatabasePath)
        step_number = 3
        gloConnLTT = New ADODB.Connection

        step_number = 4
        ' loadCorpPriceChanges reads the PCID table over this connection, so it must be open
        ' before buildmenu runs.
        gloConnLTT.Open(gloLTTConnStr)

        step_number = 5
        Call buildmenu()

        ' Silent mode ends the process right after logging; otherwise the form stays open with the
        ' timestamped output path until Close is clicked.
        If gloSilentMode Then
            msg = "CREATED MENU FILE AT: " & gloOutputFileName
            Call WriteEvent(msg, LogTypes.EVENTLOG_INFORMATION)
            End
        Else
            lblOutputPath.Text = Now & ": CREATED MENU FILE AT: " & gloOutputFileName
            Me.Show()
        End If
        Exit Sub

' Reached from any failing statement in Load; the error is logged and the handler returns,
' skipping the remaining steps.
bye:
        Dim errmsg As String = "form_load: step:" & CStr(step_number) & "; " & Err.Description
        WriteEvent(errmsg, LogTypes.EVENTLOG_ERROR)
    End Sub

    Private Sub lblOutputPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblOutputPath.Click

    End Sub
End Class
