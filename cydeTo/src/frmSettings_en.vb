' Shows the stored settings in the form's controls when it loads, and writes them back to the
' registry under Software\cydeTo when OK is clicked; Cancel closes without saving. The globals
' RememberPwd, SAFELINE_SIGNATURE_MODE and WellavioProxy are updated alongside the registry
' values. Both handlers send errors to Utils.ErrHnd and resume at L0.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Win32
Partial Public Class frmSettings_en
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim timeout As Long
		
		On Error GoTo L1
		
		' UseISP is written as 0 on every save, whatever the controls show.
		RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "UseISP", 0)
		
		If chkAutostart.CheckState = CheckState.Checked Then
			Call RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "AutoStart", "1")
			' The startup registration follows the AutoStart value just written.
			Utils.SetRegRunAtStartup(Utils.App_EXEName, 1)
		Else
			Call RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "AutoStart", "0")
			Utils.SetRegRunAtStartup(Utils.App_EXEName, 0)
		End If
		
		If chkSafeLine.CheckState = CheckState.Checked Then
			Call RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "SL", "1")
		Else
			Call RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "SL", "0")
		End If
		
		' A blank proxy leaves the stored proxy and WellavioProxy as they were, so it cannot be
		' cleared here.
		If Trim(txtProxy.Text) <> "" Then
			Call RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "proxy", Trim(txtProxy.Text))
			WellavioProxy = Trim(txtProxy.Text)
		End If
		
		' The timeout is typed in seconds and stored in milliseconds, clamped to 10000–60000. For
		' example, "5" becomes 5000 and then 10000, "90" becomes 60000, and non-numeric text gives
		' 0 and then 10000.
		timeout = Val("" & txtTimeout.Text) * 1000
		If timeout < 10000 Then
			timeout = 10000
		End If
		If timeout > 60000 Then
			timeout = 60000
		End If
		Call RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "IETimeOut", timeout)
		
		If chkRememberPwd.CheckState = CheckState.Checked Then
			RememberPwd = True
			Call RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Remember Password", "1")
		Else
			RememberPwd = False
			Call RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Remember Password", "0")
		End If
L0: 
		Me.Close()
		Exit Sub
L1: 
		Utils.ErrHnd("frmSettings-Form.load - " & Err.Description)
		' Settings after the failing step are not saved, but the form still closes.
		Resume L0
		
	End Sub
	
	Private Sub frmSettings_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		On Error GoTo L1
		
		Me.Text = Msg(MNU_TRAY_SETTINGS) '"Settings"
		cmdOK.Text = Msg(OK_CAPTION) '"OK"
		cmdCancel.Text = Msg(CANCEL_CAPTION) '"Cancel"
		
		If TheLanguage = "HE" Then
			Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
		Else
			Me.RightToLeft = System.Windows.Forms.RightToLeft.No
			' Without right-to-left, the button positions are converted from twips to pixels.
			cmdCancel.Left = VB6.TwipsToPixelsX(3960)
			cmdOK.Left = VB6.TwipsToPixelsX(1800)
		End If
		
		Dim str As String
		str = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "SL")
		' A missing or empty value gives 0, so SafeLine defaults to off.
		If Val(str) = 0 Then
			SAFELINE_SIGNATURE_MODE = False
		Else
			SAFELINE_SIGNATURE_MODE = True
		End If
		If SAFELINE_SIGNATURE_MODE Then
			chkSafeLine.CheckState = CheckState.Checked
		Else
			chkSafeLine.CheckState = CheckState.Unchecked
		End If
		
		str = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "IETimeOut")
		If str = "" Then
			' With no stored timeout, 30 seconds is shown. A stored 30000 shows as 30.
			txtTimeout.Text = CStr(30)
		Else
			txtTimeout.Text = CStr(Val(str) / 1000)
		End If
		
		If RegistryHdl.VxdGetSetting("Software\", "cydeTo", "AutoStart") = "1" Then
			chkAutostart.CheckState = CheckState.Checked
		Else
			chkAutostart.CheckState = CheckState.Unchecked
		End If
		' This overrides the registry value and locks the box, so OK then saves SL as "1".
		If INSTALL_SETTING Then
			chkSafeLine.CheckState = CheckState.Checked
			chkSafeLine.Enabled = False
		End If
		
		If RegistryHdl.VxdGetSetting("Software\", "cydeTo", "Remember Password") = "1" Then
			chkRememberPwd.CheckState = CheckState.Checked
			' Loading the form sets RememberPwd even if the user then cancels.
			RememberPwd = True
		Else
			chkRememberPwd.CheckState = CheckState.Unchecked
			RememberPwd = False
		End If
L0: 
		Exit Sub
L1: 
		Utils.ErrHnd("frmSettings-Form.load - " & Err.Description)
		Resume L0
		
	End Sub
End Class
