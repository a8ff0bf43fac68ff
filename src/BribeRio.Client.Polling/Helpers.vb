' Parses the XML text into the given document and returns False instead of throwing when parsing
' fails.
Imports System.Xml

Module Helpers

    Public Function LoadXML(ByVal xdoc As XmlDocument, ByVal content As String) As Boolean

        LoadXML = True

        Try
            xdoc.LoadXml(content)
        Catch ex As Exception
            LoadXML = False
        End Try

    End Function

End Module
