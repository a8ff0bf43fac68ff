' Stand-in for the restaurant POS's front-of-house COM API (interop library IberLib53):
' the POS state of this process, seeded from %IBERDIR%\DATA\IBERLIB53.XML and changed by the calls.
Imports System.Globalization
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml

Namespace IberLib53

    ''' <summary>One record: the seed file's attributes and the values the calls set, by field name.</summary>
    Friend Class Row
        Public ReadOnly F As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Attrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public ReadOnly Property Id As Integer
            Get
                Return CInt(F("ID"))
            End Get
        End Property

        ''' <summary>A field as text, "" when the record has none.</summary>
        Public Function S(name As String) As String
            Dim v As Object = Nothing
            Return If(F.TryGetValue(name, v), Convert.ToString(v, Pos.Inv), "")
        End Function

        Public Overridable Function Fld(name As String) As Object
            Dim v As Object = Nothing
            If F.TryGetValue(name, v) Then Return v
            Throw Pos.Fail(81, "no field " & name)
        End Function

        Public Overridable Function Kids(type As Integer) As IEnumerable(Of Row)
            Select Case type
                Case AlohaObjectTypes.CheckCtgy : Return Pos.Seed("CATEGORY").Where(Function(r) r.S("SECTION") = S("ID"))
                Case 641 : Return Pos.Tables.Where(Function(t) t.S("QUEUE") = S("ID") AndAlso Not t.Closed)
            End Select
            Throw Pos.Fail(81, "no list " & type)
        End Function
    End Class

    Friend Class Employee
        Inherits Row

        Public Overrides Function Kids(type As Integer) As IEnumerable(Of Row)
            Dim mine = Pos.Tables.Where(Function(t) t.Owner Is Me)
            Select Case type
                Case 501 : Return mine.Where(Function(t) Not t.Closed)
                Case 502 : Return mine.Where(Function(t) t.Closed)
                Case 506 : Return mine.SelectMany(Function(t) t.Checks).Where(Function(c) c.Closed)
            End Select
            Return MyBase.Kids(type)
        End Function
    End Class

    Friend Class Table
        Inherits Row
        Public Owner As Employee
        Public ReadOnly Checks As New List(Of Check)

        ''' <summary>A table closes when it has checks and all of them are closed.</summary>
        Public ReadOnly Property Closed As Boolean
            Get
                Return Checks.Count > 0 AndAlso Checks.All(Function(c) c.Closed)
            End Get
        End Property

        Public Overrides Function Fld(name As String) As Object
            If String.Equals(name, "CLOSED_CHECKS", StringComparison.OrdinalIgnoreCase) Then Return Checks.Where(Function(c) c.Closed).Count()
            Return MyBase.Fld(name)
        End Function

        Public Overrides Function Kids(type As Integer) As IEnumerable(Of Row)
            Select Case type
                Case 650 : Return Checks.Where(Function(c) Not c.Closed)
                Case 526 : Return Checks
                Case 521 : Return {Owner}
            End Select
            Return MyBase.Kids(type)
        End Function
    End Class

    Friend Class Check
        Inherits Row
        Public Table As Table
        Public ReadOnly Entries As New List(Of Entry)
        Public ReadOnly Payments As New List(Of Row)
        Public ReadOnly Comps As New List(Of Row)

        Public ReadOnly Property Closed As Boolean
            Get
                Return CInt(F("CLOSED")) <> 0
            End Get
        End Property

        ''' <summary>Entries that count: not voided.</summary>
        Public ReadOnly Property Live As IEnumerable(Of Entry)
            Get
                Return Entries.Where(Function(e) Not e.Voided)
            End Get
        End Property

        ''' <summary>Prices of the entries that count, less the comps.</summary>
        Public ReadOnly Property SubTotal As Double
            Get
                Return Math.Round(Live.Sum(Function(e) CDbl(e.F("PRICE")) * CInt(e.F("QUANTITY"))) - Comps.Sum(Function(c) CDbl(c.F("AMOUNT"))), 2)
            End Get
        End Property

        Public ReadOnly Property Tax As Double
            Get
                Return Math.Round(Math.Max(0, SubTotal) * Pos.TaxRate, 2, MidpointRounding.AwayFromZero)
            End Get
        End Property

        Public ReadOnly Property Balance As Double
            Get
                Return Math.Round(SubTotal + Tax - Payments.Sum(Function(p) CDbl(p.F("AMOUNT"))), 2)
            End Get
        End Property

        Public Overrides Function Fld(name As String) As Object
            Select Case name.ToUpperInvariant()
                Case "SUBTOTAL" : Return SubTotal
                Case "TAX" : Return Tax
                Case "COMPLETETOTAL" : Return SubTotal + Tax
                Case "ORDERMODEDESC" : Return Pos.Seed("ORDERMODE").Where(Function(m) m.S("ID") = S("ORDERMODE")).Select(Function(m) m.S("NAME")).FirstOrDefault()
            End Select
            Return MyBase.Fld(name)
        End Function

        Public Overrides Function Kids(type As Integer) As IEnumerable(Of Row)
            Select Case type
                Case 542 : Return Entries
                Case 543 : Return Payments
                Case 544 : Return New Row() {}
                Case 545 : Return Comps
            End Select
            Return MyBase.Kids(type)
        End Function

        Public Function Entry(entryId As Integer) As Entry
            Dim e = Entries.FirstOrDefault(Function(x) x.Id = entryId)
            If e Is Nothing Then Throw Pos.Fail(34, "no entry " & entryId & " on check " & Id)
            Return e
        End Function
    End Class

    Friend Class Entry
        Inherits Row
        Public Check As Check
        Public Parent As Entry

        Public ReadOnly Property Voided As Boolean
            Get
                Return CInt(F("MOD_CODE")) = 8
            End Get
        End Property

        ''' <summary>The entry and the entries under it, in check order.</summary>
        Public Function Tree() As List(Of Entry)
            Return Check.Entries.Where(Function(e) e.IsUnder(Me)).ToList()
        End Function

        Public Function IsUnder(top As Entry) As Boolean
            Dim e As Entry = Me
            While e IsNot Nothing AndAlso e IsNot top
                e = e.Parent
            End While
            Return e Is top
        End Function

        Public Overrides Function Kids(type As Integer) As IEnumerable(Of Row)
            If type = 562 Then Return Pos.Seed("ITEM").Where(Function(i) i.S("ID") = S("DATA"))
            Return MyBase.Kids(type)
        End Function
    End Class

    Friend Class Terminal
        Inherits Row
        Public Emp As Employee
        Public CurItem As Entry
        Public ReadOnly Pending As New List(Of Entry)
        Public ReadOnly Selected As New List(Of Entry)
    End Class

    Friend Module Pos
        Public ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
        ''' <summary>COM errors carry the POS error code in the low 12 bits.</summary>
        Public Const ErrBase As Integer = &H80040000
        Public Const PosPrice As Double = -999999999

        Public Seed As New Dictionary(Of String, List(Of Row))(StringComparer.OrdinalIgnoreCase)
        Public Tables As New List(Of Table)
        Public TaxRate As Double
        Public PayStatus As New Dictionary(Of Integer, Integer)
        Private _loadedDir As String
        Private _lastTerm As Integer
        Private _lastId As Integer

        Public Function Fail(code As Integer, detail As String) As COMException
            Debout(String.Format("ERROR {0}: {1}", code, detail))
            Return New COMException(String.Format("POS error {0}: {1}", code, detail), ErrBase Or code)
        End Function

        Public Function NewId() As Integer
            _lastId += 1
            Return _lastId
        End Function

        Public Function IberDir() As String
            Return Environment.GetEnvironmentVariable("IBERDIR")
        End Function

        ''' <summary>Loads the seed file the first time, and again whenever IBERDIR has changed.</summary>
        Public Sub Open()
            Dim dir As String = IberDir()
            If dir = _loadedDir AndAlso dir IsNot Nothing Then Return
            Dim file As String = If(String.IsNullOrEmpty(dir), "", Path.Combine(dir, "DATA", "IBERLIB53.XML"))
            If Not IO.File.Exists(file) Then Throw New COMException("POS not running: no IBERDIR\DATA\IBERLIB53.XML", &H80040154)
            Dim doc As New XmlDocument
            doc.Load(file)
            Seed.Clear() : Tables.Clear() : PayStatus.Clear() : _lastId = 0
            TaxRate = Double.Parse(doc.DocumentElement.GetAttribute("TAXRATE"), Inv)
            For Each el As XmlElement In doc.DocumentElement.SelectNodes("*")
                Dim r As Row = If(el.Name = "EMPLOYEE", New Employee, If(el.Name = "TERMINAL", New Terminal, New Row))
                For Each a As XmlAttribute In el.Attributes
                    r.F(a.Name) = a.Value
                Next
                If TypeOf r Is Employee Then
                    Dim jobs = r.S("JOBCODES").Split(","c)
                    For i As Integer = 1 To 10
                        r.F("JOBCODE" & i) = If(i <= jobs.Length AndAlso jobs(i - 1) <> "", CInt(jobs(i - 1)), 0)
                    Next
                    r.F("NUM_JOBCODES") = jobs.Length
                    r.F("TERMINATED") = If(r.S("TERMINATED") = "", "False", r.S("TERMINATED"))
                    For Each k In {"CLOCKED_IN", "LOGINTERMINAL", "ON_BREAK", "CHECKED_OUT", "JOBCODE"}
                        r.F(k) = 0
                    Next
                End If
                If Not Seed.ContainsKey(el.Name) Then Seed(el.Name) = New List(Of Row)
                Seed(el.Name).Add(r)
            Next
            For Each k In {"EMPLOYEE", "TERMINAL", "QUEUE", "TABLEDEF", "ITEM", "MODGROUP", "ORDERMODE", "TENDER", "COMP", "PROMOTION", "PRINTER", "SECTION", "CATEGORY"}
                If Not Seed.ContainsKey(k) Then Seed(k) = New List(Of Row)
            Next
            _loadedDir = dir
        End Sub

        ''' <summary>The records of one object type, for GetEnum.</summary>
        Public Function List(type As Integer) As IEnumerable(Of Row)
            Select Case type
                Case 7 : Return Seed("EMPLOYEE")
                Case 500 : Return Seed("EMPLOYEE").Where(Function(e) e.S("TERMINATED") <> "True")
                Case 5 : Return Seed("COMP")
                Case 17 : Return Seed("ORDERMODE")
                Case 21 : Return Seed("PROMOTION")
                Case 32 : Return Seed("TENDER")
                Case 33, 780 : Return Seed("TERMINAL")
                Case 77, 640 : Return Seed("QUEUE")
                Case 520 : Return Tables
                Case 540 : Return Tables.SelectMany(Function(t) t.Checks)
                Case 740 : Return Seed("ITEM")
                Case AlohaObjectTypes.ChkSctn : Return Seed("SECTION")
            End Select
            Throw Fail(81, "no object type " & type)
        End Function

        ''' <summary>The record of one type with this ID; the error tells what was not found.</summary>
        Public Function Find(type As Integer, id As Integer) As Row
            Dim r As Row = List(type).FirstOrDefault(Function(x) x.Id = id)
            If r IsNot Nothing Then Return r
            Select Case type
                Case 7, 500 : Throw Fail(3, "no employee " & id)
                Case 33, 780 : Throw Fail(1, "no terminal " & id)
                Case 520 : Throw Fail(18, "no table " & id)
                Case 540 : Throw Fail(22, "no check " & id)
                Case 740 : Throw Fail(33, "no item " & id)
                Case 32 : Throw Fail(27, "no tender " & id)
                Case 5 : Throw Fail(74, "no comp " & id)
                Case 17 : Throw Fail(35, "no order mode " & id)
                Case 77, 640 : Throw Fail(17, "no queue " & id)
            End Select
            Throw Fail(81, "no object " & type & "/" & id)
        End Function

        Public Function Term(id As Integer) As Terminal
            Dim t = DirectCast(Find(780, id), Terminal)
            _lastTerm = id
            Return t
        End Function

        ''' <summary>The employee logged in on the terminal.</summary>
        Public Function Emp(term As Integer) As Employee
            Dim t = Pos.Term(term)
            If t.Emp Is Nothing Then Throw Fail(7, "no one logged in on terminal " & term)
            Return t.Emp
        End Function

        Public Function Check(id As Integer) As Check
            Return DirectCast(Find(540, id), Check)
        End Function

        Public Function OpenCheck(id As Integer) As Check
            Dim c = Check(id)
            If c.Closed Then Throw Fail(28, "check " & id & " is closed")
            Return c
        End Function

        Public Function Entry(entryId As Integer) As Entry
            Dim e = List(540).SelectMany(Function(c) DirectCast(c, Check).Entries).FirstOrDefault(Function(x) x.Id = entryId)
            If e Is Nothing Then Throw Fail(34, "no entry " & entryId)
            Return e
        End Function

        ''' <summary>Seconds since the POS's day zero (4 PM standard time), as its time fields hold them.</summary>
        Public Function Now() As String
            Dim t = DateTime.Now
            Return CLng((t - #12/30/1899 4:00:00 PM#).TotalSeconds - If(t.IsDaylightSavingTime(), 3600, 0)).ToString(Inv)
        End Function

        ''' <summary>Writes a line to the terminal's debug output, %IBERDIR%\TMP\DEBOUT.&lt;terminal&gt;.</summary>
        Public Sub Debout(text As String)
            If String.IsNullOrEmpty(IberDir()) Then Return
            Dim dir = Path.Combine(IberDir(), "TMP")
            Directory.CreateDirectory(dir)
            File.AppendAllText(Path.Combine(dir, "DEBOUT." & _lastTerm), DateTime.Now.ToString("HH:mm:ss ", Inv) & text & Environment.NewLine)
        End Sub

        ''' <summary>
        ''' Prints a PRINT document (COMMANDS, DOCTYPE, PRINTER): each job becomes a file
        ''' %IBERDIR%\TMP\PRINT\&lt;printer&gt;\JOBnnnnn.XML.
        ''' </summary>
        Public Sub Print(xml As String)
            Dim doc As New XmlDocument
            Try
                doc.LoadXml(xml)
            Catch ex As XmlException
                Throw Fail(81, "print document: " & ex.Message)
            End Try
            Dim printer = doc.SelectSingleNode("/PRINT/PRINTER")
            If doc.SelectSingleNode("/PRINT/COMMANDS") Is Nothing OrElse printer Is Nothing Then Throw Fail(81, "print document without COMMANDS or PRINTER")
            If Not Seed("PRINTER").Any(Function(p) p.S("ID") = printer.InnerText.Trim()) Then Throw Fail(26, "no printer " & printer.InnerText)
            Dim dir = Path.Combine(IberDir(), "TMP", "PRINT", printer.InnerText.Trim())
            Directory.CreateDirectory(dir)
            ' Each job becomes a numbered XML file in a folder named after the printer; nothing
            ' goes to a printer device, unlike the real library, where printing sends the document
            ' to the POS printer.
            File.WriteAllText(Path.Combine(dir, String.Format("JOB{0:00000}.XML", Directory.GetFiles(dir).Length + 1)), xml)
        End Sub

        ''' <summary>Prints lines as a PRINT document to one printer.</summary>
        Public Sub PrintLines(printer As String, lines As IEnumerable(Of String))
            Dim doc As New XmlDocument
            Dim root = doc.AppendChild(doc.CreateElement("PRINT"))
            Dim cmds = root.AppendChild(doc.CreateElement("COMMANDS"))
            For Each l In lines
                cmds.AppendChild(doc.CreateElement("PRINTLINE")).InnerText = l
            Next
            cmds.AppendChild(doc.CreateElement("CUT")).InnerText = "PARTIAL"
            root.AppendChild(doc.CreateElement("DOCTYPE")).InnerText = CStr(AlohaPrinterTypes.Kitchen)
            root.AppendChild(doc.CreateElement("PRINTER")).InnerText = printer
            Print(doc.OuterXml)
        End Sub
    End Module

End Namespace
