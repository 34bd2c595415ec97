' Installs and configures a URL-filtering client: it locates an MSI package and runs msiexec to
' remove and then reinstall a product, launches a scanner, and turns a Blocked_URLs text file into
' numbered, encrypted registry entries. The remaining routines read or write settings under
' Software\cydeTo (AutoStart, SL, SF, UseISP, ISP) into module-wide flags and server-filtering
' fields. DoProcess is the shared launcher for every external program here, and strCmd and strArgs
' are reused across methods as its inputs. Errors are logged through ErrHnd and LastError instead
' of being raised, so callers get False, an empty string or unchanged state.
Imports Microsoft.VisualBasic.Compatibility.VB6

Partial Module Utils

    '-----------------------------------------------------------------------------------------------------------------
    'REM Install via MSI
    '---------------------------------------------------------------------------
    Public Function InstallviaMSI() As Boolean
        Dim FSO As Object
        Dim strFname As String
        Dim sOneLineCmd As String

        FSO = CreateObject("Scripting.FileSystemObject")
        Try
            ' The package is looked for first in the temp path and then in the system directory.
            ' The user is shown the cannot-install message only when neither copy exists.
            strFname = MakeTempPath() & "\Ntvsrv.msi"
            If Not FSO.FileExists(strFname) Then
                WriteToLog("UTILS-InstallviaMSI - Does not exist " & strFname, False)
                strFname = GetSysDir() & "\Ntvsrv.msi"
                If Not FSO.FileExists(strFname) Then
                    ErrHnd("Utils-InstallviaMSI " & strFname & " does not exist")
                    Message(CANNOT_INSTALL_DRIVER, MsgBoxStyle.OkOnly, "", "")
                    InstallviaMSI = False
                    Exit Function
                End If
            End If

            'Run product quietly
            strCmd = "msiexec.exe"
            ' This builds an uninstall-by-product-code command that writes a verbose log to
            ' wellavio.txt.
            strArgs = " /x " & QUOTE_ & GetProductCode("NtvSrv") & QUOTE_ & " /quiet /l* " & QUOTE_ & MakeTempPath() & "\wellavio.txt" & QUOTE_
            sOneLineCmd = strCmd & strArgs
            WriteToLog("UTILS-InstallviaMSI - (2) " & sOneLineCmd, False)
            ' The first msiexec call removes any installed copy by its product code. It waits up
            ' to 200000 ms (200 s) so the removal can finish before the install starts, because
            ' both calls go through the same Windows Installer service.
            DoProcess("", System.Diagnostics.ProcessWindowStyle.Hidden, 200000, strCmd, strArgs)

            strCmd = "msiexec.exe"
            strArgs = " /i " & QUOTE_
            strArgs = strArgs & strFname & QUOTE_
            ' The install runs with no UI (/qn) and writes a log to x.txt in the temp folder,
            ' separate from the removal's wellavio.txt log.
            strArgs = strArgs & " /qn /lew " & QUOTE_
            strArgs = strArgs & MakeTempPath()
            strArgs = strArgs & "\x.txt" & QUOTE_
            WriteToLog("UTILS-InstallviaMSI - InstallviaMSI(3) " & strArgs, False)

            DoProcess("", System.Diagnostics.ProcessWindowStyle.Hidden, 200000, strCmd, strArgs)

            FSO = Nothing
            ' The result is True once both commands have been launched. The msiexec exit codes are
            ' never read, so a failed install still returns True.
            InstallviaMSI = True
        Catch ex As Exception
            InstallviaMSI = False
            LastError = Err.Description
            ErrHnd("UTILS-InstallviaMSI" & LastError)
        End Try
    End Function

    '---------------------------------------------------------------------------
    'REM GetProductCode - retrieves the product's registered GUID with the OS
    '---------------------------------------------------------------------------
    Public Function GetProductCode2(ByRef strProductCodre As String) As String
        Const MAX_MSICODE_LEN As Short = 255
        Dim ProductCode As FixedLengthString
        Dim sBuffer As String
        Dim p As Short

        ProductCode = New FixedLengthString(MAX_MSICODE_LEN)

		On Error GoTo DisplayER
        GetProductCode2 = ""

        sBuffer = Space(MAX_MSICODE_LEN)
        oVxD.GetProductCode(strProductCodre, ProductCode.Value)
        For p = 1 To 255
            If Asc(Mid(ProductCode.Value, p, 1)) > 0 Then
                Mid(sBuffer, p, 1) = Mid(ProductCode.Value, p, 1)
            Else
                sBuffer = Trim(sBuffer)
                GetProductCode2 = sBuffer
                Exit Function
            End If
        Next p
