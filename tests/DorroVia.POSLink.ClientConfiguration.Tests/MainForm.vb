Imports System.Reflection
Imports System.Runtime.ExceptionServices
Imports System.Threading

''' <summary>
''' Drives the configuration program's frmMain (a Friend class) through reflection on its own
''' controls, fields and private handlers. A timer on the form's thread answers each dialog that a
''' call shows, newest first, and records its title and message.
''' </summary>
Friend Class MainForm
    Private Const Members As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Public ReadOnly Form As Form = CType(Activator.CreateInstance(Assembly.Load("DorroVia.POSLink.ClientConfiguration").GetType("DorroVia.POSLink.ClientConfiguration.frmMain"), True), Form)
    Public ReadOnly Shown As New List(Of String)
    Private answers As Queue(Of Action(Of Form))

    ''' <summary>
    ''' A control (WithEvents property) or field of the form by name.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal name As String) As Object
        Get
            Dim control As PropertyInfo = Form.GetType().GetProperty(name, Members)
            If control IsNot Nothing Then Return control.GetValue(Form)
            Return Form.GetType().GetField(name, Members).GetValue(Form)
        End Get
    End Property

    ''' <summary>
    ''' Calls a handler as its event does, answering the dialogs it shows in turn.
    ''' </summary>
    Public Function Click(ByVal handler As String, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        Return Run(Sub()
                       Try
                           Form.GetType().GetMethod(handler, Members).Invoke(Form, {Nothing, EventArgs.Empty})
                       Catch ex As TargetInvocationException
                           ExceptionDispatchInfo.Capture(ex.InnerException).Throw()
                       End Try
                   End Sub, answers)
    End Function

    ''' <summary>
    ''' Runs an action; a dialog with no answer left is closed (a message box by its first button).
    ''' </summary>
    Public Function Run(ByVal action As Action, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        Me.answers = New Queue(Of Action(Of Form))(answers)
        Shown.Clear()
        Using timer As New System.Windows.Forms.Timer With {.Interval = 100}
            AddHandler timer.Tick, AddressOf Answer
            timer.Start()
            action()
        End Using
        Return Shown
    End Function

    Private Sub Answer(ByVal sender As Object, ByVal e As EventArgs)
        Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f.Modal AndAlso f.Visible)
        If dialog Is Nothing Then Return
        Dim message As FieldInfo = dialog.GetType().GetField("msgbox_text", Members)
        Shown.Add(dialog.Text & ": " & If(message Is Nothing, "", message.GetValue(dialog)))
        ' Answered after the tick returns: a dialog that the answer opens needs the timer again.
        If answers.Count > 0 Then
            dialog.BeginInvoke(answers.Dequeue(), dialog)
        ElseIf message IsNot Nothing Then
            dialog.BeginInvoke(New Action(AddressOf dialog.Controls.OfType(Of Button)().First().PerformClick))
        Else
            dialog.BeginInvoke(New Action(AddressOf dialog.Close))
        End If
    End Sub

    ''' <summary>
    ''' An answer that types the texts into the dialog's text boxes in tab order and presses a button.
    ''' </summary>
    Public Shared Function Typing(ByVal button As String, ByVal ParamArray texts() As String) As Action(Of Form)
        Return Sub(dialog)
                   Dim boxes = dialog.Controls.OfType(Of TextBox)().OrderBy(Function(b) b.TabIndex).ToArray()
                   For i As Integer = 0 To texts.Length - 1
                       boxes(i).Text = texts(i)
                   Next
                   CType(dialog.Controls(button), Button).PerformClick()
               End Sub
    End Function

    ''' <summary>
    ''' Runs a test's body on a thread of its own, as a program's UI thread, so that what one test
    ''' leaves in its message queue (Application.Exit) reaches no other.
    ''' </summary>
    Public Shared Sub OnUiThread(ByVal body As Action)
        Dim failure As ExceptionDispatchInfo = Nothing
        Dim ui As New Thread(Sub()
                                 Try
                                     body()
                                 Catch ex As Exception
                                     failure = ExceptionDispatchInfo.Capture(ex)
                                 End Try
                             End Sub)
        ui.SetApartmentState(ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then failure.Throw()
    End Sub
End Class
