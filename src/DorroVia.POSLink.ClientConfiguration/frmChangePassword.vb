' A dialog that asks for a password typed twice, and on a match hands it back to the caller.
' SetNewPasswordMode only changes the title, instruction and button captions, so it must run
' before the form is shown. Accept rejects entries that are blank after trimming, and keeps the
' form open when the two entries differ. The caller then reads PasswordChanged and NewPassword.
Option Strict Off
Option Explicit On
Friend Class frmChangePassword
	Inherits System.Windows.Forms.Form

       Private m_passwordChanged As Boolean

       Private m_newPassword As String


       ''' <summary>
       ''' Load clears the flag, so PasswordChanged stays False unless Accept succeeds.
       ''' </summary>
       Private Sub frmChangePassword_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

           '-- Default state

           m_passwordChanged = False


       End Sub

       Public Sub SetNewPasswordMode()

           Me.Text = "Set Config Password"
           Me.lblInstruction.Text = "Enter Password Twice To Set"
           Me.cmdAccept.Text = "ACCEPT"

       End Sub

       Public ReadOnly Property PasswordChanged() As Boolean
           Get
               PasswordChanged = m_passwordChanged
           End Get
       End Property

       Public ReadOnly Property NewPassword() As String
           Get
               NewPassword = m_newPassword
           End Get
       End Property

       Private Sub cmdAccept_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAccept.Click

           ' Whitespace-only input counts as blank here, but a password that is kept stores the
           ' untrimmed text.
           If Me.txtPassword.Text.Trim.Length = 0 Then

               MsgBox("Blank Password Is Disallowed!", MsgBoxStyle.Critical Or MsgBoxStyle.OKOnly, "Change Password")


           ElseIf Me.txtPassword.Text = Me.txtPasswordVerify.Text Then

               m_passwordChanged = True
               m_newPassword = Me.txtPassword.Text

               ' Ends the dialog, which hides it but does not close it, so the caller can still
               ' read PasswordChanged and NewPassword; on a mismatch the form stays open.
               Me.DialogResult = System.Windows.Forms.DialogResult.OK

           End If

       End Sub

   End Class
