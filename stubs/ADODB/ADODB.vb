' Stand-in for ADODB (ActiveX Data Objects), with only the members the programs call. A
' connection names a folder of dBASE tables (SourceDB=<folder> of the Visual FoxPro driver's
' connection string); a recordset reads one table, or the rows of one "select * from <table>
' [order by <fields>]" statement, through NetTopologySuite's DbfReader. Any other connection
' string is opened through ODBC (System.Data.Odbc over unixODBC).
Imports System.IO
Imports System.Text.RegularExpressions
Imports NetTopologySuite.IO.Esri.Dbf

Public Enum CursorTypeEnum
    adOpenUnspecified = -1
End Enum

Public Enum LockTypeEnum
    adLockUnspecified = -1
End Enum

Public Enum CommandTypeEnum
    adCmdUnspecified = -1
    adCmdText = 1
    adCmdTable = 2
End Enum

Public Class Connection
    Public ConnectionString As String = ""
    Private odbc As System.Data.Odbc.OdbcConnection

    ''' <summary>
    ''' The folder of the tables: the SourceDB entry of the connection string.
    ''' </summary>
    Public ReadOnly Property SourceDB As String
        Get
            Return Regex.Match(ConnectionString, "(?:^|;)\s*SourceDB=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value
        End Get
    End Property

    ''' <summary>
    ''' A string with a SourceDB entry names a folder of dBASE tables; any other names an ODBC
    ''' driver or DSN and is opened through unixODBC, which throws with the driver's message.
    ''' </summary>
    Public Overridable Sub Open(Optional ByVal ConnectionString As String = "")
        If ConnectionString <> "" Then Me.ConnectionString = ConnectionString
        If Not Regex.IsMatch(Me.ConnectionString, "(?:^|;)\s*SourceDB=", RegexOptions.IgnoreCase) Then
            odbc = New System.Data.Odbc.OdbcConnection(Me.ConnectionString)
            odbc.Open()
        ElseIf Not Directory.Exists(SourceDB) Then
            Throw New DirectoryNotFoundException("SourceDB not found: " & SourceDB)
        End If
    End Sub

    Public Sub Close()
        If odbc IsNot Nothing Then odbc.Close()
    End Sub

    ''' <summary>
    ''' Reads every record of a table, matching the file name &lt;table&gt;.dbf without regard to
    ''' case. Deleted records are left out, as the driver hides them.
    ''' </summary>
    Public Overridable Function ReadTable(ByVal table As String) As List(Of Dictionary(Of String, Object))
        Dim file As String = Directory.GetFiles(SourceDB).FirstOrDefault(Function(f) String.Equals(Path.GetFileName(f), table & ".dbf", StringComparison.OrdinalIgnoreCase))
        If file Is Nothing Then Throw New FileNotFoundException("Table not found: " & table, Path.Combine(SourceDB, table & ".dbf"))
        Dim rows As New List(Of Dictionary(Of String, Object))
        Using reader As New DbfReader(System.IO.File.OpenRead(file), Nothing)
            Dim deleted As Boolean
            Do While reader.Read(deleted)
                If deleted Then Continue Do
                Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For Each field In reader.Fields
                    row(field.Name) = If(field.Value, DBNull.Value)
                Next
                rows.Add(row)
            Loop
        End Using
        Return rows
    End Function
End Class

Public Class Field
    Public ReadOnly Name As String
    Public ReadOnly Value As Object

    Friend Sub New(ByVal name As String, ByVal value As Object)
        Me.Name = name
        Me.Value = value
    End Sub
End Class

Public Class Recordset
    Private rows As List(Of Dictionary(Of String, Object))
    Private position As Integer

    ''' <summary>
    ''' adCmdTable opens a table by name; adCmdText runs "select * from &lt;table&gt;", optionally
    ''' with "order by &lt;field&gt;, ...", ascending.
    ''' </summary>
    Public Sub Open(ByVal Source As String, ByVal ActiveConnection As Connection, Optional ByVal CursorType As CursorTypeEnum = CursorTypeEnum.adOpenUnspecified, Optional ByVal LockType As LockTypeEnum = LockTypeEnum.adLockUnspecified, Optional ByVal Options As CommandTypeEnum = CommandTypeEnum.adCmdUnspecified)
        If Options = CommandTypeEnum.adCmdTable Then
            rows = ActiveConnection.ReadTable(Source)
        Else
            Dim sql As Match = Regex.Match(Source, "^\s*select\s+\*\s+from\s+(\w+)(?:\s+order\s+by\s+(.+?))?\s*$", RegexOptions.IgnoreCase)
            If Not sql.Success Then Throw New NotSupportedException("Statement not supported: " & Source)
            rows = ActiveConnection.ReadTable(sql.Groups(1).Value)
            If sql.Groups(2).Success Then
                Dim ordered As IOrderedEnumerable(Of Dictionary(Of String, Object)) = Nothing
                For Each key As String In sql.Groups(2).Value.Split(","c).Select(Function(k) k.Trim())
                    If Not rows.Count = 0 AndAlso Not rows(0).ContainsKey(key) Then Throw New ArgumentException("Unknown field: " & key)
                    ordered = If(ordered Is Nothing, rows.OrderBy(Function(r) r(key)), ordered.ThenBy(Function(r) r(key)))
                Next
                rows = ordered.ToList()
            End If
        End If
        position = 0
    End Sub

    Public ReadOnly Property EOF As Boolean
        Get
            Return position >= rows.Count
        End Get
    End Property

    ''' <summary>
    ''' The field of the current record by name, without regard to case. A name the table lacks
    ''' raises an error, as the driver does.
    ''' </summary>
    Public ReadOnly Property Fields(ByVal Name As String) As Field
        Get
            If EOF Then Throw New InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.")
            If Not rows(position).ContainsKey(Name) Then Throw New ArgumentException("Item cannot be found in the collection corresponding to the requested name or ordinal: " & Name)
            Return New Field(Name, rows(position)(Name))
        End Get
    End Property

    Public Sub MoveNext()
        position += 1
    End Sub

    Public Sub Close()
        rows = Nothing
    End Sub
End Class