L0:
		Exit Function
DisplayER:
		GetProductCode2 = ""
		LastError = Err.Description
        ErrHnd("UTILS--GetProductCode2 " & LastError)
        Resume L0
    End Function

    '---------------------------------------------------------------------------
    'REM DoProcess - Starts a process and optionally waits for it.
    '---------------------------------------------------------------------------
    Public Function DoProcess(ByRef strCmd As String, ByRef ShowWindow As System.Diagnostics.ProcessWindowStyle, ByVal valWait_msec As Long, Optional ByVal TheCmd As String = "", Optional ByVal TheArgs As String = "") As Boolean
        Dim MyProc As New System.Diagnostics.Process
        Dim sTmp As String

		On Error GoTo DisplayER
        DoProcess = False
        WriteToLog("UTILS-DoProcess Do Process", False)
        sTmp = strCmd

        WriteToLog("UTILS-DoProcess - " & sTmp, False)
        If (TheCmd <> "" And TheArgs <> "") Then
            WriteToLog("UTILS-DoProcess Using TheCmd " & TheCmd & "  and TheArgs separately ....", False)
            MyProc.StartInfo.FileName = TheCmd
            MyProc.StartInfo.Arguments = TheArgs
        Else
            WriteToLog("UTILS-DoProcess Using TheCmd " & TheCmd & "  and TheArgs totgether ...", False)
            MyProc.StartInfo.FileName = strCmd
            MyProc.StartInfo.Arguments = ""
        End If

        MyProc.StartInfo.WindowStyle = ShowWindow
        MyProc.Start()
        ' A wait of zero or less returns immediately after start. Any positive wait is capped at
        ' that many milliseconds.
        If valWait_msec > 0 Then
            MyProc.WaitForExit(valWait_msec)
        End If
        MyProc.Close()
        DoProcess = True
L0:
		Exit Function
