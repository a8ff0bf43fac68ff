' Stand-in for the restaurant POS's front-of-house COM API (interop library IberLib53):
' the interfaces, classes and enums its callers name. The POS state lives in PosState.vb.
Imports System.Runtime.InteropServices

Namespace IberLib53

    ''' <summary>Object type codes of the lists read by the delivery ticket (stand-in values).</summary>
    Public Enum AlohaObjectTypes
        AlohaCompType = 5
        Promotion = 21
        CurrentCheck = 540
        CheckPromo = 544
        CheckComp = 545
        ChkSctn = 900
        CheckCtgy = 901
    End Enum

    ''' <summary>Document types of a PRINT document.</summary>
    Public Enum AlohaPrinterTypes
        Kitchen = 2
    End Enum

    Public Interface IIberObject
        Function GetLongVal(name As String) As Integer
        Function GetStringVal(name As String) As String
        Function GetDoubleVal(name As String) As Double
        Function GetBoolVal(name As String) As Integer
        Function GetEnum(type As Integer) As IberEnum
    End Interface

    ''' <summary>One POS record, read by field name.</summary>
    Public Class IberObject
        Implements IIberObject
        Friend ReadOnly Row As Row

        Friend Sub New(row As Row)
            Me.Row = row
        End Sub

        Public Function GetLongVal(name As String) As Integer Implements IIberObject.GetLongVal
            Return Convert.ToInt32(Row.Fld(name), Pos.Inv)
        End Function

        Public Function GetStringVal(name As String) As String Implements IIberObject.GetStringVal
            Return Convert.ToString(Row.Fld(name), Pos.Inv)
        End Function

        Public Function GetDoubleVal(name As String) As Double Implements IIberObject.GetDoubleVal
            Return Convert.ToDouble(Row.Fld(name), Pos.Inv)
        End Function

        Public Function GetBoolVal(name As String) As Integer Implements IIberObject.GetBoolVal
            Return If(CBool(Row.Fld(name)), 1, 0)
        End Function

        Public Function GetEnum(type As Integer) As IberEnum Implements IIberObject.GetEnum
            Return New IberEnum(Row.Kids(type))
        End Function
    End Class

    ''' <summary>A list of records as it stood when it was asked for; First and Next throw past the end.</summary>
    Public Class IberEnum
        Private ReadOnly _rows As List(Of Row)
        Private _pos As Integer = -1

        Friend Sub New(rows As IEnumerable(Of Row))
            _rows = rows.ToList()
        End Sub

        Public Function First() As IberObject
            _pos = -1
            Return [Next]()
        End Function

        Public Function [Next]() As IberObject
            If _pos + 1 >= _rows.Count Then Throw New COMException("No more objects", Pos.ErrBase)
            _pos += 1
            Return New IberObject(_rows(_pos))
        End Function
    End Class

    Public Interface IberDepot
        Function GetEnum(type As Integer) As IberEnum
        Function FindObjectFromId(type As Integer, id As Integer) As IberEnum
    End Interface

    <ProgId("AlohaFOH.IberDepot")>
    Public Class IberDepotClass
        Implements IberDepot

        Public Sub New()
            ' This stub builds its state by loading the seed file named in Pos.Open, unlike the
            ' real library, which reads the running POS's live state.
            Pos.Open()
        End Sub

        Public Function GetEnum(type As Integer) As IberEnum Implements IberDepot.GetEnum
            Return New IberEnum(Pos.List(type))
        End Function

        Public Function FindObjectFromId(type As Integer, id As Integer) As IberEnum Implements IberDepot.FindObjectFromId
            Return New IberEnum({Pos.Find(type, id)})
        End Function
    End Class

    Public Interface IberPrinter
        Sub PrintStream(xml As String)
    End Interface

    ''' <summary>Prints a PRINT document to the printer it names: one file per job (see Pos.Print).</summary>
    <ProgId("AlohaFOH.IberPrinter")>
    Public Class IberPrinterClass
        Implements IberPrinter

        Public Sub New()
            Pos.Open()
        End Sub

        Public Sub PrintStream(xml As String) Implements IberPrinter.PrintStream
            Pos.Print(xml)
        End Sub
    End Class

    Public Interface IIberFuncs6
        Sub SetObjectAttribute(type As Integer, id As Integer, name As String, value As String)
        Function GetObjectAttribute(type As Integer, id As Integer, name As String) As String
    End Interface

    Public Interface IberFuncs
        Inherits IIberFuncs6
        Sub LogIn(term As Integer, empId As Integer, password As String, magCard As String)
        Sub LogOut(term As Integer)
        Sub ClockIn(term As Integer, jobCode As Integer)
        Function AddTable(term As Integer, queueId As Integer, tableNum As Integer, name As String, guests As Integer) As Integer
        Function AddCheck(term As Integer, tableId As Integer) As Integer
        Sub CloseCheck(term As Integer, checkId As Integer)
        Sub OrderItems(term As Integer, tableId As Integer, orderMode As Integer)
        Function GetCheckBalance(term As Integer, checkId As Integer) As Double
        Sub GetCheckTotal(checkId As Integer, ByRef subTotal As Double, ByRef tax As Double)
        Function ApplySpecialMessage(term As Integer, checkId As Integer, entryId As Integer, text As String) As Integer
        Function BeginItem(term As Integer, checkId As Integer, itemId As Integer, name As String, price As Double) As Integer
        Sub EndItem(term As Integer)
        Function ModItem(term As Integer, parentEntryId As Integer, itemId As Integer, name As String, price As Double, modCode As Integer) As Integer
        Function ModItemEx(term As Integer, parentEntryId As Integer, modGroupId As Integer, itemId As Integer, name As String, price As Double, modCode As Integer) As Integer
        Function ApplyPayment(term As Integer, checkId As Integer, tenderId As Integer, amount As Double, tip As Double, cardId As String, expDate As String, securityCode As String, invoice As String) As Integer
        Function GetPaymentStatus(term As Integer, paymentId As Integer) As Integer
        Function ApplyComp(term As Integer, managerId As Integer, checkId As Integer, compId As Integer, amount As Double, unit As String, name As String) As Integer
        Sub VoidItem(term As Integer, checkId As Integer, entryId As Integer, voidReasonId As Integer)
        Sub PrintCheck(term As Integer, checkId As Integer)
        Sub ResetTerminal(term As Integer)
        Sub AssignEFreqMember(term As Integer, empId As Integer, tableId As Integer, checkId As Integer, number As String, name As String, a As Integer, b As Integer, c As Integer)
        Function GetEFreqStatus(term As Integer, checkId As Integer) As Integer
        Sub LogDeboutMessage(text As String)
        Sub SelectEntry(term As Integer, checkId As Integer, entryId As Integer)
        Sub SelectEntryAndChildren(term As Integer, checkId As Integer, entryId As Integer)
        Sub DeselectAllEntries(term As Integer)
        Sub MoveSelectedEntries(term As Integer, seat As Integer, fromCheckId As Integer, toCheckId As Integer)
    End Interface

End Namespace

Namespace IberLib65
    ''' <summary>Named by the caller only (always Nothing there).</summary>
    Public Interface IUpiFohUtil
    End Interface
End Namespace
