Module Constants
    '-- TimeOuts
    Public Const conTimeBetweenAlohaEntries As Integer = 0     '-- number of milliseconds to wait between entering each item (per Aloha)
    Public Const conTimeBetweenPaymentStatusChecks As Integer = 10     '-- number of milliseconds to wait between payment status checks
    ''' <summary>
    ''' With conMaxAttemptsToLogin this bounds login retries to roughly 20 × 15 s = 300 s of
    ''' waiting.
    ''' </summary>
    Public Const conTimeToWaitBetweenLoginAttempts As Integer = 15000 '-- 15 seconds between each failed login attempt
    Public Const conMaxAttemptsToLogin As Integer = 20  '-- max number of times to attempt to login if credentials fail.

    '-- INI Sections
    Public Const conAlohaIntSection As String = "ALOHAINT"
    Public Const conGenSection As String = "GENERAL"
    Public Const POSORDERBRIDGE_SECTION As String = "POSORDERBRIDGE"
    ''' <summary>
    ''' Same value as conAlohaIntSection, so both names read the same INI section.
    ''' </summary>
    Public Const conPOSIntSection As String = "ALOHAINT"


    '-- Local settings file and cmd directories
    Public Const conMenuExtractorPgm As String = "AlohaMenuExtractor.exe"
    ''' <summary>
    ''' Mod or message text that itself contains "%" cannot be told apart from this separator.
    ''' </summary>
    Public Const conModMsgDelimiter As String = "%" 'this is the bad (character ascii 37) to use between mod and msg text when passing to POS.

    '-- Constants for Aloha "API" Calls
    Public Const INTERNAL_EMPLOYEES As Integer = 500
    Public Const INTERNAL_LOCALSTATE As Integer = 720
    Public Const INTERNAL_LOCALSTATE_CUR_CHECK As Integer = 722
    Public Const INTERNAL_LOCALSTATE_CUR_TABLE As Integer = 728
    Public Const INTERNAL_LOCALSTATE_CUR_EMP As Integer = 723
    Public Const INTERNAL_TABLES As Integer = 520
    Public Const INTERNAL_CHECKS As Integer = 540
    Public Const INTERNAL_CHECKS_ENTRIES As Integer = 542
    Public Const INTERNAL_ENTRIES As Integer = 560
    Public Const INTERNAL_ENTRIES_ITEM_DATA As Integer = 562
    Public Const FILE_PRO As Integer = 21
    Public Const FILE_CMP As Integer = 5
    Public Const INTERNAL_CHECKS_TIPPABLE_EMP As Integer = 541
    Public Const INTERNAL_CHECKS_COMPS As Integer = 545
    Public Const INTERNAL_CHECKS_PROMOS As Integer = 544

    Public Const ET_ITEM As Integer = 0
    Public Const ET_SPECIAL_MSG As Integer = 1
    Public Const ET_REVENUE_ITEM As Integer = 5

    Public Const FILE_GCI As Integer = 9
    Public Const MOD_DELETED As Integer = 8
    Public Const MOD_PRINTED_DELETED As Integer = 12

    '-- Constants for Custom Chit Printouts 
    Public Const TAG_BARCODE As String = "BARCODE"
    Public Const TAG_CENTER As String = "CENTER"
    Public Const TAG_CPI As String = "CPI"
    Public Const TAG_COMMANDS As String = "COMMANDS"
    Public Const TAG_CUT As String = "CUT"
    Public Const TAG_DOCTYPE As String = "DOCTYPE"
    Public Const TAG_DOUBLEHEIGHT As String = "DOUBLEHEIGHT"
    Public Const TAG_JUSTIFY As String = "JUSTIFY"
    Public Const TAG_LEFT As String = "LEFT"
    Public Const TAG_LINEFEED As String = "LINEFEED"
    Public Const TAG_PATH As String = "PATH"
    Public Const TAG_POSTLINEFEEDS As String = "POSTLINEFEEDS"
    Public Const TAG_PRELINEFEEDS As String = "PRELINEFEEDS"
    Public Const TAG_PRINT As String = "PRINT"
    Public Const TAG_PRINTER As String = "PRINTER"
    Public Const TAG_PRINTCENTERED As String = "PRINTCENTERED"
    Public Const TAG_PRINTFILLED As String = "PRINTFILLED"
    Public Const TAG_PRINTLEFTRIGHT As String = "PRINTLEFTRIGHT"
    Public Const TAG_PRINTLEFTCENTERRIGHT As String = "PRINTLEFTCENTERRIGHT"
    Public Const TAG_PRINTLINE As String = "PRINTLINE"
    Public Const TAG_PRINTSTYLE As String = "PRINTSTYLE"
    Public Const TAG_RIGHT As String = "RIGHT"
    Public Const TAG_SETCODEPAGE As String = "SETCODEPAGE"
    Public Const TAG_SIZE As String = "SIZE"
    Public Const TAG_STARTJOURNAL As String = "STARTJOURNAL"
    Public Const TAG_STOPJOURNAL As String = "STOPJOURNAL"
    Public Const TAG_STYLE As String = "STYLE"
    ''' <summary>
    ''' The text of a CUT element for a partial cut.
    ''' </summary>
    Public Const TEXT_PARTIAL As String = "PARTIAL"

    ''' <summary>
    ''' The ADDCOMP attribute that holds the comp amount, named as the ADDTENDER amount.
    ''' </summary>
    Public Function TAG_COMPAMT() As String
        Return BribeRio.Common.modXMLConsts.TAG_AMOUNT
    End Function
End Module
