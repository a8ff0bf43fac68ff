' Loads corporate price changes from the Aloha PCID table into gloCorpPriceChanges, keyed by item,
' keeping only the price change IDs chosen with /USEPRICECHANGES. loadCorpPriceChanges walks the
' table over the open gloConnLTT connection and asks InPriceChangeFilter about each row's ID.
Option Strict Off
Option Explicit On
Imports ADODB
Imports ADODB.CursorTypeEnum
Imports ADODB.LockTypeEnum
Imports Microsoft.VisualBasic.DateInterval
Imports Microsoft.VisualBasic.FileIO


Module modCorpPriceChanges


    ''' <summary>
    ''' Accepts any ID when gloPriceChangeIDs is ALL, trimmed and in any case; otherwise compares
    ''' the ID's text with each trimmed comma-separated entry. For example, "3, 7" accepts 7 and
    ''' rejects 5, and an empty setting accepts nothing.
    ''' </summary>
    Public Function InPriceChangeFilter(ByRef thisPCID As Integer) As Boolean
        Dim filterItems() As String
        Dim thisFilterItem As String
        Dim idx As Short

        If UCase(Trim(gloPriceChangeIDs)) = "ALL" Then
            InPriceChangeFilter = True
            Exit Function
        End If

        filterItems = Split(gloPriceChangeIDs, ",")
        For idx = LBound(filterItems) To UBound(filterItems)
            thisFilterItem = filterItems(idx)
            If Trim(thisFilterItem) = CStr(thisPCID) Then
                InPriceChangeFilter = True
                Exit Function
            End If
        Next
        InPriceChangeFilter = False
    End Function

    Public Function loadCorpPriceChanges() As Boolean 'get all the corp price changes

        Dim ITEMID As Integer
        Dim step_number As Object
        step_number = 1
        On Error GoTo bye
        step_number = 2
        Dim gloCorpPriceChangeRS As New Recordset
        gloCorpPriceChangeRS.Open("PCID", gloConnLTT, adOpenUnspecified, adLockUnspecified, CommandTypeEnum.adCmdTable)

        While Not gloCorpPriceChangeRS.EOF()

            Dim newPrice As Double
            Dim pcid As Integer

            step_number = 3
            pcid = gloCorpPriceChangeRS.Fields("ID").Value
            If InPriceChangeFilter(pcid) Then

                step_number = 4

                ITEMID = gloCorpPriceChangeRS.Fields("ITEMID").Value
                newPrice = gloCorpPriceChangeRS.Fields("PRICE").Value
                step_number = 6
                On Error GoTo hell
                ' A second row for the same item raises a duplicate-key error that the hell
                ' handler skips with Resume Next, so the first matching price wins: rows for item
                ' 100 at 4.50 then 5.00 leave "K100" at 4.50.
                gloCorpPriceChanges.Add(newPrice, "K" & CStr(ITEMID))

                On Error GoTo bye

            End If

            step_number = 7
            gloCorpPriceChangeRS.MoveNext()

        End While

        gloCorpPriceChangeRS.Close()

        loadCorpPriceChanges = True
        Exit Function
hell:
        Resume Next

' Any other error returns False and logs the message together with the step reached.
bye:
        loadCorpPriceChanges = False
        ' Past step 2 the table is open.
        If step_number > 2 Then gloCorpPriceChangeRS.Close()
        Dim logMsg As String
        logMsg = "loadCorpPriceChanges()" & Err.Description & "; STEP:" & step_number
        Call WriteEvent(logMsg)

    End Function

End Module
