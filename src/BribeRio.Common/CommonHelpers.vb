' Opens the process with the given ID through Win32Declares, waits on its handle with a timeout of
' -1, closes the handle and returns the wait result.
Imports System.Net.Sockets
Imports System.Reflection

Public Module CommonHelpers
    Public Function WaitForProcess(ByVal idProc As Integer) As Integer
        Dim hProc As Integer = Win32Declares.OpenProcess(&H100000, 0, idProc)
        Dim retVal As Integer = Win32Declares.WaitForSingleObject(hProc, -1)
        Win32Declares.CloseHandle(hProc)
        Return retVal
    End Function
End Module
