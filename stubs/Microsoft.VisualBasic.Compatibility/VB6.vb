' Stand-in for the VB6 compatibility library (Microsoft.VisualBasic.Compatibility), with only the
' member the programs call: VB6.Format, which formats as VB's own Format does.

Public Module VB6
    Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
        Return Strings.Format(Expression, Style)
    End Function
End Module
