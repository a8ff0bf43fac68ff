Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' ExtractMenu as the polling client calls it for a POSMENU request: the provider runs the menu
''' extractor (001) from its own folder on %IBERDIR%\DATA\ and waits for it to write the file.
''' </summary>
Public Class ExtractMenuTests

    <Fact>
    Public Sub ExtractMenu_WritesTheStoreMenuOfThePosData()
        Using site As New AlohaSite()
            Dim target = Path.GetTempFileName()
            Try
                Assert.True(site.Provider().ExtractMenu(target, "/SUBMENUFILTER 1,3", 7, "1001", site.Feedback), String.Join(vbLf, site.Feedback.Errors))
                Dim menu As New XmlDocument
                menu.Load(target)
                Assert.Equal("7 1001 Sample Grill", String.Join(" ", {"SUBSCRIBERID", "LOCATIONID", "UNITNAME"}.Select(Function(a) menu.DocumentElement.GetAttribute(a))))
                Assert.Equal("1,3", String.Join(",", menu.SelectNodes("/STOREMENU/SUBMENUS/SUBMENU/@SUBMENUID").Cast(Of XmlNode).Select(Function(n) n.Value)))
            Finally
                File.Delete(target)
            End Try
        End Using
    End Sub
End Class
