' Reads one setting from the IBERTECH section of ALOHA.INI through the Win32 profile-string call.
' The folder comes from an environment variable. Any exception is passed to the caller's feedback
' reporter, and an empty string is returned instead.
Imports DorroVia.Common.InfrastructureServices.Log4Net

Module modIniFileFuncs

    Private Function getAlohaDir() As String

        ' Environ returns an empty string for an unset variable, so IBERDIR is tried whenever
        ' LOCALDIR is unset or blank.
        getAlohaDir = Environ("LOCALDIR") 'for Aloha 5.3

        If String.IsNullOrEmpty(getAlohaDir) OrElse getAlohaDir.Length = 0 Then

            getAlohaDir = Environ("IBERDIR") 'for Aloha 6.5

        End If


    End Function

    Public Function GetAlohaIniValue(ByVal strKeyName As String, ByVal feedback As IReport) As String

        Dim strValue As String = String.Empty

        Try

            Dim strIniFileName As String = "ALOHA.INI"
            Dim strLocalDirVar As String = getAlohaDir()

            ' If neither variable is set, the path becomes "\DATA\ALOHA.INI", which resolves
            ' against the root of the current drive.
            Dim strPathToIniFile As String = strLocalDirVar + "\DATA\" + strIniFileName

            Dim strSectionName As String = "IBERTECH"

            Dim strDefaultValue As String = ""
            ' The buffer is filled with NUL characters and passed as 127 characters long, so
            ' longer values come back cut short.
            Dim strReturnValue As String = New String(Chr(0), 128)

            Dim intLen As Integer = BribeRio.Common.Win32Declares.GetPrivateProfileStringByKeyName(strSectionName, strKeyName, strDefaultValue, strReturnValue, 127, strPathToIniFile)

            ' A missing key or a blank value gives zero here, so the method returns an empty
            ' string.
            If intLen < 1 Then
                'ignore it and return the empty string, so that we can create the default if not found or blank.
            Else
                strValue = strReturnValue.Substring(0, intLen)
            End If

        Catch ex As Exception
            feedback.ReportEx(ex)
        End Try

        Return strValue

    End Function

End Module
