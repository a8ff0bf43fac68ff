Imports System.IO
Imports System.Xml
Imports Xunit

''' <summary>
''' The polling client's jobs, run as a user runs them: the program started from a store's
''' installation, requests sent with the in-store web service stand-in.
''' </summary>
Public Class PollingClientTests
    Implements IClassFixture(Of PollingClient)

    Private ReadOnly client As PollingClient

    Public Sub New(fixture As PollingClient)
        client = fixture
    End Sub

    Private Function Reply(request As String) As XmlDocument
        Dim text = client.Send(request)
        Assert.False(text.StartsWith("FAIL:"), text)
        Reply = New XmlDocument
        Reply.LoadXml(text)
    End Function

    <Fact>
    Public Sub PosStatusAnswersReadyWithTheRequestIds()
        Dim doc = Reply("<POSREQUEST EXTTERMID=""T7"" EXTREQUESTID=""R9""><POSSTATUS>status?</POSSTATUS></POSREQUEST>")

        Assert.Equal("T7", doc.DocumentElement.GetAttribute("EXTTERMID"))
        Assert.Equal("R9", doc.DocumentElement.GetAttribute("EXTREQUESTID"))
        Dim status = CType(doc.SelectSingleNode("/POSRESPONSE/POSSTATUS"), XmlElement)
        Assert.Equal("READY", status.GetAttribute("DESC"))
        Assert.Equal("1", status.GetAttribute("ID"))
    End Sub

    <Fact>
    Public Sub EmptyRequestIsRefused()
        Assert.Equal("FAIL: Request Is Empty", client.Send(""))
    End Sub

    <Fact>
    Public Sub MalformedRequestGivesTheParserMessage()
        Assert.StartsWith("FAIL: Unexpected Exception Caught: ", client.Send("<POSREQUEST><POSSTATUS>"))
    End Sub

    <Fact>
    Public Sub ProgramEndsWhenTheProviderCannotBeLoaded()
        Using installation As New PollingClient("DorroVia.POSBridge.Aloha.NoSuchProvider")
            Dim program = installation.Run("BribeRio.Client.Polling.exe", "")
            Assert.True(program.WaitForExit(60000))
            Assert.Contains("POS Order Bridge Initialization Failed - Program Ending", installation.Log())
        End Using
    End Sub
End Class
