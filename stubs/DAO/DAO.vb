' Stand-in for DAO (Data Access Objects) opening a folder of dBASE tables ("dBASE 5.0;"), with only
' the members the programs call. The tables are read by the ADODB stand-in beside it.

Public Class DBEngine
    ''' <summary>
    ''' Name is the folder that holds the tables; the other arguments change nothing here.
    ''' </summary>
    Public Function OpenDatabase(ByVal Name As String, Optional ByVal Options As Object = False, Optional ByVal [ReadOnly] As Object = False, Optional ByVal Connect As Object = "") As Database
        Dim folder As New ADODB.Connection
        folder.Open("SourceDB=" & Name)
        Return New Database(folder)
    End Function
End Class

Public Class Database
    Private ReadOnly folder As ADODB.Connection

    Friend Sub New(ByVal folder As ADODB.Connection)
        Me.folder = folder
    End Sub

    Public Function OpenRecordset(ByVal Name As String) As Recordset
        Dim rec As New Recordset
        rec.Open(Name, folder, , , ADODB.CommandTypeEnum.adCmdTable)
        Return rec
    End Function

    ''' <summary>
    ''' The folder holds no open file between reads, so there is nothing to release.
    ''' </summary>
    Public Sub Close()
    End Sub
End Class

''' <summary>
''' EOF, Fields(name).Value, MoveNext and Close, as the ADODB recordset has them.
''' </summary>
Public Class Recordset
    Inherits ADODB.Recordset
End Class
