Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Scripting
Module modIniFileFuncs

    '-------------------------------------------------------------------
    'All of the API function declarations that are required to manage
    'the ini file should be in this module.  That way, if the file
    'name changes all you have to do is change the global variable
    'below.  This code will then search the configured path, the
    'windows directory and the current directory for the ini file
    'and use that file.
    '--------------------------------------------------------------------

    ' User configurable section
    Public iniFilePath As String
    ''' <summary>
    ''' This must be set before the first GetIniValue call.
    ''' </summary>
    Public iniFileName As String
    ''' <summary>
    ''' This holds the key of the most recent GetIniValue call.
    ''' </summary>
    Public iniFileKeyName As String

    '-------------------------------------------------------------------
    'INI File API Declarations
    '********************************************************************
    'The declares all use aliases which point to the same physical
    'function.  The variants that take an Integer argument allow us to
    'pass NULL to the API in place of a string.
    '*******************************************************************
    'These functions are used to read from the ini file
    Private Declare Function GetPrivateProfileStringByKeyName Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpszKey As String, ByVal lpszDefault As String, ByVal lpszReturnBuffer As String, ByVal cchReturnBuffer As Integer, ByVal lpszFile As String) As Integer
    Private Declare Function GetPrivateProfileStringKeys Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpszKey As Integer, ByVal lpszDefault As String, ByVal lpszReturnBuffer As String, ByVal cchReturnBuffer As Integer, ByVal lpszFile As String) As Integer
    Private Declare Function GetPrivateProfileStringSections Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As Integer, ByVal lpszKey As Integer, ByVal lpszDefault As String, ByVal lpszReturnBuffer As String, ByVal cchReturnBuffer As Integer, ByVal lpszFile As String) As Integer

    'These functions are used to write to the ini file
    Private Declare Function WritePrivateProfileStringByKeyName Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lplFileName As String) As Integer
    Private Declare Function WritePrivateProfileStringToDeleteKey Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As Integer, ByVal lplFileName As String) As Integer
    Private Declare Function WritePrivateProfileStringToDeleteSection Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As Integer, ByVal lpString As Integer, ByVal lplFileName As String) As Integer

    'Windows Directory
    Private Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    'Get the current directory
    Private Declare Function GetCurrentDirectory Lib "kernel32" Alias "GetCurrentDirectoryA" (ByVal nSize As Integer, ByVal lpBuffer As String) As Integer
    '--------------------------------------------------------------------

    '********************************************************************
    'Function:      GetIniValue
    'Arguments:) strSectionName - Section name in the ini file
    '           ) strKeyName - Key name in the ini file
    '           ) strDefault - This is what is returned by the call
    '                          if no value is found.
    'Returns:       The value that is read from the ini file
    '********************************************************************
    Public Function GetIniValue(ByRef strSectionName As String, ByRef strKeyName As String, Optional ByRef strDefault As String = "") As String

        ' The buffer is 128 characters and the API is told 127, so at most 126 characters of a
        ' value are returned; longer values come back cut short.
        Dim ValueRead As String
        Dim lResult As Integer
        '********************************************************************

        iniFileKeyName = strKeyName

        'Assign an empty string to the return buffer
        ValueRead = New String(Chr(0), 128)

        'Read the information from the ini file
        lResult = GetPrivateProfileStringByKeyName(strSectionName, strKeyName, "", ValueRead, _
           Len(ValueRead) - 1, getFullIniFileName(iniFileName))

        'The result is the number of characters read
        If lResult >= 1 Then
            'Return information
            ValueRead = VB.Left(ValueRead, lResult)
        Else
            'Unsuccessful find of the value in ini file, return default value.
            ValueRead = strDefault
        End If
        ' An empty value in the file also gives a count of 0, so it returns strDefault just as a
        ' missing key does.
        Return ValueRead
    End Function

    '********************************************************************
    'Function:      getFullIniFileName()
    'Arguments:    iniFileName - Name of the file to find
    '               Looks for the ini file in the configured path, then
    '               in the windows directory, then in the current
    '               directory.  Ends the program if it is not found.
    '********************************************************************
    Private Function getFullIniFileName(ByRef iniFileName As String) As String
        ' This search runs again on every GetIniValue call, so a file that appears or moves
        ' between reads can change which copy is used.
        Dim iniFilePathAndName As String
        Dim buffer As String
        Dim bufferLength As Short
        Dim regFileSys As New FileSystemObject

        'Check the passed in path for the specified ini file, if yes use
        If Len(iniFilePath) > 0 Then
            ' iniFilePath is joined to the file name with no separator added, so it must end with
            ' a backslash.
            iniFilePathAndName = iniFilePath & iniFileName
            If regFileSys.FileExists(iniFilePathAndName) Then
                ' The first match wins, so a file in the configured path hides copies in the
                ' Windows and current directories.
                getFullIniFileName = iniFilePathAndName
                Exit Function
            End If
        End If

        'Check the windows directory for the specified ini file, if yes
        ' use that one
        buffer = New String(Chr(0), 255)
        ' The return value is the path length without the trailing null, so Left drops the
        ' padding.
        bufferLength = GetWindowsDirectory(buffer, Len(buffer))

        ' The Windows directory comes back without a trailing backslash, so one is added here.
        iniFilePathAndName = VB.Left(buffer, bufferLength) & "\" & iniFileName
        If regFileSys.FileExists(iniFilePathAndName) Then
            getFullIniFileName = iniFilePathAndName
        Else

            'Check the current directory for the specified ini file, if yes
            ' use that one
            buffer = New String(Chr(0), 255)
            ' This depends on the process working directory at the moment of the call, not on
            ' where the program is installed.
            bufferLength = GetCurrentDirectory(Len(buffer), buffer)
            iniFilePathAndName = VB.Left(buffer, bufferLength) & "\" & iniFileName

            ' The current directory is the last place searched; if the file is not there, End
            ' stops the whole program at once, so callers never get a failure result back.
            If regFileSys.FileExists(iniFilePathAndName) Then
                getFullIniFileName = iniFilePathAndName
            Else
                'ini file could not be located
                End
            End If
        End If

    End Function


End Module
