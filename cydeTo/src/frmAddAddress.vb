' Handles a small dialog that adds one entry of the kind picked by the optURL option buttons: a
' web address, a local port or a numeric IP entry. Each entry is passed to oVxD and also recorded
' in the registry. The Load handler decides whether the address option is offered, and cmdOK_Click
' checks that same visibility. MakeIP and RegToPort turn the typed number into values for oVxD.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Friend Class frmAddAddress
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	
	'--------------------------------------------------------------------------------
	' cmdOK_Click
	'
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Dim ip1 As Integer
		Dim ip2 As Integer
		Dim ip3 As Integer
		Dim ip4 As Integer
		Dim Position As Object
		Dim DoAdd As Boolean
		Dim sURL As String
		Dim IPstr As String
		Dim Cnt As Short
		Dim KeyP As String
		Dim Key(,) As String

		On Error GoTo errHnd
		' The address branch runs only when the option is both checked and visible, so a hidden
		' but checked option adds nothing.
		If optURL.Item(0).Checked = True And optURL.Item(0).Visible = True Then
			
			'Call the OLE server
			IPstr = Trim(txtURL.Text)
			' The box is replaced with the QuickDecrypt result, while the trimmed raw text in
			' IPstr is what gets saved to the registry below.
			txtURL.Text = QuickDecrypt(IPstr)
			Position = InStr(txtURL.Text, "//")
			If Position > 0 Then
				sURL = VB.Right(txtURL.Text, Len(txtURL.Text) - Position - 1)
			Else
				sURL = txtURL.Text
				' in case of not entering http:// and starting with www address
				Position = InStr(LCase(txtURL.Text), "www.")
				If Position = 0 Then sURL = "www." & LCase(txtURL.Text)
			End If
			If Len(sURL) > MAX_URL_LENGTH Then
				Message(URL_TOO_LONG, MsgBoxStyle.OkOnly, "", sURL)
				GoTo LeaveWithoutAdding
			Else
				oVxD.AddURL(sURL, 1, 1, 123)
			End If
			'change the registered website
			RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "RegisterSite", IPstr)
			'new message: (cydeTo already configured to access this site.)
			Message(ADDED_SITE, MsgBoxStyle.OkOnly, "", sURL)
		Else
			If optURL.Item(1).Checked = True Then
				If IsNumeric(txtURL.Text) Then
					' Accepts 1 to 65534 only; both limits are strict.
					If CDbl(txtURL.Text) > 0 And CDbl(txtURL.Text) < 65535 Then
						'add local port
						oVxD.Action(IO_CONTROL_ADD_PROTOCOL_AND_PORT,  , , , , RegToPort(CDbl(txtURL.Text)), 255)
						' for the registry:
						mRegTool.hKey = Hkeys.HKEY_LOCAL_MACHINE
						mRegTool.RegistryPath = "System\CurrentControlSet\Control"
						If mRegTool.CreateKey("cydeTo") Then
							mRegTool.RegistryPath = "System\CurrentControlSet\Control\cydeTo"
							mRegTool.GetAllSubKeys(Key)
							' Stops adding once the second-dimension upper bound of the sub-key
							' array reaches 9; otherwise the name is one past it, so a bound of 3
							' gives "KeyP4".
							If UBound(Key, 2) <> 9 Then
								KeyP = "KeyP" & CStr(UBound(Key, 2) + 1)
								mRegTool.CreateSubKey(KeyP, txtURL.Text)
							End If
						End If
					Else
						Message(INVALID_PORT, MsgBoxStyle.OkOnly, "", txtURL.Text)
						GoTo LeaveWithoutAdding
					End If
				Else
					Message(INVALID_PORT, MsgBoxStyle.OkOnly, "", txtURL.Text)
					GoTo LeaveWithoutAdding
				End If
			End If
		End If
		
		' This check runs after the branches above and ends at the shared exit label.
		If optURL.Item(2).Checked = True Then
			IPstr = Trim(txtURL.Text)
			' The raw text is validated before it is passed through QuickDecrypt.
			If CheckIfValidIP(IPstr) Then
				txtURL.Text = QuickDecrypt(IPstr)
				DoAdd = MakeIP(txtURL.Text, ip1, ip2, ip3, ip4)
				If DoAdd Then
					'New 3.1.17 - single SOCK descriptor for IP to be enough
					oVxD.Action(IO_CONTROL_CODE_ADD_IPADDR, ip1, ip2, ip3, ip4, 0, 255)
					DoAdd = True
					' Stores into the first empty Site1 to Site20; setting Cnt to the last slot ends
					' the loop.
					For Cnt = 1 To MAX_SITES_IN_REGISTRY
						If RegistryHdl.VxdGetSetting("Software\", "cydeTo", "Site" & CStr(Cnt)) = "" Then
							RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Site" & CStr(Cnt), IPstr)
							Cnt = MAX_SITES_IN_REGISTRY
							DoAdd = False
						End If
					Next 
					' When no slot was empty, the entry overwrites Site1.
					If DoAdd = True Then
						RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Site1", IPstr)
					End If
				End If
			Else
				Message(INVALID_IP_ADDRESS, MsgBoxStyle.OkOnly, "", "")
			End If
		End If
LeaveWithoutAdding: 
		Me.Close()
		Exit Sub
errHnd: 
		' Any runtime error ends up here, and sURL stays empty unless the address branch set it.
		Message(CANNOT_FIND_SITE, MsgBoxStyle.OkOnly, "", sURL)
		ErrHnd("frmAddress-cmdOK.click - " & VB.Err.Description)
		Resume LeaveWithoutAdding
	End Sub
	
	Private Sub frmAddAddress_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error GoTo errHnd
        ' The address option is hidden when local sites are not allowed, which also turns off the
        ' address branch in cmdOK_Click.
        If USER_CAN_ADD_LOCAL_SITES Then
            optURL.Item(0).Visible = True
            txtURL.Text = "http://"
        Else
            optURL.Item(0).Visible = False
            txtURL.Text = ""
        End If

		If TheLanguage = "EN" Then
			Me.Text = Msg(ADD_URL)
			Me.RightToLeft = System.Windows.Forms.RightToLeft.No
			cmdOK.Text = Msg(OK_CAPTION)
			cmdCancel.Text = Msg(CANCEL_CAPTION)
			lblURL.Left = 0
			txtURL.Left = VB6.TwipsToPixelsX(600)
			txtURL.RightToLeft = System.Windows.Forms.RightToLeft.No
			lblURL.Text = Msg(ADDRESS_CAPTION)
		Else
			Me.Text = Msg(ADD_URL)
			Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
			cmdOK.Text = Msg(OK_CAPTION)
			cmdCancel.Text = Msg(CANCEL_CAPTION)
			' Right-to-left layout moves the label to the right of the text box.
			lblURL.Left = VB6.TwipsToPixelsX(5880)
			txtURL.Left = VB6.TwipsToPixelsX(120)
			txtURL.RightToLeft = System.Windows.Forms.RightToLeft.Yes
			lblURL.Text = Msg(ADDRESS_CAPTION)
			txtURL.RightToLeft = System.Windows.Forms.RightToLeft.No
		End If
LeaveWithoutAdding: 
		Exit Sub
errHnd: 
        ErrHnd("frmAddress-Form.load - " & Err.Description)
        Resume LeaveWithoutAdding
	End Sub
	
	''' <summary>
	''' Undoes PortToReg, for example 2000 gives 1999, then 1989, then 2000 - 112 = 1888, and
	''' PortToReg(1888) gives 2000 again. Input of 0 or less returns 0.
	''' </summary>
	Private Function RegToPort(ByRef RegPort As Double) As Double
		If RegPort > 0 Then RegToPort = RegPort - 1
		If RegPort > 100 Then RegToPort = RegPort - 11
		If RegPort > 1111 Then RegToPort = RegPort - 112
		If RegPort > 11123 Then RegToPort = RegPort - 1124
	End Function
	
	Private Function PortToReg(ByRef Port As Double) As Double
		If Port > 0 Then PortToReg = Port + 1
		If Port > 99 Then PortToReg = Port + 11
		If Port > 999 Then PortToReg = Port + 112
		If Port > 9999 Then PortToReg = Port + 1124
	End Function
	
	Private Function MakeIP(ByRef txtURL As String, ByRef p1 As Integer, ByRef p2 As Integer, ByRef p3 As Integer, ByRef p4 As Integer) As Boolean
        On Error GoTo errHnd
        Dim sLen As Short
        Dim temp As String
        MakeIP = False
        ' p4 is the remainder of the RegToPort result after dividing by 256.
        p4 = ((RegToPort(CDbl(txtURL)) - (CDbl(256) * Int(RegToPort(CDbl(txtURL)) / CDbl(256)))))
        ' The rest of the value becomes hex, padded to six digits, and is split into p1 to p3; a
        ' result of 65793 gives "000101", so p1=0, p2=1, p3=1 and p4=1.
        temp = VB.Hex(CDbl(Int(RegToPort(CDbl(txtURL)) / CDbl(256))))
        For sLen = 1 To 6 - Len(temp)
            temp = "0" & temp
        Next 
        p1 = Val("&H" & Mid(temp, 1, 2))
        p2 = Val("&H" & Mid(temp, 3, 2))
        p3 = Val("&H" & Mid(temp, 5, 2))
        MakeIP = True
LeaveMakeIP: 
        Exit Function
' A conversion error, such as non-numeric text, lands here and MakeIP returns False.
errHnd: 
        ErrHnd("frmAddAddress-MakeIP: " & Err.Description)
        Resume LeaveMakeIP
    End Function
End Class
