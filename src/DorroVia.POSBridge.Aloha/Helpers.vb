' Converts strings to integers without throwing, and maps an Aloha internal check id to its table
' id. Both functions return 0 instead of raising on bad input or a failed lookup, and report the
' problem. The lookup releases the COM objects it obtained before returning.
Imports DorroVia.Common.InfrastructureServices.Log4Net

Module Helpers

#Region "Data type Safe Convert Functions"
    Public Function CIntSafe(intString As String, logger As IReport, Optional dbgHint As String = "") As Integer
        Dim retval As Integer

        retval = 0
        ' IsNumeric is looser than Integer.TryParse: "12.5" or "99999999999" pass here but then
        ' fail TryParse, which leaves retval at 0 and logs.
        If IsNumeric(intString) Then
            If Not Integer.TryParse(intString, retval) Then
                logger.ReportErr(String.Format("CIntSafe({0}) Integer.TryParse Failed: {1}", intString, dbgHint), False)
            End If
        Else
            logger.ReportErr(String.Format("CIntSafe({0}) - Argument Not Numeric: {1}", intString, dbgHint), False)
        End If
        Return retval
    End Function

#End Region

#Region "Helpers"

    ''' <summary>Given the Aloha Internal ID for the check bound to a table, return the table id</summary>
    ''' <param name="alohaInternalCheckId">Aloha Internal ID for the check bound to a table</param>
    ''' <returns>The Aloha table id</returns>
    Public Function LookupAlohaInternalTableIdFromInternalCheckId(alohaInternalCheckId As Integer) As Integer

        Dim retval As Integer

        Dim targetObjectEnum As IberLib53.IberEnum = Nothing
        Dim targetObject As IberLib53.IIberObject = Nothing

        retval = 0

        Try
            ' Only the first match is read; an unknown check id leaves the result at 0.
            targetObjectEnum = alohaDepot.FindObjectFromId(INTERNAL_CHECKS, alohaInternalCheckId)
            If Not targetObjectEnum Is Nothing Then
                targetObject = targetObjectEnum.First()
                If Not targetObject Is Nothing Then
                    ' A TABLE_ID that CInt cannot convert throws before assignment, so the catch
                    ' reports it and 0 is returned.
                    retval = CInt(targetObject.GetStringVal("TABLE_ID"))
                End If

            End If
        Catch ex As Exception
            reportErr(100, ex.ToString())
        Finally
            ' This sits in Finally so the references are released on both the success and the
            ' exception paths.
            If Not targetObject Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(targetObject) Then Runtime.InteropServices.Marshal.ReleaseComObject(targetObject)
            If Not targetObjectEnum Is Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(targetObjectEnum) Then Runtime.InteropServices.Marshal.ReleaseComObject(targetObjectEnum)
        End Try

        Return retval

    End Function

#End Region
End Module
