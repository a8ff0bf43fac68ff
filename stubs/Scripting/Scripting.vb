' Stand-in for the Scripting runtime's FileSystemObject, with only the members the programs call.

Public Class FileSystemObject
    Public Function FileExists(ByVal FileSpec As String) As Boolean
        Return System.IO.File.Exists(FileSpec)
    End Function
End Class
