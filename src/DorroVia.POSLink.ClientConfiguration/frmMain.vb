<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Managed members are released only when Disposing is True. On the finalizer path (False),
        ' other objects may already be finalized and must not be touched.
        If Disposing Then
            ' The container is checked for Nothing so that Dispose still works when no container
            ' was created.
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        ' The base call runs on both paths and comes after the container is disposed. Skipping it
        ' would leave the form's own window handle and child controls unreleased.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These four fields are Public, unlike the Friend fields below. ToolTip1 lacks WithEvents, so
    ''' Handles clauses cannot bind to its events.
    ''' </summary>
    Public ToolTip1 As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Because of WithEvents, any handler declared with Handles tmrStart.Tick is attached whenever
    ''' this field is assigned. If the field is reset, the handler moves to the new Timer.
    ''' </summary>
    Public WithEvents tmrStart As System.Windows.Forms.Timer
    Public WithEvents cmdSave As System.Windows.Forms.Button
    Public WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents btnTestMicrosDBConn As System.Windows.Forms.Button
    ''' <summary>
    ''' Radio buttons placed directly in the same container act as one group, and checking one
    ''' clears the others. Which group these two join depends on the parent each is added to.
    ''' </summary>
    Friend WithEvents rbMicrosDB5 As System.Windows.Forms.RadioButton
    Friend WithEvents rbMicrosDB4 As System.Windows.Forms.RadioButton
    Friend WithEvents Label56 As System.Windows.Forms.Label
    Friend WithEvents tbRes5Item As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A CheckBox reports only checked or unchecked unless three-state mode is turned on. Code
    ''' should read Checked rather than CheckState unless that mode is set.
    ''' </summary>
    Friend WithEvents cbProcessUnencryptedReqs As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' These fields are plain state, not controls. Layout code does not set them, so each starts as
    ''' Nothing until other code of the form assigns it.
    ''' </summary>
    Private m_filterType As String
    Private m_subMenuFilter As String
    ''' <summary>
    ''' This starts as Nothing, not an empty table. Code reading it must check for Nothing or first
    ''' make sure it has been filled.
    ''' </summary>
    Private m_subMenuMap As Hashtable = Nothing
    ''' <summary>
    ''' This holds a String in form memory for the form's whole lifetime. It is not cleared by
    ''' Dispose above.
    ''' </summary>
    Private m_password As String
    ''' <summary>
    ''' This is a private instance field despite its prefix. Each frmMain instance has its own copy,
    ''' and it is not visible outside this class.
    ''' </summary>
    Private gloDinerwareDBConnectionString As String
    Private gloDinerwareScreenCats As String

    ''' <summary>
    ''' Under Just My Code the debugger steps over this constructor, so a breakpoint inside it may
    ''' be skipped.
    ''' </summary>
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' The base Form must be built first. Every control field below stays Nothing until
        ' InitializeComponent runs, so no code may touch a control before that call.
        MyBase.New()
        InitializeComponent()
    End Sub
End Class
