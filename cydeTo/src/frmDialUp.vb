' Lets the user start a dial-up connection chosen from the combo box, and on load sets the form's
' text direction and captions for the current language. Errors in either handler go to ErrHnd with
' a context tag.
Option Strict Off
Option Explicit On

Friend Class frmDialUp
	Inherits System.Windows.Forms.Form
	

	Private Sub cmdDial_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDial.Click

		' start new dialup session
		On Error GoTo ehDialerr
        ' Passes the selected entry's text as the connection name to the rundll32 dialer via a
        ' start /wait command line.
        Shell("start /wait Rundll32.exe rnaui.dll,RnaDial " & Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemString(cmbDialNames, cmbDialNames.SelectedIndex), AppWinStyle.MaximizedFocus)
		Exit Sub
ehDialerr: 
        ErrHnd("frmDialup-C lick " & Err.Description)
		' Resumes at Exit Sub, the line after the failing call.
		Resume Next
	End Sub
	
	Private Sub frmDialUp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo DialerrHlod
		' Hebrew ("HE") switches the form to right-to-left layout; any other language uses
		' left-to-right.
		Select Case TheLanguage
			Case "HE"
				Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
			Case Else
				Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		End Select
		Me.Text = Msg(DIALUP_FORM_CAPTION)
		cmdDial.Text = Msg(CMD_DIAL_CAPTION)

DialLoadDone:
		Exit Sub
DialerrHlod: 
        ErrHnd("frmDialup-Load" & Err.Description)
		Resume DialLoadDone
	End Sub
End Class
