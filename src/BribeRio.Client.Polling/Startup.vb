' Holds an HTTP status code, its description and a resource string in a read-only object, and
' starts the Windows Forms application. Main creates the main form, gives it a logger, hooks the
' UI-thread and app-domain exception events, then runs the message loop. Every failure path ends
' in DisplayCustomErrorLogic, which hides the form, shows the exception text and exits. Exceptions
' from other threads are first marshalled onto the form's thread.
Imports System.Threading

''' <summary>
''' Fields are set only by the constructor and exposed through getters, so an instance never changes
''' after creation.
''' </summary>
Public Class NetResource

    Private _statusCode As Net.HttpStatusCode
    Private _statusDescription As String
    Private _resource As String

    Public Sub New(ByVal statusCode As Net.HttpStatusCode, ByVal statusDescription As String, ByVal resource As String)
        _statusCode = statusCode
        _statusDescription = statusDescription
        _resource = resource
    End Sub

    Public ReadOnly Property StatusCode() As Net.HttpStatusCode
        Get
            Return _statusCode
        End Get
    End Property

    Public ReadOnly Property StatusDescription() As String
        Get
            Return _statusDescription
        End Get
    End Property

    Public ReadOnly Property Resource() As String
        Get
            Return _resource
        End Get
    End Property

End Class

Module Startup
    ''' <summary>
    ''' Shared by Main and every handler; it must be assigned before any handler runs, since each
    ''' one dereferences it.
    ''' </summary>
    Private myStartupForm As MainForm

    Private Delegate Sub SafeApplicationThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)

    Sub Main()
        myStartupForm = New MainForm
        myStartupForm.Log = DorroVia.Common.InfrastructureServices.Log4Net.LocalLogger.Get(Nothing)
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomain_UnhandledException
        ' ThreadException covers exceptions thrown on the UI thread during the message loop; the
        ' AppDomain handler covers other threads.
        AddHandler Application.ThreadException, AddressOf Application_ThreadException
        Try
            Application.Run(myStartupForm)
        Catch ex As Exception
            DisplayCustomErrorLogic(ex)
        End Try
    End Sub

    Private Sub DisplayCustomErrorLogic(ByVal sourceException As Exception)
        ' Hide this window
        myStartupForm.Hide()

        MsgBox(sourceException.ToString)

        ' Leave the application
        Application.Exit()
    End Sub

    Private Sub Application_ThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        SafeApplication_ThreadException(sender, e)
    End Sub

    Private Sub SafeApplication_ThreadException(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        If (myStartupForm.InvokeRequired) Then
            ' Invoke blocks until the UI thread re-enters this method, where InvokeRequired is
            ' then False.
            myStartupForm.Invoke(New SafeApplicationThreadException(AddressOf SafeApplication_ThreadException), sender, e)
            Return
        End If

        ' Correct thread, invoke the error logic
        DisplayCustomErrorLogic(e.Exception)
    End Sub

    Private Sub AppDomain_UnhandledException(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        ' Raised on the thread that failed, so the display goes through the form's thread as above.
        SafeApplication_ThreadException(sender, New ThreadExceptionEventArgs(CType(e.ExceptionObject, Exception)))
    End Sub
End Module