DisplayER:
		LastError = Err.Description
        ErrHnd("UTILS-DoProcess" & LastError & " - " & strCmd)
        DoProcess = False
        Resume L0
    End Function
    '-----------------------------------------------------------------------------------------------------------------

    '--------------------------------------------------------------------------------
    'Creates an empty Blocked_URLs file
    '--------------------------------------------------------------------------------
    Public Sub CreateBlockedURLsFile()
        Dim oFSO As Object
        Dim ojs As Object
		On Error GoTo DisplayER
        Dim temp As String

        oFSO = CreateObject("Scripting.FileSystemObject")
        ' The Replace call collapses a doubled backslash for when App_Path already ends in one.
        ' For example, "C:\" becomes "C:\Blocked_URLs" rather than "C:\\Blocked_URLs".
        temp = Replace(App_Path & "\Blocked_URLs", "\\", "\")
        ' Opening for writing with create=True makes the file if it is missing and truncates it to
        ' empty if it already exists.
        ojs = oFSO.OpenTextFile(temp, ForWriting, True, TristateUseDefault)
        ojs.Close()

L0:
		Exit Sub
DisplayER:
		LastError = Err.Description
        ErrHnd("UTILS--CreateBlockedURLsFile " & LastError)
        Resume L0
    End Sub

    '--------------------------------------------------------------------------------
    'Launches the URL scanner
    '--------------------------------------------------------------------------------
    Public Function ScanAndUnblock(ByRef pInfo As PROCESS_INFORMATION) As Boolean
		On Error GoTo DisplayER
        Dim oFSO As Object

        oFSO = CreateObject("Scripting.FileSystemObject")
        ScanAndUnblock = False
        ' The command path is quoted so a space in App_Path does not split it. The existence check
        ' below uses the unquoted path.
        strCmd = Replace(QUOTE_ & App_Path & "\ScanURLs3.exe" & QUOTE_, "\\", "\")
        strArgs = " /" & QuickEncrypt("SCAN_PASSWORD_PLACEHOLDER", "ENCRYPTION_KEY_PLACEHOLDER")

        If oFSO.FileExists(App_Path & "\ScanURLs3.exe") Then
            DoProcess("", System.Diagnostics.ProcessWindowStyle.Normal, 2000, strCmd, strArgs)
        Else
            MsgBox("Cannot Launch Discovering Application")
        End If
        ScanAndUnblock = True
L0:
		Exit Function
DisplayER:
		LastError = Err.Description
        ErrHnd("UTILS--ScanAndUnblock " & LastError)
        Resume L0
    End Function

    ''' <summary>
    ''' Turns each line of Blocked_URLs into a registry value Site1, Site2 and so on, numbered only
    ''' over the kept lines and stored encrypted. If the file is missing, the open fails and control
    ''' goes to the error handler.
    ''' </summary>
    Public Sub ReadBlockedUrlsFile()
        Dim FSO As Object
        Dim x As Short
        Dim oStream As Object
        Dim strVal As String

        FSO = CreateObject("Scripting.FileSystemObject")
		On Error GoTo DisplayER

        x = 0

        oStream = FSO.OpenTextFile(App_Path & "\Blocked_URLs", ForReading, False, TristateUseDefault)
        Do While Not oStream.AtEndOfStream
            strVal = oStream.ReadLine
            ' A leading "URL : " prefix is stripped. For example, "URL : example.com" becomes
            ' "example.com".
            If Left(strVal, Len("URL : ")) = "URL : " Then
                strVal = Right(strVal, Len(strVal) - Len("URL : "))
            End If
            Debug.Print(strVal)
            ' Lines containing GOOGLE, MESSENGER or MICROSOFT in any letter case are skipped and
            ' do not use up a Site number.
            If (InStr(UCase(strVal), "GOOGLE") <= 0) And (InStr(UCase(strVal), "MESSENGER") <= 0) And (InStr(UCase(strVal), "MICROSOFT") <= 0) Then
                ' x is a Short, so a count past 32767 raises an overflow and ends the loop through
                ' the error handler.
                x = x + 1
                strVal = QuickEncrypt(strVal, "ENCRYPTION_KEY_PLACEHOLDER")
                RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Site" & x, strVal)
                WriteToLog("UTILS-ReadBlockedUrlsFile - " & strVal, False)
            End If
        Loop

L0:
		' The stream is closed on both the normal path and the error path. If the open itself
		' failed, oStream is still Nothing and the close is skipped.
		If Not oStream Is Nothing Then oStream.Close()
		Exit Sub
DisplayER:
		LastError = Err.Description
        ErrHnd("UTILS-ReadBlockedUrlsFile" & LastError)
        Resume L0
    End Sub

    '---------------------------------------------------------------------------
    'REM CheckIfValidIP
    '---------------------------------------------------------------------------
    Public Function CheckIfValidIP(ByRef strIP As String) As Boolean
        Dim TheIP() As String
        Dim i As Short
        Dim bValid As Boolean

		On Error GoTo DisplayER
        CheckIfValidIP = False
        TheIP = Split(strIP, ".")
        bValid = False
        If UBound(TheIP) = 3 Then
            For i = 0 To UBound(TheIP)
                If IsNumeric(TheIP(i)) Then
                    If (TheIP(i) >= 0 And TheIP(i) < 256) Then
                        bValid = True
                    Else
                        bValid = False
                        GoTo L1
                    End If
                Else
                    bValid = False
                    GoTo L1
                End If
            Next i
        Else
            CheckIfValidIP = False
            Exit Function
        End If
        CheckIfValidIP = True
L1:
		Exit Function
DisplayER:
		LastError = Err.Description
        ErrHnd("UTILS--CheckIfValidIP " & LastError)
        Resume L1
    End Function

    '--------------------------------------------------------------------------------
    'Sets up values for AUTOSTART
    '--------------------------------------------------------------------------------
    Public Function QueryAutoStartMode() As Boolean
        ' AUTOSTART_MODE is True only when the stored value is exactly the string "1". A missing
        ' or empty value gives False.
        AUTOSTART_MODE = (VxdGetSetting("Software\", "cydeTo", "AutoStart") = "1")
    End Function

    Public Function SetAutoStartMode() As Boolean
        VxdSaveSetting("Software\", "cydeTo", "AutoStart", 1)
    End Function

    '--------------------------------------------------------------------------------
    'Initialize Safeline signature mode
    '--------------------------------------------------------------------------------
    Public Function InitSafelineSignature() As Boolean
        ' Val of a missing or non-numeric setting is 0, which leaves the mode off. Any non-zero
        ' number, such as "2", turns it on and calls SetSafelineSignatureTrue.
        SAFELINE_SIGNATURE_MODE = Not (Val(VxdGetSetting("Software\", "cydeTo", "SL")) = 0)
        If SAFELINE_SIGNATURE_MODE Then
            SetSafelineSignatureTrue()
        End If
    End Function

    Public Sub InitAutoStartMode()
        QueryAutoStartMode()
    End Sub

    ''' <summary>
    ''' Mode 0 builds the default server address from four fixed octets. Any other mode takes the
    ''' octets from IP. The two paths then derive the same URL and page fields.
    ''' </summary>
    Public Sub InitServerFiltering(Optional ByRef Mode As Short = 0, Optional ByRef IP As String = "")
        Dim strISP As String
        Dim Split_IP() As String
		On Error GoTo DisplayER

        If (Mode = 0) Then
            SERVERFILTERING_IP1 = 91
            SERVERFILTERING_IP2 = 205
            SERVERFILTERING_IP3 = 153
            SERVERFILTERING_IP4 = 30
            SERVERFILTERING_URL = SERVERFILTERING_IP1 & "." & SERVERFILTERING_IP2 & "." & SERVERFILTERING_IP3 & "." & SERVERFILTERING_IP4
            SERVERFILTERING_PAGEa = "http://" & SERVERFILTERING_URL & ":8080/a.php"
            SERVERFILTERING_PAGEb = "http://" & SERVERFILTERING_URL & ":8080/b.php"
            SERVERFILTERING_TITLE = "#XFN#"
        Else
            ' IP must have at least four dot-separated parts. With fewer parts the indexing raises
            ' an error, control jumps to the handler, and the SF and ISP settings below are never
            ' read.
            Split_IP = Split(IP, ".")
            SERVERFILTERING_IP1 = Split_IP(0)
            SERVERFILTERING_IP2 = Split_IP(1)
            SERVERFILTERING_IP3 = Split_IP(2)
            SERVERFILTERING_IP4 = Split_IP(3)
            SERVERFILTERING_URL = SERVERFILTERING_IP1 & "." & SERVERFILTERING_IP2 & "." & SERVERFILTERING_IP3 & "." & SERVERFILTERING_IP4
            SERVERFILTERING_PAGEa = "http://" & SERVERFILTERING_URL & ":8080/a.php"
            SERVERFILTERING_PAGEb = "http://" & SERVERFILTERING_URL & ":8080/b.php"
            SERVERFILTERING_TITLE = "#XFN#"
        End If

        SERVER_FILTERING_MODE = Not (Val(VxdGetSetting("Software\", "cydeTo", "SF")) = 0)

        strISP = VxdGetSetting("Software\", "cydeTo", "UseISP")
        If Val(strISP) > 0 Then
            ' The decrypted ISP address is assigned first. For UseISP values 1 through 4,
            ' SetServerFilteringValues then overwrites it, so it only survives for other positive
            ' values. For example, UseISP "3" leaves URL set by case 3.
            SERVERFILTERING_URL = QuickDecrypt(VxdGetSetting("Software\", "cydeTo", "ISP"))
            SetServerFilteringValues(Val(strISP))
        End If

L0:
		Exit Sub
DisplayER:
		LastError = Err.Description
        ErrHnd("UTILS--InitServerFiltering " & LastError)
        Resume L0
    End Sub

    Public Function SetServerFilteringValues(ByVal ISP As Integer) As Boolean
        Try
            ' Cases 1 and 2 set the same values. Any other number matches no case, so no field
            ' changes, but SELECTED_ISP is still set to it.
            Select Case ISP
                Case 1
                    SERVERFILTERING_IP1 = 91
                    SERVERFILTERING_IP2 = 205
                    SERVERFILTERING_IP3 = 153
                    SERVERFILTERING_IP4 = 30
                    SERVERFILTERING_TITLE = "#XFN#"
                    SERVERFILTERING_URL = "203.0.113.30"
                    SERVERFILTERING_PAGEa = "203.0.113.30"
                    SERVERFILTERING_PAGEb = "http://www.filterportal.example/report.aspx"
                Case 2
                    SERVERFILTERING_IP1 = 91
                    SERVERFILTERING_IP2 = 205
                    SERVERFILTERING_IP3 = 153
                    SERVERFILTERING_IP4 = 30
                    SERVERFILTERING_TITLE = "#XFN#"
                    SERVERFILTERING_URL = "203.0.113.30"
                    SERVERFILTERING_PAGEa = "203.0.113.30"
                    SERVERFILTERING_PAGEb = "http://www.filterportal.example/report.aspx"
                Case 3
                    SERVERFILTERING_IP1 = 62
                    SERVERFILTERING_IP2 = 128
                    SERVERFILTERING_IP3 = 58
                    SERVERFILTERING_IP4 = 196
                    SERVERFILTERING_TITLE = "KZV"
                    SERVERFILTERING_URL = "203.0.113.196"
                    SERVERFILTERING_PAGEa = "203.0.113.196"
                    SERVERFILTERING_PAGEb = "http://www.filterportal.example/report.aspx"
                Case 4
                    SERVERFILTERING_IP1 = 192
                    SERVERFILTERING_IP2 = 168
                    SERVERFILTERING_IP3 = 10
                    SERVERFILTERING_IP4 = 1
                    SERVERFILTERING_TITLE = "NTV"
                    SERVERFILTERING_URL = "192.168.10.1"
                    SERVERFILTERING_PAGEa = "192.168.10.1"
                    SERVERFILTERING_PAGEb = "http://www.filterportal.example/report.aspx"
            End Select
            SELECTED_ISP = ISP
        Catch ex As Exception
            ErrHnd("UTILS-SetServerFilteringValues - " & Err.Description)
        End Try
    End Function

    'REM Run at startup.
    'REM CurrentVersion\Run
    '---------------------------------------------------------------------------
    Public Function SetRegRunAtStartup(ByRef AppEXEName As String, Optional ByVal Mode As Integer = 1) As Boolean
		On Error GoTo DisplayER

        mRegTool.hKey = gl_Registry_Type
        mRegTool.RegistryPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\"
        If Mode = 1 Then
			With mRegTool
				VxdSaveSetting(.RegistryPath, "Run", "cydeTo", System.Windows.Forms.Application.ExecutablePath & " -autostart")
            End With
        Else
            With mRegTool
                VxdSaveSetting(.RegistryPath, "Run", "cydeTo", "")
            End With
        End If

L0:
		Exit Function
DisplayER:
		LastError = Err.Description
        ErrHnd("UTILS--SetRegRunAtStartup " & LastError)
        Resume L0

    End Function

End Module
