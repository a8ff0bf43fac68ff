' Loads price-change rows from the "pcid" table into gloPriceChanges and applies them to menu
' items. Each entry is keyed by "K", the price change ID padded to 5 digits and the item ID padded
' to 8 digits. changeItemPrice builds the same key from gloPriceChangeID, so it finds entries only
' after loadPriceChanges has filled the collection.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Module modPriceChangeFuncs
	'Returns True if changed, otherwise False
	Public Function changeItemPrice(ByRef currMenuItem As clsMenuItem) As Boolean
		On Error GoTo ERR_Handler
		Dim CPriceChange As clsPriceChange
		
		' With no price change selected, the function returns its default of False and leaves the
		' price alone.
		If gloPriceChangeID = 0 Then Exit Function
		
		On Error Resume Next
		' For example, change ID 12 and item 345 give the key "K0001200000345".
		CPriceChange = gloPriceChanges.Item("K" & VB6.Format(gloPriceChangeID, "00000") & VB6.Format(currMenuItem.ItemID, "00000000"))
		If Err.Number <> 5 Then
			currMenuItem.Price = CPriceChange.Price
			changeItemPrice = True
		End If
		Exit Function
		
ERR_Handler: 
		WriteEvent("changeItemPrice()" & Err.Description, LogTypes.EVENTLOG_ERROR)
	End Function
	Public Function loadPriceChanges() As Boolean
		
		Dim CPriceChange As clsPriceChange
		Dim QID, QITEMID As Integer
		Dim QPRICE As Double
		
		Dim RS As ADODB.Recordset
		Dim I As Integer
		Dim S As Short
		
		On Error GoTo ERR_Handler1
		' S records the current step, so the log shows where a failure happened.
		S = 1
		RS = New ADODB.Recordset
		RS.Open("pcid", gloConnLTT, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockUnspecified, ADODB.CommandTypeEnum.adCmdTable)
READ_NEXT: 
		Do Until RS.EOF
			I = I + 1
			On Error GoTo ERR_Handler
			S = 2
			QID = CInt(RS.Fields("ID").Value)
			S = 3
			QITEMID = CInt(RS.Fields("ITEMID").Value)
			S = 4
			QPRICE = CDbl(RS.Fields("PRICE").Value)
			S = 5
			CPriceChange = New clsPriceChange
			CPriceChange.ItemID = QITEMID
			CPriceChange.PriceChangeID = QID
			CPriceChange.Price = QPRICE
			gloPriceChanges.Add(CPriceChange, "K" & VB6.Format(QID, "00000") & VB6.Format(QITEMID, "00000000"))
			S = 6
			RS.MoveNext()
		Loop 
		S = 7
		RS.Close()
		loadPriceChanges = True
		
		Exit Function
		
ERR_Handler: 
		WriteEvent("loadPriceChanges: Error Reading Rec(" & I & ")" & "LEVEL:" & QID & "; ITEM ID:" & QITEMID & "; STEP:" & S & ";" & Err.Description, LogTypes.EVENTLOG_WARNING)
		' A row that fails is logged and skipped, and reading resumes at the next row.
		RS.MoveNext()
		Resume READ_NEXT
		
ERR_Handler1: 
		WriteEvent("loadPriceChanges() STEP:" & S & ";" & Err.Description, LogTypes.EVENTLOG_ERROR)
		loadPriceChanges = False
	End Function
End Module
