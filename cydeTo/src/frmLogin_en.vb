Option Strict Off
Option Explicit On
''' <summary>
''' Asks for the user name and password; OK leaves them in TheUsername and ThePassword, Cancel
''' leaves both empty.
''' </summary>
Friend Class frmLogin_en
	Inherits System.Windows.Forms.Form

	Private Sub frmLogin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Me.Text = cydeTo_APP_NAME()
		cmdOK.Text = Msg(OK_CAPTION)
		cmdCancel.Text = Msg(CANCEL_CAPTION)
		If TheLanguage = "HE" Then
			Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Else
			Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		End If
		TheUsername = ""
		ThePassword = ""
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		TheUsername = Trim(txtUserName.Text)
		ThePassword = Trim(txtPassword.Text)
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
End Class
