Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Runtime.InteropServices
Imports System.Management
Imports System.Security.Cryptography
Imports VB = Microsoft.VisualBasic
Partial Module Utils
	
	
	''' <summary>
	''' Gives two hex digits: HexAB is the value divided by 16 and HexCD is the remainder, and each
	''' is turned into 0-9 or A-F. For example, 171 gives 10 and 11, which become "AB". 5 gives "0"
	''' and 5, which become "05".
	''' </summary>
	Public Function NumToHex(ByRef bByte As Object) As Object
        Dim HexAB As Object
        Dim HexCD As Object
		
		HexAB = CStr(Int(bByte / 16))
		' HexAB holds a string here. Option Strict Off converts it back to a number for this
		' subtraction and for the comparisons below.
		HexCD = bByte - 16 * HexAB
		
		If HexAB > 9 Then
			
			If HexAB = 10 Then
				HexAB = "A"
			ElseIf HexAB = 11 Then 
				HexAB = "B"
			ElseIf HexAB = 12 Then 
				HexAB = "C"
			ElseIf HexAB = 13 Then 
				HexAB = "D"
			ElseIf HexAB = 14 Then 
				HexAB = "E"
			ElseIf HexAB = 15 Then 
				HexAB = "F"
			End If
		End If
		
		If HexCD > 9 Then
			
			If HexCD = "10" Then
				HexCD = "A"
			ElseIf HexCD = "11" Then 
				HexCD = "B"
			ElseIf HexCD = "12" Then 
				HexCD = "C"
			ElseIf HexCD = "13" Then 
				HexCD = "D"
			ElseIf HexCD = "14" Then 
				HexCD = "E"
			ElseIf HexCD = "15" Then 
				HexCD = "F"
			End If
		End If
		
		' Right keeps only the last two characters of the joined digits.
		NumToHex = Right(HexAB & HexCD, 2)
		Exit Function
	End Function

	''' <summary>
	''' Reads a two-character hex pair: the last character is the low digit and the first is the
	''' high digit, so "AB" gives 160 + 11 = 171. The argument is upper-cased in place because it is
	''' passed ByRef.
	''' </summary>
	Public Function HexToNum(ByRef hexnum As String) As Integer
        Dim lastdig As String
        Dim secdig As Integer
        Dim num As Integer = 0

        ' A CR LF pair is mapped straight to 13 before any digit parsing.
        If hexnum = vbCrLf Then
            HexToNum = 13
            Exit Function
        End If

        hexnum = UCase(hexnum)
        lastdig = Right(hexnum, 1)

        Select Case lastdig
            Case "A"
                num = 10
            Case "B"
                num = 11
            Case "C"
                num = 12
            Case "D"
                num = 13
            Case "E"
                num = 14
            Case "F"
                num = 15
            Case Else
                ' A character that is neither a hex letter nor a digit makes CDbl raise an error.
                ' HexToNum doesn't catch it, so the error reaches the caller's handler.
                num = CDbl(lastdig)
        End Select

        ' If the first character isn't a hex digit, no case matches, secdig stays 0, and the
        ' result is 0.
        Select Case Left(hexnum, 1)
            Case "0"
                secdig = 16 * CShort(Left(hexnum, 1)) + num
            Case "1"
                secdig = 16 * CShort(Left(hexnum, 1)) + num
            Case "2"
                secdig = 16 * CShort(Left(hexnum, 1)) + num
            Case "3"
                secdig = 16 * CShort(Left(hexnum, 1)) + num
            Case "4"
                secdig = 16 * CShort(Left(hexnum, 1)) + num
            Case "5"
                secdig = 16 * CShort(Left(hexnum, 1)) + num
            Case "6"
                secdig = 16 * CShort(Left(hexnum, 1)) + num
            Case "7"
                secdig = 16 * CShort(Left(hexnum, 1)) + num
            Case "8"
                secdig = 16 * CShort(Left(hexnum, 1)) + num
            Case "9"
                secdig = 16 * CShort(Left(hexnum, 1)) + num
            Case "A"
                secdig = 160 + num
            Case "B"
                secdig = 176 + num
            Case "C"
                secdig = 192 + num
            Case "D"
                secdig = 208 + num
            Case "E"
                secdig = 224 + num
            Case "F"
                secdig = 240 + num
            Case Else
        End Select

        HexToNum = CInt(secdig)
        Exit Function
    End Function
	
	''' <summary>
	''' The current date and time are returned as an Object. EncryptText uses their text form as its
	''' seed string.
	''' </summary>
	Public Function GetSerial() As Object
        Dim SerialNum As Object
		
		SerialNum = Now
		
		GetSerial = SerialNum
	End Function

	''' <summary>
	''' Sets the module-level centre used by Generate. Note the order of the arguments: Y comes
	''' first, then X.
	''' </summary>
	Public Sub ReCenter(ByRef mdblCenterY As Object, ByRef mdblCenterX As Object)
		dblCenterY = mdblCenterY
		dblCenterX = mdblCenterX
	End Sub
	
	''' <summary>
	''' Moves the shared centre by dblRadius along angle dblTheta, in degrees unless blnRad is True.
	''' Each result builds on the previous centre, so the sequence depends on the starting ReCenter
	''' and on the order of calls. For example, from (0,0) with radius 2 at 90 degrees, X stays
	''' about 0 and Y becomes 2.
	''' </summary>
	Public Sub Generate(ByRef dblRadius As Object, ByRef dblTheta As Object, ByRef blnRad As Object)
		
		If blnRad = False Then
			' If the new X would fall outside the Integer range, X is reset to 0 in place of the
			' move. The Y update below then starts from the unchanged Y.
			If (dblRadius * System.Math.Cos(((dblTheta / 180) * 3.14159265358979)) + dblCenterX) > 2147483647.0 Or (dblRadius * System.Math.Cos(((dblTheta / 180) * 3.14159265358979)) + dblCenterX) < -2147483648.0 Then
				ReCenter(dblCenterY, 0)
			Else
				dblCenterX = dblRadius * System.Math.Cos(((dblTheta / 180) * 3.14159265358979)) + dblCenterX
			End If
			If (dblRadius * System.Math.Sin(((dblTheta / 180) * 3.14159265358979)) + dblCenterY) > 2147483647.0 Or (dblRadius * System.Math.Sin(((dblTheta / 180) * 3.14159265358979)) + dblCenterY) < -2147483648.0 Then
				ReCenter(0, dblCenterX)
			Else
				dblCenterY = dblRadius * System.Math.Sin(((dblTheta / 180) * 3.14159265358979)) + dblCenterY
			End If
		Else
			' This is the same bounded step, with dblTheta already in radians.
			If (dblRadius * System.Math.Cos(dblTheta) + dblCenterX) > 2147483647.0 Or (dblRadius * System.Math.Cos(dblTheta) + dblCenterX) < -2147483648.0 Then
				ReCenter(dblCenterY, 0)
			Else
				dblCenterX = dblRadius * System.Math.Cos(dblTheta) + dblCenterX
			End If
			If (dblRadius * System.Math.Sin(dblTheta) + dblCenterY) > 2147483647.0 Or (dblRadius * System.Math.Sin(dblTheta) + dblCenterY) < -2147483648.0 Then
				ReCenter(0, dblCenterX)
			Else
				dblCenterY = dblRadius * System.Math.Sin(dblTheta) + dblCenterY
			End If
		End If
	End Sub
	
	''' <summary>
	''' CLng rounds to a whole number, and Mod (lngMax + 1) keeps the sign of the dividend, so Abs
	''' folds negative results into range. With 255 as the maximum, 300.4 gives 300 Mod 256 = 44,
	''' and -3.6 gives -4, then 4.
	''' </summary>
	Private Function MakeRandom(ByRef dblValue As Double, ByRef lngMax As Long) As Object
		Dim lngDummy As Long
		
		lngDummy = Int(CLng(dblValue) Mod (lngMax + 1))
		If lngDummy > lngMax Then lngDummy = 0
		MakeRandom = System.Math.Abs(lngDummy)
	End Function
	
	Public Function CheckIfBlocked(Optional ByRef CheckServerFilteringOnly As Boolean = False) As Boolean
        Dim strPage As String
        Dim lngLoop As Short

        ' Any runtime error jumps to ErrHandler. The handler logs it, closes the wait display and
        ' returns whatever value had been assigned before the error.
        On Error GoTo ErrHandler

        WriteToLog("UTILS-CheckIfBlocked", False)
        ' Once Driver_OK is set, no further checking is done.
        If Driver_OK Then
            CheckIfBlocked = True
            Exit Function
        End If

        ' In server-filtering mode, probing happens only when CheckServerFilteringOnly is True.
        ' Otherwise the function falls through to return False.
        If SERVER_FILTERING_MODE Then
            If CheckServerFilteringOnly Then
                ' An ISP that is already selected, using the current SERVERFILTERING_* values, is
                ' probed first. The loop below tries each ISP in turn when this probe finds no
                ' title.
                If SELECTED_ISP > 0 Then
                    oVxD.Action(IO_CONTROL_CODE_ADD_IPADDR, SERVERFILTERING_IP1, SERVERFILTERING_IP2, SERVERFILTERING_IP3, SERVERFILTERING_IP4, 0, 255)
                    oVxD.AddURL(SERVERFILTERING_URL, 1, 1, 123)
                    SetProxy(TheInet)
                    strPage = TheInet.OpenURL(SERVERFILTERING_PAGEa)
                    WriteToLog("UTILS-CheckIfBlocked - 1_0) " & SERVERFILTERING_PAGEa & " " & Left(strPage, 500), False)
                    'remove return characters
                    strPage = Replace(strPage, vbCr, "")
                    strPage = Replace(strPage, vbLf, "")

                    ' Line breaks were removed just before this, so the title still matches when
                    ' the page splits it across lines. A non-zero InStr means the title was found.
                    If InStr(strPage, SERVERFILTERING_TITLE) Then
                        SERVER_FILTERING_MODE = True
                        WriteToLog("UTILS-CheckIfBlocked - (1_1) Entering Valvimex Mode", False)
                        CheckIfBlocked = True
                        'Acknowledge Login
                        WriteToLog("UTILS-CheckIfBlocked -  SERVERFILTERING_PAGEb", False)
                        SetProxy(TheInet)
                        ' The acknowledgement request carries the user name, language, serial
                        ' number, the version as major.minor.revision, and the computer name.
                        strPage = TheInet.OpenURL(SERVERFILTERING_PAGEb & "?UserName=" & gl_UserName & "&Password=PASSWORD_PLACEHOLDER&Language=" & TheLanguage & "&D=" & GetSerialNumber() & "&V=" & CStr(My.Application.Info.Version.Major) & "." & CStr(My.Application.Info.Version.Minor) & "." & CStr(My.Application.Info.Version.Revision) & "&CPN=" & ComputerName)
                        WriteToLog("UTILS-CheckIfBlocked - #Pageb Received" & strPage, False)

                        ' Only a reply containing "eNTVOK" counts as acknowledged. Any other reply
                        ' calls BlockVxd, clears Driver_OK and SF_User_Authenticated, and returns
                        ' False.
                        If InStr(strPage, "eNTVOK") > 0 Then
                            'Display all domains as white
                            SetServerFilteringTrue()
                            Driver_OK = True
                            SF_User_Authenticated = True
                        Else
                            Driver_OK = False
                            CheckIfBlocked = False
                            BlockVxd("UTILS-CheckIfBlocked")
                            WriteToLog("UTILS-CheckIfBlocked - Server did not acknowledge", False)
                            SF_User_Authenticated = False
                            Exit Function
                        End If

                        ' oVxD is told that the driver is initialized only after the server has
                        ' acknowledged the login.
                        oVxD.Action(IO_CONTROL_DRIVER_INITIALIZED, 1, 0, 0, 0, 0, 0)
                        WriteToLog("CheckIfBlocked " & WELLAVIO_URL_INIT & "Login.aspx" & strPage, False)
                        Exit Function
                    End If
                End If

                ' Each ISP index from 1 to NUMBER_OF_ISPs loads its values through
                ' SetServerFilteringValues and gets the same probe. The first ISP whose page shows
                ' SERVERFILTERING_TITLE decides the outcome.
                For lngLoop = 1 To NUMBER_OF_ISPs
                    SetServerFilteringValues(lngLoop)
                    oVxD.Action(IO_CONTROL_CODE_ADD_IPADDR, SERVERFILTERING_IP1, SERVERFILTERING_IP2, SERVERFILTERING_IP3, SERVERFILTERING_IP4, 0, 255)
                    oVxD.AddURL(SERVERFILTERING_URL, 1, 1, 123)
                    SetProxy(TheInet)
                    strPage = TheInet.OpenURL(SERVERFILTERING_PAGEa)
                    WriteToLog("UTILS-CheckIfBlocked - SERVERFILTERING_PAGEa " & Left(strPage, 500), False)
                    'remove return characters
                    strPage = Replace(strPage, vbCr, "")
                    strPage = Replace(strPage, vbLf, "")

                    If InStr(strPage, SERVERFILTERING_TITLE) Then
                        SERVER_FILTERING_MODE = True
                        WriteToLog("UTILS-CheckIfBlocked - (1_3) Entering Valvimex Mode", False)
                        CheckIfBlocked = True
                        'Acknowledge Login
                        VxdSaveSetting("Software\", "cydeTo", "UseISP", CStr(lngLoop))
                        VxdSaveSetting("Software\", "cydeTo", "ISP", QuickEncrypt(SERVERFILTERING_URL, "ENCRYPTION_KEY_PLACEHOLDER"))
                        SetProxy(TheInet)
                        strPage = TheInet.OpenURL(SERVERFILTERING_PAGEb)

                        If InStr(strPage, "eNTVOK") > 0 Then
                            'Display all domains as white
                            SetServerFilteringTrue()
                            Driver_OK = True
                        Else
                            Driver_OK = False
                            CheckIfBlocked = False
                            BlockVxd("UTILS-CheckIfBlocked")
                            ErrHnd("#frmTray-CheckServerFilteringMode(1_4_2) Server did not acknowledge")
                            Message(INVALID_USER, MsgBoxStyle.OkOnly, "", "")
                            Exit Function
                        End If

                        SetRegRunAtStartup(App_EXEName(), App_Path())
                        Exit Function
                    End If
                Next lngLoop
            End If

            ' Reached when no ISP's page matched, or when CheckServerFilteringOnly is False.
            CheckIfBlocked = False
            Exit Function

        ElseIf AUTOSTART_MODE Then

            SetProxy(TheInet)
            ' In autostart mode, the init page must contain "InitComm". Otherwise the function
            ' returns False without running the search check below.
            strPage = TheInet.OpenURL(WELLAVIO_URL_INIT & "Init.aspx")

            If InStr(strPage, "InitComm") Then
                CheckIfBlocked = True
            Else
                CheckIfBlocked = False
                Exit Function
            End If
        End If

        CheckIfBlocked = True

        Start_Wait(Msg(CHECKING_BLOCKING))
        'Filter Not Running - but blocked is always TRUE
        ' When not connected loads a slow loading ISP page, other ISPs "google.com" only returns and error code (400 Bad Request)
        TheInet = frmMain.Inet
        ' TheInet is switched to frmMain.Inet with direct access, and SetProxy is then applied to
        ' it.
        TheInet.AccessType = InetCtlsObjects.AccessConstants.icDirect
        SetProxy(TheInet)
        strPage = TheInet.OpenURL("http://www.google.com/search?hl=en&q=internet")
        WriteToLog("UTILS-CheckIfBlocked - (2) " & Left(strPage, 500), False)
        End_Wait()

        ' A filtered search page is expected to contain an Addsite.aspx link for the search host.
        ' When that link is missing, the user is told the driver isn't installed, but the function
        ' still returns True.
        If InStr(strPage, "Addsite.aspx?URL=http://www.google.") = 0 Then
            Message(DRIVER_NOT_INSTALLED, MsgBoxStyle.OkOnly, "", "")
            WriteToLog("UTILS-CheckIfBlocked - (3) Dll not blocked", True)
        End If

ExitHere:
        Exit Function

ErrHandler:
        LastError = Err.Description
        ErrHnd("UTILS-CheckIfBlocked" & LastError)
        End_Wait()
        Resume ExitHere
    End Function

    Public Function MakeTempPath() As String

        MakeTempPath = WELLAVIO_TEMP_PATH

    End Function

	Public Function GetWindowsDir() As String

        On Error GoTo ErrHandler

        ' windir is read from the machine-level environment, not the process environment. An error
        ' returns "".
        GetWindowsDir = System.Environment.GetEnvironmentVariable("windir", EnvironmentVariableTarget.Machine)

ExitHere:
        Exit Function

ErrHandler:
        GetWindowsDir = ""
        LastError = Err.Description
        ErrHnd("UTILS--GetWindowsDir " & LastError)
        Resume ExitHere

    End Function

	Public Function UninstallLSPComponents() As Boolean
		
		Try 
            ' Any exception from RemoveLSPComponents is swallowed and reported as False.
            UninstallLSPComponents = RemoveLSPComponents()
            
		Catch 
			UninstallLSPComponents = False
		End Try
		
	End Function
	
	Public Function ExtractFiles() As Boolean
		
        Dim objFSO As Object
        Dim strFileSetup As String
		
		Try 
			'UPGRADE_WARNING: Couldn't resolve default property of object objFSO.
			objFSO = CreateObject("Scripting.FileSystemObject")
			
            'extract files
            strFileSetup = Replace(WELLAVIO_TEMP_PATH & "\" & "Setup7.exe", "\\", "\")
            'UPGRADE_WARNING: Couldn't resolve default property of object objFSO.FileExists().
			If objFSO.FileExists(strFileSetup) Then
				'run setup
				strCmd = strFileSetup
				' strCmd and strArgs are set here and passed to DoProcess below. The temp path is
				' quoted so that a path with spaces stays one argument.
				strArgs = " /split " & QUOTE_ & WELLAVIO_TEMP_PATH & QUOTE_
                ErrHnd("Executing " & strFileSetup & " /split " & QUOTE_ & WELLAVIO_TEMP_PATH & QUOTE_)

                ' DoProcess receives a hidden window style and 120000 along with the command. Its
                ' result becomes the return value. A missing Setup7.exe only logs a message and
                ' leaves the result False.
                ExtractFiles = DoProcess("", ProcessWindowStyle.Hidden, 120000, strCmd, strArgs)
            Else
                ErrHnd("Utils-ReinstallDriver " & strFileSetup & " does not exist")
            End If

            'UPGRADE_NOTE: Object objFSO may not be destroyed until it is garbage collected.
            objFSO = Nothing
			
		Catch 
            ExtractFiles = False
            LastError = Err.Description
            ErrHnd("UTILS--ExtractFiles " & LastError)
        End Try
		
	End Function
	
End Module
