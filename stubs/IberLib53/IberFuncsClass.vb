' Stand-in for the restaurant POS's front-of-house COM API (interop library IberLib53):
' the terminal functions, working on the POS state of this process (PosState.vb).
Imports System.Runtime.InteropServices

Namespace IberLib53

    <ProgId("AlohaFOH.IberFuncs")>
    Public Class IberFuncsClass
        Implements IberFuncs, IIberFuncs6

        Public Sub New()
            Pos.Open()
        End Sub

        Public Sub LogIn(term As Integer, empId As Integer, password As String, magCard As String) Implements IberFuncs.LogIn
            Dim t = Pos.Term(term)
            Dim e = DirectCast(Pos.Find(7, empId), Employee)
            If e.S("TERMINATED") = "True" Then Throw Pos.Fail(103, "employee " & empId & " is terminated")
            If e.S("PASSWORD") <> "" AndAlso password <> e.S("PASSWORD") Then Throw Pos.Fail(4, "wrong password for employee " & empId)
            If t.Emp IsNot Nothing Then Throw Pos.Fail(2, "employee " & t.Emp.Id & " is logged in on terminal " & term)
            If CInt(e.F("LOGINTERMINAL")) <> 0 Then Throw Pos.Fail(6, "employee " & empId & " is logged in on terminal " & CInt(e.F("LOGINTERMINAL")))
            t.Emp = e
            e.F("LOGINTERMINAL") = term
        End Sub

        Public Sub LogOut(term As Integer) Implements IberFuncs.LogOut
            Dim t = Pos.Term(term)
            Pos.Emp(term).F("LOGINTERMINAL") = 0
            t.Emp = Nothing
            t.CurItem = Nothing
            t.Selected.Clear()
        End Sub

        Public Sub ClockIn(term As Integer, jobCode As Integer) Implements IberFuncs.ClockIn
            Dim e = Pos.Emp(term)
            If CInt(e.F("CLOCKED_IN")) <> 0 Then Throw Pos.Fail(8, "employee " & e.Id & " is clocked in")
            If jobCode = 0 OrElse Not Enumerable.Range(1, 10).Any(Function(i) CInt(e.F("JOBCODE" & i)) = jobCode) Then Throw Pos.Fail(10, "employee " & e.Id & " has no job code " & jobCode)
            e.F("CLOCKED_IN") = 1
            e.F("JOBCODE") = jobCode
        End Sub

        ''' <summary>Opens a table in a queue (0: the terminal's queue) on a table definition (0: none).</summary>
        Public Function AddTable(term As Integer, queueId As Integer, tableNum As Integer, name As String, guests As Integer) As Integer Implements IberFuncs.AddTable
            Dim e = Pos.Emp(term)
            Dim t = Pos.Term(term)
            Dim q = Pos.Find(640, If(queueId = 0, CInt(t.F("QUEUE")), queueId))
            If tableNum <> 0 AndAlso Not Pos.Seed("TABLEDEF").Any(Function(d) d.Id = tableNum) Then Throw Pos.Fail(49, "no table definition " & tableNum)
            Dim tbl As New Table With {.Owner = e}
            tbl.F("ID") = Pos.Tables.Count + 1
            tbl.F("TABLEDEF_ID") = tableNum
            tbl.F("NAME") = name
            tbl.F("NUM_GUESTS") = guests
            tbl.F("QUEUE") = q.Id
            tbl.F("REV_ID") = t.F("REV_ID")
            Pos.Tables.Add(tbl)
            Return tbl.Id
        End Function

        ''' <summary>The check ID holds the table ID (1 to 2047, then again from 1) above bit 20 and the check number below it.</summary>
        Public Function AddCheck(term As Integer, tableId As Integer) As Integer Implements IberFuncs.AddCheck
            Pos.Emp(term)
            Dim tbl = DirectCast(Pos.Find(520, tableId), Table)
            If tbl.Closed Then Throw Pos.Fail(20, "table " & tableId & " is closed")
            Dim c As New Check With {.Table = tbl}
            c.F("ID") = (((tbl.Id - 1) Mod 2047 + 1) << 20) Or (Pos.List(540).Count() + 1)
            c.F("TABLE_ID") = tbl.Id
            c.F("CLOSED") = 0
            c.F("ORDERMODE") = Pos.Find(640, CInt(tbl.F("QUEUE"))).F("DEFOMODE")
            c.F("REV_ID") = tbl.F("REV_ID")
            c.F("GUESTS") = tbl.F("NUM_GUESTS")
            c.F("OPENTIME") = Pos.Now()
            For Each k In {"CLOSETIME", "FIRSTPAYMENTTIME", "FIRSTORDERTIME"}
                c.F(k) = "0"
            Next
            tbl.Checks.Add(c)
            Return c.Id
        End Function

        ''' <summary>Closes a check that is paid in full.</summary>
        Public Sub CloseCheck(term As Integer, checkId As Integer) Implements IberFuncs.CloseCheck
            Pos.Emp(term)
            Dim c = Pos.OpenCheck(checkId)
            If c.Balance > 0 Then Throw Pos.Fail(24, String.Format(Pos.Inv, "check {0} owes {1:0.00}", checkId, c.Balance))
            c.F("CLOSED") = 1
            c.F("CLOSETIME") = Pos.Now()
        End Sub

        ''' <summary>Sends the terminal's unordered entries to the kitchen printer of the table's queue.</summary>
        Public Sub OrderItems(term As Integer, tableId As Integer, orderMode As Integer) Implements IberFuncs.OrderItems
            Pos.Emp(term)
            Dim t = Pos.Term(term)
            Dim q = Pos.Find(640, CInt(Pos.Find(520, tableId).F("QUEUE")))
            If orderMode = 0 Then orderMode = CInt(q.F("DEFOMODE"))
            Dim mode = Pos.Find(17, orderMode)
            Dim sent = t.Pending.Where(Function(e) Not e.Voided AndAlso e.Check.Entries.Contains(e)).ToList()
            t.Pending.Clear()
            If sent.Count = 0 Then Return
            For Each e In sent
                e.F("MODE") = orderMode
                e.Check.F("ORDERMODE") = orderMode
                If e.Check.S("FIRSTORDERTIME") = "0" Then e.Check.F("FIRSTORDERTIME") = Pos.Now()
            Next
            Pos.PrintLines(q.S("PRINTER"), {mode.S("NAME") & " CHECK " & String.Join(",", sent.Select(Function(e) e.Check.Id).Distinct())}.Concat(
                           sent.Select(Function(e) New String(" "c, 2 * CInt(e.F("LEVEL"))) & e.S("DISP_NAME"))))
        End Sub

        Public Function GetCheckBalance(term As Integer, checkId As Integer) As Double Implements IberFuncs.GetCheckBalance
            Return Pos.Check(checkId).Balance
        End Function

        Public Sub GetCheckTotal(checkId As Integer, ByRef subTotal As Double, ByRef tax As Double) Implements IberFuncs.GetCheckTotal
            Dim c = Pos.Check(checkId)
            subTotal = c.SubTotal
            tax = c.Tax
        End Sub

        Public Function ApplySpecialMessage(term As Integer, checkId As Integer, entryId As Integer, text As String) As Integer Implements IberFuncs.ApplySpecialMessage
            Pos.Emp(term)
            Dim parent = Pos.OpenCheck(checkId).Entry(entryId)
            If String.IsNullOrWhiteSpace(text) Then Throw Pos.Fail(59, "empty message")
            Return AddEntry(term, parent.Check, parent, 0, text, 0, 5).Id
        End Function

        ''' <summary>Starts an item; price -999999999 takes the menu price.</summary>
        Public Function BeginItem(term As Integer, checkId As Integer, itemId As Integer, name As String, price As Double) As Integer Implements IberFuncs.BeginItem
            Pos.Emp(term)
            Dim c = Pos.OpenCheck(checkId)
            Dim e = AddEntry(term, c, Nothing, itemId, name, price, 0)
            Pos.Term(term).CurItem = e
            Return e.Id
        End Function

        ''' <summary>Ends the item begun last; an item whose modifier groups lack their minimum is voided.</summary>
        Public Sub EndItem(term As Integer) Implements IberFuncs.EndItem
            Dim t = Pos.Term(term)
            Pos.Emp(term)
            Dim item = t.CurItem
            If item Is Nothing Then Throw Pos.Fail(34, "no item begun on terminal " & term)
            t.CurItem = Nothing
            For Each e In item.Tree()
                For Each g In Groups(e)
                    If ModsIn(e, g) < CInt(g.F("MIN")) Then
                        For Each x In item.Tree()
                            x.F("MOD_CODE") = 8
                        Next
                        Throw Pos.Fail(41, String.Format("item {0} needs {1} of {2}", e.S("DATA"), g.S("MIN"), g.S("NAME")))
                    End If
                Next
            Next
        End Sub

        Public Function ModItem(term As Integer, parentEntryId As Integer, itemId As Integer, name As String, price As Double, modCode As Integer) As Integer Implements IberFuncs.ModItem
            Return ModItemEx(term, parentEntryId, 0, itemId, name, price, modCode)
        End Function

        ''' <summary>Adds a modifier from one of the parent item's modifier groups (modGroupId 0: any of them).</summary>
        Public Function ModItemEx(term As Integer, parentEntryId As Integer, modGroupId As Integer, itemId As Integer, name As String, price As Double, modCode As Integer) As Integer Implements IberFuncs.ModItemEx
            Pos.Emp(term)
            Dim parent = Pos.Entry(parentEntryId)
            If parent.Check.Closed Then Throw Pos.Fail(28, "check " & parent.Check.Id & " is closed")
            If modCode < 0 OrElse modCode > 19 Then Throw Pos.Fail(39, "mod code " & modCode)
            Dim gs = Groups(parent)
            If modGroupId <> 0 Then
                gs = gs.Where(Function(g) g.Id = modGroupId).ToList()
                If gs.Count = 0 Then Throw Pos.Fail(70, "modifier group " & modGroupId & " not on item " & parent.S("DATA"))
                If Not InGroup(gs(0), itemId) Then Throw Pos.Fail(71, "item " & itemId & " not in modifier group " & modGroupId)
            End If
            Dim grp = gs.FirstOrDefault(Function(g) InGroup(g, itemId))
            If grp Is Nothing Then Throw Pos.Fail(40, "modifier " & itemId & " not allowed on item " & parent.S("DATA"))
            If ModsIn(parent, grp) >= CInt(grp.F("MAX")) Then Throw Pos.Fail(40, "modifier group " & grp.Id & " is full")
            If price = Pos.PosPrice AndAlso modCode = 2 Then price = 0
            Return AddEntry(term, parent.Check, parent, itemId, name, price, modCode).Id
        End Function

        ''' <summary>Card tenders are approved when the card number passes the check digit and is not expired.</summary>
        Public Function ApplyPayment(term As Integer, checkId As Integer, tenderId As Integer, amount As Double, tip As Double, cardId As String, expDate As String, securityCode As String, invoice As String) As Integer Implements IberFuncs.ApplyPayment
            Pos.Emp(term)
            Dim c = Pos.OpenCheck(checkId)
            Dim tender = Pos.Find(32, tenderId)
            If amount <= 0 OrElse tip < 0 Then Throw Pos.Fail(25, String.Format(Pos.Inv, "amount {0} tip {1}", amount, tip))
            Dim p As New Row
            p.F("ID") = Pos.NewId()
            Dim approved = tender.S("CARD") <> "True" OrElse (CardNumberOk(cardId) AndAlso Not Expired(expDate))
            Pos.PayStatus(p.Id) = If(approved, 1, -1)
            If Not approved Then Return p.Id
            p.F("AMOUNT") = amount
            p.F("TIP") = tip
            p.F("TENDER_ID") = tenderId
            p.F("NAME") = tender.S("NAME")
            p.F("IDENT") = If(String.IsNullOrEmpty(cardId), "", "*" & Right(cardId, 4))
            p.F("TIME") = CInt(DateTime.Now.TimeOfDay.TotalSeconds)
            p.F("COMPLETE") = 1
            p.F("SETTLED") = 0
            p.F("TERMID") = term
            c.Payments.Add(p)
            If c.S("FIRSTPAYMENTTIME") = "0" Then c.F("FIRSTPAYMENTTIME") = Pos.Now()
            Return p.Id
        End Function

        Public Function GetPaymentStatus(term As Integer, paymentId As Integer) As Integer Implements IberFuncs.GetPaymentStatus
            If Not Pos.PayStatus.ContainsKey(paymentId) Then Throw Pos.Fail(25, "no payment " & paymentId)
            Return Pos.PayStatus(paymentId)
        End Function

        ''' <summary>A comp type with PERCENT takes that share of the subtotal, others the amount given, up to the subtotal.</summary>
        Public Function ApplyComp(term As Integer, managerId As Integer, checkId As Integer, compId As Integer, amount As Double, unit As String, name As String) As Integer Implements IberFuncs.ApplyComp
            Pos.Emp(term)
            Dim c = Pos.OpenCheck(checkId)
            Dim ct = Pos.Find(5, compId)
            If ct.S("PERCENT") <> "" Then amount = Math.Round(c.SubTotal * Double.Parse(ct.S("PERCENT"), Pos.Inv) / 100, 2, MidpointRounding.AwayFromZero)
            amount = Math.Min(amount, c.SubTotal)
            If amount <= 0 Then Throw Pos.Fail(76, String.Format(Pos.Inv, "comp {0} of {1} on check {2}", compId, amount, checkId))
            Dim cp As New Row
            cp.F("ID") = Pos.NewId()
            cp.F("AMOUNT") = amount
            cp.F("COMPTYPE_ID") = compId
            cp.F("Num_Items") = c.Live.Where(Function(e) CInt(e.F("LEVEL")) = 0).Count().ToString(Pos.Inv)
            cp.F("Name") = ct.S("NAME")
            c.Comps.Add(cp)
            Return cp.Id
        End Function

        ''' <summary>Voids the entry and the entries under it.</summary>
        Public Sub VoidItem(term As Integer, checkId As Integer, entryId As Integer, voidReasonId As Integer) Implements IberFuncs.VoidItem
            Pos.Emp(term)
            For Each e In Pos.OpenCheck(checkId).Entry(entryId).Tree()
                e.F("MOD_CODE") = 8
            Next
        End Sub

        ''' <summary>Prints the check on the terminal's printer.</summary>
        Public Sub PrintCheck(term As Integer, checkId As Integer) Implements IberFuncs.PrintCheck
            Dim t = Pos.Term(term)
            Dim c = Pos.Check(checkId)
            Dim money = Function(v As Double) v.ToString("0.00", Pos.Inv)
            Pos.PrintLines(t.S("PRINTER"), {"CHECK " & c.Id}.Concat(
                           c.Live.Select(Function(e) New String(" "c, 2 * CInt(e.F("LEVEL"))) & e.S("DISP_NAME") & " " & e.S("DISP_PRICE"))).Concat(
                           c.Comps.Select(Function(x) x.S("Name") & " -" & money(CDbl(x.F("AMOUNT"))))).Concat(
                           {"SUBTOTAL " & money(c.SubTotal), "TAX " & money(c.Tax), "TOTAL " & money(c.SubTotal + c.Tax)}).Concat(
                           c.Payments.Select(Function(p) p.S("NAME") & " " & money(CDbl(p.F("AMOUNT"))))).Concat(
                           {"BALANCE " & money(c.Balance)}))
        End Sub

        ''' <summary>Logs the terminal out and drops its item, selection and unordered entries' claim.</summary>
        Public Sub ResetTerminal(term As Integer) Implements IberFuncs.ResetTerminal
            Dim t = Pos.Term(term)
            If t.Emp IsNot Nothing Then LogOut(term)
            t.Pending.Clear()
        End Sub

        Public Sub AssignEFreqMember(term As Integer, empId As Integer, tableId As Integer, checkId As Integer, number As String, name As String, a As Integer, b As Integer, c As Integer) Implements IberFuncs.AssignEFreqMember
            Pos.OpenCheck(checkId).F("EFREQ") = number
        End Sub

        ''' <summary>4 (assigned) for a member number of digits only, else 3 (failed).</summary>
        Public Function GetEFreqStatus(term As Integer, checkId As Integer) As Integer Implements IberFuncs.GetEFreqStatus
            Dim n = Pos.Check(checkId).S("EFREQ")
            Return If(n <> "" AndAlso n.All(AddressOf Char.IsDigit), 4, 3)
        End Function

        Public Sub LogDeboutMessage(text As String) Implements IberFuncs.LogDeboutMessage
            Pos.Debout(text)
        End Sub

        Public Sub SelectEntry(term As Integer, checkId As Integer, entryId As Integer) Implements IberFuncs.SelectEntry
            Pos.Emp(term)
            Dim e = Pos.Check(checkId).Entry(entryId)
            If Not Pos.Term(term).Selected.Contains(e) Then Pos.Term(term).Selected.Add(e)
        End Sub

        Public Sub SelectEntryAndChildren(term As Integer, checkId As Integer, entryId As Integer) Implements IberFuncs.SelectEntryAndChildren
            Pos.Emp(term)
            For Each e In Pos.Check(checkId).Entry(entryId).Tree()
                If Not Pos.Term(term).Selected.Contains(e) Then Pos.Term(term).Selected.Add(e)
            Next
        End Sub

        Public Sub DeselectAllEntries(term As Integer) Implements IberFuncs.DeselectAllEntries
            Pos.Term(term).Selected.Clear()
        End Sub

        ''' <summary>Moves the selected entries of one check to the end of another.</summary>
        Public Sub MoveSelectedEntries(term As Integer, seat As Integer, fromCheckId As Integer, toCheckId As Integer) Implements IberFuncs.MoveSelectedEntries
            Pos.Emp(term)
            Dim src = Pos.OpenCheck(fromCheckId), dst = Pos.OpenCheck(toCheckId)
            Dim moving = src.Entries.Where(Function(e) Pos.Term(term).Selected.Contains(e)).ToList()
            If moving.Count = 0 Then Throw Pos.Fail(72, "no entries of check " & fromCheckId & " selected")
            For Each e In moving
                src.Entries.Remove(e)
                dst.Entries.Add(e)
                e.Check = dst
            Next
            dst.F("ORDERMODE") = src.F("ORDERMODE")
            Pos.Term(term).Selected.Clear()
        End Sub

        Public Sub SetObjectAttribute(type As Integer, id As Integer, name As String, value As String) Implements IIberFuncs6.SetObjectAttribute
            AttrsOf(type, id)(name) = value
        End Sub

        Public Function GetObjectAttribute(type As Integer, id As Integer, name As String) As String Implements IIberFuncs6.GetObjectAttribute
            Dim v As String = Nothing
            Return If(AttrsOf(type, id).TryGetValue(name, v), v, "")
        End Function

        Private Shared Function AttrsOf(type As Integer, id As Integer) As Dictionary(Of String, String)
            If type = 542 Then Return Pos.Entry(id).Attrs
            Return Pos.Find(type, id).Attrs
        End Function

        ''' <summary>The card number's check digit (Luhn) is right.</summary>
        Private Shared Function CardNumberOk(card As String) As Boolean
            If String.IsNullOrEmpty(card) OrElse Not card.All(AddressOf Char.IsDigit) Then Return False
            Dim sum As Integer = 0
            For i As Integer = 0 To card.Length - 1
                Dim d = AscW(card(card.Length - 1 - i)) - 48
                If i Mod 2 = 1 Then d = If(d * 2 > 9, d * 2 - 9, d * 2)
                sum += d
            Next
            Return sum Mod 10 = 0
        End Function

        ''' <summary>An expiry date MMYY (or MM/YY) whose month is over; none given counts as not expired.</summary>
        Private Shared Function Expired(expDate As String) As Boolean
            Dim d = New String(If(expDate, "").Where(AddressOf Char.IsDigit).ToArray())
            If d.Length <> 4 Then Return d.Length > 0
            Dim month = CInt(d.Substring(0, 2)), year = 2000 + CInt(d.Substring(2))
            Return month < 1 OrElse month > 12 OrElse New DateTime(year, month, 1).AddMonths(1) <= DateTime.Today
        End Function

        ''' <summary>
        ''' Adds an entry to the check, after the entries under its parent: an item (modCode 0, no
        ''' parent), a modifier, or a message (itemId 0, modCode 5). It waits on the terminal for OrderItems.
        ''' </summary>
        Private Shared Function AddEntry(term As Integer, c As Check, parent As Entry, itemId As Integer, name As String, price As Double, modCode As Integer) As Entry
            Dim item As Row = Nothing
            If itemId <> 0 Then
                item = Pos.Find(740, itemId)
                If item.S("AVAILABLE") = "False" Then Throw Pos.Fail(38, "item " & itemId & " is unavailable")
                If price = Pos.PosPrice Then price = Double.Parse(item.S("PRICE"), Pos.Inv)
                If String.IsNullOrEmpty(name) Then name = item.S("LONGNAME")
            End If
            Dim e As New Entry With {.Check = c, .Parent = parent}
            e.F("ID") = Pos.NewId()
            e.F("TYPE") = 0
            e.F("DATA") = itemId
            e.F("QUANTITY") = 1
            e.F("LEVEL") = If(parent Is Nothing, 0, CInt(parent.F("LEVEL")) + 1)
            e.F("MOD_CODE") = modCode
            e.F("CHANGED") = 0
            e.F("MODE") = 80
            e.F("PRICE") = price
            e.F("OPRICE") = If(item Is Nothing, 0, Double.Parse(item.S("PRICE"), Pos.Inv))
            e.F("DISP_PRICE") = If(price = 0, "", price.ToString("0.00", Pos.Inv))
            e.F("DISP_NAME") = name
            e.F("TIME") = Pos.Now()
            e.F("EMP_NUMBER") = Pos.Emp(term).Id
            Dim at As Integer = c.Entries.Count
            If parent IsNot Nothing Then at = c.Entries.FindLastIndex(Function(x) x.IsUnder(parent)) + 1
            c.Entries.Insert(at, e)
            Pos.Term(term).Pending.Add(e)
            Return e
        End Function

        ''' <summary>The modifier groups of an entry's menu item.</summary>
        Private Shared Function Groups(e As Entry) As List(Of Row)
            Dim item = Pos.Seed("ITEM").FirstOrDefault(Function(i) i.S("ID") = e.S("DATA"))
            If item Is Nothing Then Return New List(Of Row)
            Dim ids = item.S("MODGROUPS").Split(","c)
            Return Pos.Seed("MODGROUP").Where(Function(g) ids.Contains(g.S("ID"))).ToList()
        End Function

        Private Shared Function InGroup(g As Row, itemId As Integer) As Boolean
            Return g.S("ITEMS").Split(","c).Contains(itemId.ToString(Pos.Inv))
        End Function

        ''' <summary>How many modifiers of the group sit directly under the entry.</summary>
        Private Shared Function ModsIn(e As Entry, g As Row) As Integer
            Return e.Check.Live.Where(Function(x) x.Parent Is e AndAlso CInt(x.F("MOD_CODE")) <> 5 AndAlso InGroup(g, CInt(x.F("DATA")))).Count()
        End Function

    End Class

End Namespace
