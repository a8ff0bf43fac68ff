Option Strict Off
Option Explicit On
''' <summary>
''' The password prompt of the login loop: shown again and again with ShowDialog until a password
''' opens the settings or the user cancels.
''' </summary>
Friend Class frmPassword
	Inherits System.Windows.Forms.Form

       ''' <summary>
       ''' True when the prompt was left by Cancel or the window's X, not by OK.
       ''' </summary>
       Public ReadOnly Property Cancel() As Boolean
           Get
               Cancel = (Me.DialogResult <> System.Windows.Forms.DialogResult.OK)
           End Get
       End Property

       Public ReadOnly Property Password() As String
           Get
               Password = Me.txtPassword.Text
           End Get
       End Property

   End Class
