''' <summary>
''' Declares the Win32 entry points the program calls directly: pausing the calling thread, finding
''' a top-level window, reading a value from an INI-style profile file, and checking on another
''' process. OpenProcess returns the handle that GetExitCodeProcess and WaitForSingleObject take,
''' and CloseHandle releases it once those calls are finished.
''' </summary>
Public Module Win32Declares

    Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)
    Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer

    '==================================================================
    'File Manipulation and System Calls
    '==================================================================
    'File System Objects
    Declare Function GetPrivateProfileStringByKeyName Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpszKey As String, ByVal lpszDefault As String, ByVal lpszReturnBuffer As String, ByVal cchReturnBuffer As Integer, ByVal lpszFile As String) As Integer

    Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As Integer
    ''' <summary>
    ''' The exit code is written into the ByRef argument. The return value only says whether the
    ''' call succeeded, so check both.
    ''' </summary>
    Declare Function GetExitCodeProcess Lib "kernel32" (ByVal hProcess As Integer, ByRef lpExitCode As Integer) As Integer
    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer
    Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
End Module
