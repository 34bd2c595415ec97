Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

''' <summary>
''' Tray window of the filtering client. Its menu handlers run diagnostics, show the log, repair the
''' connection, switch user, refresh the site list and start uninstalling. Its timers apply blocked
''' hours, probe server filtering and check that the driver components are alive. cmdOK acts on
''' TheOption, which the menu handlers set before the form is shown.
''' </summary>
Friend Class FrmTray
    Inherits System.Windows.Forms.Form
    ' - Make sure ya'll have a reference to the active X library of Internet
    ' controls, set to C:\WINNT\System32\MSINET.OCX, or some such on your system!
    ' - Make sure you have this dll added to your project Interop.VXDCONNECTORLPLib.dll
    Public TheOption As Short
    ''' <summary>
    ''' Tick counter for Timer_Day; a check for updates runs when it passes 1440.
    ''' </summary>
    Public TheMinutes As Integer
    Dim Fs As Object
    Dim drvpath As String
    Dim strIP As String
    ''' <summary>
    ''' Internet control for most server requests; FrmTray_Load takes it from frmMain only when not
    ''' working offline.
    ''' </summary>
    Public TheInet As AxInetCtlsObjects.AxInet
    Dim StrResult As String
    ''' <summary>
    ''' Last action sent to the driver by TimerBlockedHours_Tick: 0 for blocked, 1 for open. It lets
    ''' the timer call the driver only when the state changes.
    ''' </summary>
    Private Prev_Block_Action As Integer
    ''' <summary>
    ''' True from the end of FrmTray_Load until a user action clears it. While it is true,
    ''' FrmTray_FormClosing refuses every close except a Windows shutdown.
    ''' </summary>
    Private JustLoaded As Boolean = False

    ''' <summary>
    ''' Values for TheOption; they decide which branch cmdOK_Click takes.
    ''' </summary>
    Private Const NONE_OPTION As Short = 0
    Private Const REMOVE_OPTION As Short = 1
    Private Const CHECK_OPTION As Short = 2
    Private Const REPAIR_CONNECTION_OPTION As Short = 3
    Private Shared WM_QUERYENDSESSION As Integer = 17
    Private Shared systemShutdown As Boolean = False


    ''' <summary>
    ''' Runs the action chosen by the last menu handler. Repair hands off to RepairConnection.
    ''' Remove needs the key verified in txtCode_TextChanged. Any other option just shrinks the form
    ''' back to its compact layout and restores the tray icon.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        Dim Comp As Object
        Try

            WriteToLog("frmTray-cmdOK_Click: TheOption Option is " & TheOption)

            ' RepairConnection resets the form and the tray icon itself, so the common tail below
            ' is skipped.
            If TheOption = REPAIR_CONNECTION_OPTION Then
                RepairConnection()
                Exit Sub
            End If

            Comp = CreateObject("Scripting.FileSystemObject")

            If TheOption = REMOVE_OPTION Then

                ' Both sides drop their first character before comparing, so only characters 2
                ' onward of the typed code must match the key. gl_CorrectKeyEntered must also
                ' still be set. For key "X12345", typing "Y12345" passes. On a mismatch the button
                ' is disabled and nothing is removed.
                If Strings.Right(gl_CorrectKeyCode, Len(gl_CorrectKeyCode) - 1) = Strings.Right(txtCode.Text, Len(txtCode.Text) - 1) And gl_CorrectKeyEntered Then
                Else
                    cmdOK.Enabled = False
                    Exit Sub
                End If

                ' The verified key is consumed here, so a second click cannot reuse it.
                gl_CorrectKeyCode = String.Empty
                gl_CorrectKeyEntered = False

                ' After removal the form is left in message-only mode before End_App is called.
                RemoveBlockingComponents()

                lblCode.Visible = False
                lblVolume.Visible = False
                txtCode.Visible = False
                lblMessage.Visible = True

                End_App("frmTray_cmdOK_Click", 96, False)
            End If

            If TheOption = CHECK_OPTION Then
            End If

            ' Default tail: collapse to the short layout (this clears lblMessage), put the
            ' connected icon back in the tray and stop the auto-hide timer started by FillFields.
            Resize_Renamed(NONE_OPTION)

            AddTrayIcon(Me.Handle.ToInt32, GetIcon(CNST_CONNECTED), WELLAVIO_MESSAGE_TITLE)

            Timer1.Enabled = False
            JustLoaded = False

        Catch eFrmTray_Click As Exception


            ErrHnd("FrmTray-Click " & Err.Description)
        End Try

    End Sub


    Private Sub FrmTray_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Show()
    End Sub

    Private Sub FrmTray_MouseMove(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        Dim Button As Short = eventArgs.Button \ &H100000
        Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
        Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
        Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)

    End Sub

    ''' <summary>
    ''' Minimizing hides the form instead. The state is set back to Normal so that mnuPopShow later
    ''' shows it at full size rather than still minimized.
    ''' </summary>
    Private Sub FrmTray_Resize(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        If WindowState = FormWindowState.Minimized Then
            Me.Hide()
            WindowState = FormWindowState.Normal
        End If
    End Sub

    ''' <summary>
    ''' WindowsShutDown is exempt so the session can end. Once any handler has cleared JustLoaded,
    ''' the close goes ahead.
    ''' </summary>
    Private Sub FrmTray_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        WriteToLog("Try to prevent the form from closing " & e.CloseReason)

        If JustLoaded And e.CloseReason <> CloseReason.WindowsShutDown Then
            Me.Visible = True
            e.Cancel = True
        Else
            WriteToLog("Justloaded was False")
            e.Cancel = False

        End If

    End Sub

    Public Sub mnuAddAddress_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuAddAddress.Click
        frmAddAddress.Show()
    End Sub

    ''' <summary>
    ''' Any exception from the upload is passed to ErrHnd and does not leave this handler.
    ''' </summary>
    Public Sub mnuDoCube_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDoCube.Click

        Try

            UploadBlockedAddresses()

        Catch eDoCube As Exception

            ErrHnd("FrmTray-mnuDoCube " & Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Builds a diagnostic report line by line in lblMessage. It checks for the setup program and
    ''' passthru driver files by OS major version, then appends a ping result and a name-based
    ''' server check. Me.Refresh after each step repaints the label so results appear while the
    ''' slower network checks run.
    ''' </summary>
    Public Sub mnuDiagnostics_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuDiagnostics.Click
        On Error GoTo ErrHandler

        ' CHECK_OPTION makes cmdOK_Click do nothing beyond restoring the compact form.
        TheOption = CHECK_OPTION

        lblCode.Visible = False

        ' Size 1 leaves lblMessage text in place; the next lines clear it explicitly.
        Resize_Renamed(1)
        lblMessage.Visible = True

        lblMessage.Text = ""
        lblVolume.Visible = False
        txtCode.Visible = False
        cmdOK.Enabled = True
        cmdOK.Text = Msg(CLOSE_WINDOW)

        Dim Wellavio_Exe As String
        ' Major version 5 keeps drivers under System_Directory\drivers. Major version 4 (below)
        ' looks directly in System_Directory. Other versions skip the file checks and go straight
        ' to the network checks.
        If OS.dwMajorVersion = 5 Then 'Windows 2000, 2003, Windows XP, SBS 2003 (Small Business Server 2003)
            Fs = CreateObject("Scripting.FileSystemObject")
            ' Collapses a doubled backslash when App_Path already ends in one. For example, "C:\"
            ' & "\Setup4.exe" gives "C:\\Setup4.exe", which becomes "C:\Setup4.exe".
            Wellavio_Exe = Replace(App_Path() & "\Setup4.exe", "\\", "\")
            ' This assignment replaces rather than appends, so the report starts fresh here.
            If Not Fs.FileExists(Wellavio_Exe) Then
                Resize_Renamed(1)
                lblMessage.Text = "S4-100 Failed" & vbNewLine
            Else
                lblMessage.Text = "S4-100 OK" & vbNewLine
            End If
            Me.Refresh()

            ' Fails only when neither the main nor the alternate passthru driver file exists.
            If Not Fs.FileExists(System_Directory & "\drivers\" & PASSTHRU_DRIVER) And Not Fs.FileExists(System_Directory & "\drivers\" & ALTERNATE_PASSTHRU_DRIVER) Then
                Resize_Renamed(1)
                lblMessage.Text = lblMessage.Text & "PT-101 failed" & vbNewLine
            Else
                lblMessage.Text = lblMessage.Text & "PT-101 OK" & vbNewLine
            End If
            Me.Refresh()

        End If

        If OS.dwMajorVersion = 4 Then 'Windows 98, ME, NT 4
            Fs = CreateObject("Scripting.FileSystemObject")
            Wellavio_Exe = Replace(App_Path() & "\Setup3.exe", "\\", "\")
            If Not Fs.FileExists(Wellavio_Exe) Then
                Resize_Renamed(1)
                lblMessage.Text = "S3-102 failed" & vbNewLine
            Else
                lblMessage.Text = "S3-102 OK" & vbNewLine
            End If
            ' Same either-driver rule as PT-101, but in the system directory itself.
            If Not Fs.FileExists(System_Directory & "\" & PASSTHRU_DRIVER) And Not Fs.FileExists(System_Directory & "\" & ALTERNATE_PASSTHRU_DRIVER) Then
                Resize_Renamed(1)
                lblMessage.Text = lblMessage.Text & "PT-103 failed" & vbNewLine
            Else
                lblMessage.Text = lblMessage.Text & "PT-103 OK" & vbNewLine
            End If
            Me.Refresh()

        End If

        lblMessage.Text = lblMessage.Text & CheckPing(1, "", "") & vbNewLine
        Me.Refresh()

        lblMessage.Text = lblMessage.Text & CheckConnectviaName() & vbNewLine
        Me.Refresh()

        lblMessage.Text = lblMessage.Text & Msg(END_OF_CHECKINGS)
        Me.Refresh()
        ' A raised error jumps to ErrHandler, which skips this line, so JustLoaded stays set.
        JustLoaded = False
        WriteToLog("Justload = false in mnuDiagnostics_Click")

exit_sub:

        Exit Sub

ErrHandler:

        ErrHnd("FrmTray-mnuDiagnostics/Click " & Err.Description)
        Resume exit_sub

    End Sub

    ''' <summary>
    ''' Appends every line of the log under WELLAVIO_TEMP_PATH to lblMessage and enlarges the form
    ''' to show it. If the file cannot be opened, ErrHnd reports it. JustLoaded is still cleared
    ''' because the handler resumes at exit_sub.
    ''' </summary>
    Public Sub mnuLog_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuLog.Click
        On Error GoTo ErrHandler


        Dim Fs As Object = CreateObject("Scripting.FileSystemObject")
        Dim Stream As Object
        ' Size 1 keeps any existing text, so repeated clicks append the log again below earlier
        ' output.
        Resize_Renamed(1)

        lblMessage.Text = lblMessage.Text & vbNewLine
        Dim Wellavio_Path As String = Replace(WELLAVIO_TEMP_PATH & "\" & "Wellavio.log", "\\", "\")
        Stream = Fs.OpenTextFile(Wellavio_Path, ForReading)
        Dim OneLine As String
        ' The stream is read to AtEndOfStream, so an empty file adds only the separator line.
        While Not (Stream.AtEndOfStream)
            OneLine = Stream.ReadLine()
            lblMessage.Text = lblMessage.Text & OneLine & vbNewLine
        End While
        Stream.Close()
        lblMessage.Text = lblMessage.Text & " ------- - -------"

exit_sub:

        Fs = Nothing
        WriteToLog("Justload = false in mnuLog_Click")
        JustLoaded = False
        Exit Sub
ErrHandler:

        ErrHnd("FrmTray-mnuLogClick " & Err.Description)
        Resume exit_sub
    End Sub

    ''' <summary>
    ''' Opens the web management page in the default handler for URLs. USER_VAADA picks the page.
    ''' Parameter 1 is the user id, 2 is gl_TempKey, 3 is the language, and 4 is always empty
    ''' because TempKey is reset to "".
    ''' </summary>
    Public Sub mnuOpenExplorer_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuOpenExplorer.Click
        Dim TempKey As String
        Dim TheURL As String
        Dim TempKeyCode As New VB6.FixedLengthString(250)

        TempKey = ""

        If USER_VAADA Then
            TheURL = WELLAVIO_URL_INIT & "MySites_vaada.aspx" & "?1=" & MakeUserID() & "&2=" & gl_TempKey & "&3=" & TheLanguage & "&4=" & TempKey & "&category=0&sameList=0&sort=0&startIndex=0"
        Else
            TheURL = WELLAVIO_URL_INIT & "Main.aspx" & "?1=" & MakeUserID() & "&2=" & gl_TempKey & "&3=" & TheLanguage & "&4=" & TempKey
        End If

        WriteToLog("Justload = false in mnuOpenExplorer_Click")
        JustLoaded = False
        ' Process.Start with a URL hands it to the shell, so the form does not wait for the
        ' browser.
        Process.Start(TheURL)

    End Sub

    Public Sub mnuPreUninstallation_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPreUninstallation.Click
        PlayMonoMedia()
    End Sub

    ''' <summary>
    ''' Uninstall flow built on PlayStereoMedia's result. Result 2 shows the pre-uninstall dialog
    ''' with a locally derived key. Result 1 asks the user to confirm (message 106), then removes
    ''' the components. Result 0 does nothing. Returns True only when the app was ended, and False
    ''' on refusal, a failure or an exception.
    ''' </summary>
    Public Function PlayMonoMedia() As Boolean
        Dim temp_int As Integer
        Dim retval As Integer
        Dim findkey As String = String.Empty

        Try
            gl_UninstallCode = ""
            ' findkey is passed ByRef and is filled only on the result-2 path.
            retval = PlayStereoMedia(findkey)

            ' Result 2 means the server gave no answer after its retries. The form is shown
            ' modelessly (style 0) and the digits-only key is stored for frmPreUninstall.
            If retval = 2 Then
                VB6.ShowForm(Me, 0)
                cmdOK.Enabled = True
                cmdOK.Text = Msg(CLOSE_WINDOW)
                TheOption = NONE_OPTION
                txtCode.Visible = False

                ' Swaps the horizontal positions of the code box and the volume label to mirror
                ' the right-to-left Hebrew layout for English.
                If TheLanguage = "EN" Then

                    temp_int = txtCode.Left
                    txtCode.Left = lblVolume.Left
                    lblVolume.Left = temp_int
                    lblCode.Text = "Key"

                End If
                gl_UninstallCode = findkey

                ' ShowDialog blocks here until frmPreUninstall closes; only then does End_App run.
                frmPreUninstall.ShowDialog()

                End_App("PlayMonoMedia: ", 96, False)

                PlayMonoMedia = True
                Exit Function
            ElseIf retval = 1 Then
                ' Result 1 means the server confirmed the local hash. Removal still needs a Yes to
                ' message 106.
                If Message(106, vbYesNo, "cydeTo") = vbYes Then

                    RemoveBlockingComponents()

                    lblCode.Visible = False
                    lblVolume.Visible = False
                    txtCode.Visible = False
                    lblMessage.Visible = True

                    End_App("PlayMonoMedia: ", 96, False)

                    PlayMonoMedia = True
                    Exit Function
                Else
                    PlayMonoMedia = False
                    Exit Function
                End If
            ElseIf retval = 0 Then
                PlayMonoMedia = False
                Exit Function
            End If

            ' Reached only for a result other than 0, 1 or 2.
            PlayMonoMedia = False

        Catch ex As Exception
            ErrHnd("Comm-PlayMonoMedia: " & Err.Description)
        End Try
    End Function

    ''' <summary>
    ''' Puts the form into repair mode: TheOption becomes REPAIR_CONNECTION_OPTION and the button
    ''' text changes. FillFields enlarges the form and starts the 65-second Timer1 that later resets
    ''' and hides it. Versions below major 5 get the WRONG_OS message instead.
    ''' </summary>
    Public Sub mnuRepair_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRepair.Click
        On Error GoTo ErrHandler

        If OS.dwMajorVersion < 5 Then
            Message(WRONG_OS, vbOKOnly)
            Exit Sub
        End If

        TheOption = REPAIR_CONNECTION_OPTION
        cmdOK.Text = Msg(REPAIR_MSG)
        lblMessage.Text = ""
        ' Size 0 first clears lblMessage; FillFields then switches to the tall layout.
        Resize_Renamed(0)
        FillFields()
        WriteToLog("Justload = false in mnuRepair_Click")
        JustLoaded = False
exit_sub:
        Exit Sub
ErrHandler:

        ErrHnd("FrmTray-mnuRepair_Click " & Err.Description)
        Resume exit_sub
    End Sub

    Public Sub mnuSettings_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSettings.Click
        If TheLanguage = "HE" Then
            frmSettings.Show()
        Else
            frmSettings_en.Show()
        End If

    End Sub

    ''' <summary>
    ''' Re-runs login and replaces the stored credentials. InitGlobals and GL_BYPASS_LOGIN = False
    ''' force the login dialog to prompt. The dialog's values arrive through TheUsername and
    ''' ThePassword.
    ''' </summary>
    Public Sub mnuSwitchUser_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuSwitchUser.Click
        On Error GoTo ErrHandler

        ' Declared before the again1 label, so the count survives each retry jump. A fourth
        ' failure (attempts reaching 4) gives up with CANNOT_VALIDATE_USER.
        Dim attempts As Short = 0
        Dim NewUserName As String
        Dim NewPassword As String

        InitGlobals()
        GL_BYPASS_LOGIN = False

again1:
        If TheLanguage = "HE" Then
            frmLogin.ShowDialog()
            NewUserName = TheUsername
            NewPassword = ThePassword
        Else
            frmLogin_en.ShowDialog()
            NewUserName = TheUsername
            NewPassword = ThePassword
        End If
        ' The new credentials are written to the registry encrypted before ValidateUser runs, so
        ' they stay saved even if validation fails.
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Password", RegistryHdl.Encrypt(NewPassword))
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "UserName", RegistryHdl.Encrypt(NewUserName))

        ' On success the driver is blocked first, then reopened wholesale for admin, super-admin
        ' or open-all users, and the server site is enabled before the site list is fetched.
        If ValidateUser() Then
            gl_UserName = NewUserName
            gl_Password = NewPassword
            BlockVxd("Comm-mnuSwitchUser_Click")

            If gl_UserAccess = ACCESS_ADMIN Or gl_UserAccess = SUPER_ADMIN Or USER_OPEN_ALL_SITES Then
                oVxD.Action(IO_CONTROL_CODE_ALLOW_ALL, 256, 256, 256, 256, 256, 255)
                If Not NooVxDDr Then
                End If
            End If

            EnableWellavioSite()
            ' If GetSites fails the handler returns early and JustLoaded is not cleared.
            If Not GetSites() Then
                Exit Sub
            End If
        Else
            attempts = attempts + 1
            If attempts > 3 Then
                Message(CANNOT_VALIDATE_USER, vbOKOnly, WELLAVIO_MESSAGE_TITLE)
                GoTo exit_sub
            Else
                GL_BYPASS_LOGIN = False
                GoTo again1
            End If

        End If

        WriteToLog("Justload = false in mnuSwitchUser_Click")
        JustLoaded = False
exit_sub:
        Exit Sub
ErrHandler:
        ErrHnd("FrmTray-mnuSwitchUser " & Err.Description)
        Resume exit_sub
    End Sub

    Public Sub mnuUpdateSitesList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuUpdateSitesList.Click
        UpdateSitesList()
    End Sub

    ''' <summary>
    ''' Appends the application version as A&lt;major&gt;.&lt;minor&gt;.&lt;revision&gt; and the
    ''' file version of VxDconnectorLP.dll in the system directory. Any exception is swallowed, so a
    ''' missing file leaves the label with whatever was written so far.
    ''' </summary>
    Public Sub mnuVersion_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuVersion.Click

        Try
            Resize_Renamed(1)
            lblMessage.Visible = True
            lblMessage.Text = lblMessage.Text & vbNewLine
            lblMessage.Text = lblMessage.Text & "A" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision

            lblMessage.Text = lblMessage.Text & vbNewLine & "V " & GetFileVersionInformation(System_Directory & "\VxDconnectorLP.dll")

            WriteToLog("Justload = false in mnuVersion_Click")
            JustLoaded = False
        Catch
            'do nothing

        End Try

    End Sub


    ''' <summary>
    ''' Counts ticks in TheMinutes. On the tick that takes the count past 1440 (the 1441st), it
    ''' resets to 0 and calls CheckUpdate(True, 0, 0).
    ''' </summary>
    Private Sub Timer_Day_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer_Day.Tick


        TheMinutes = TheMinutes + 1

        If TheMinutes > 1440 Then

            TheMinutes = 0
            CheckUpdate(True, 0, 0)
        End If

    End Sub

    ''' <summary>
    ''' Notifies the server through UpdateTime.aspx with the user id. Force = True bypasses both
    ''' NO_MINUTE_UPDATE and USER_DONT_UPDATE_TIME, but never WORKING_OFFLINE. The response goes
    ''' into a local that shadows the field of the same name and is not used.
    ''' </summary>
    Public Sub updateTime(ByRef Force As Boolean, ByVal origin As String)
        Dim StrResult As String

        On Error GoTo ErrHandler

        If WORKING_OFFLINE Then Exit Sub

        If Not NO_MINUTE_UPDATE Or Force Then
            If Not USER_DONT_UPDATE_TIME Or Force Then
                SetProxy(Inet_Tray)
                ' OpenURL with icString blocks until the response text arrives, after SetProxy has
                ' configured Inet_Tray.
                StrResult = Inet_Tray.OpenURL(WELLAVIO_URL_INIT & "UpdateTime.aspx?UserID=" & MakeUserID(), InetCtlsObjects.DataTypeConstants.icString)
            End If
        End If

        WriteToLog("Justload = false in UpdateTime from " & origin)
        JustLoaded = False

exit_sub:

        Exit Sub

ErrHandler:
        ErrHnd("FrmTray-UpdateTime " & Err.Description)
        Resume exit_sub
    End Sub

    ''' <summary>
    ''' Fires once after FillFields, 65 seconds later by its interval. It puts the form back to its
    ''' default state (Close button, NONE_OPTION, compact layout, connected tray icon), hides the
    ''' window and stops itself.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick

        ' Is there a need to re-invoke Main()?
        If GL_TRAY_STATE And GL_DEBUG_STATE And WORKING_OFFLINE And THE_COMPUTER_IS_NOT_CONNECTED_STATE Then
            End_App("StartMain", 0, False)
        End If
        lblCode.Visible = False
        lblVolume.Visible = False
        txtCode.Visible = False
        lblMessage.Visible = True
        cmdOK.Enabled = True
        cmdOK.Text = Msg(CLOSE_WINDOW)
        TheOption = NONE_OPTION

        Resize_Renamed(0)
        AddTrayIcon(Me.Handle.ToInt32, GetIcon(CNST_CONNECTED), WELLAVIO_MESSAGE_TITLE)

        Me.Visible = False
        Timer1.Enabled = False

    End Sub
    ''' <summary>
    ''' Started by FrmTray_Load with a 7000 ms interval when either mode flag is set. Each tick
    ''' re-runs the server check with blocking allowed when the server is unreachable.
    ''' </summary>
    Private Sub TimerServerFiltering_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TimerServerFiltering.Tick

        If SERVER_FILTERING_MODE Or AUTOSTART_MODE Then
            CheckServerFilteringMode(True)
        End If

    End Sub

    ''' <summary>
    ''' Enables cmdOK only when the typed code matches gl_UninstallCode from its second character
    ''' on, as cmdOK_Click checks again. Texts of one character or less leave the button and flags
    ''' untouched.
    ''' </summary>
    Private Sub txtCode_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCode.TextChanged
        Dim tempText As String = Trim(txtCode.Text)
        Dim tempKey As String

        tempKey = Trim(gl_UninstallCode)

        WriteToLog("Comm-txtCode_TextChanged - txtCode_ changed")

        If Len(Trim(tempText)) > 1 Then

            ' Surrounding blanks are trimmed on both sides before the first character is dropped.
            ' For key "A987" the entries " B987 " and "A987" both match.
            If Strings.Right(tempText, Len(tempText) - 1) = Strings.Right(tempKey, Len(tempKey) - 1) Then
                cmdOK.Enabled = True
                gl_CorrectKeyEntered = True
                gl_CorrectKeyCode = tempKey
            Else
                cmdOK.Enabled = False
                gl_CorrectKeyEntered = False
            End If
        End If

        WriteToLog("Justload = false in txtCode_TextChanged")
        JustLoaded = False

    End Sub

    ''' <summary>
    ''' Switches between two layouts, given in twips and converted to pixels. Size 1 is a tall
    ''' window with a large message area. Any other value is a short window and clears lblMessage.
    ''' At 96 DPI, 15 twips make a pixel, so 5310 twips is 354 px and 2430 twips is 162 px.
    ''' </summary>
    Public Sub Resize_Renamed(ByRef iSize As Short)
        On Error GoTo ErrHandler

        If iSize = 1 Then
            lblMessage.Height = VB6.TwipsToPixelsY(3015)
            Me.Height = VB6.TwipsToPixelsY(5310)
            cmdOK.Top = VB6.TwipsToPixelsY(3960)
        Else
            lblMessage.Text = ""
            lblMessage.Height = VB6.TwipsToPixelsY(300)
            Me.Height = VB6.TwipsToPixelsY(2430)
            cmdOK.Top = VB6.TwipsToPixelsY(1200)

        End If
exit_sub:
        Exit Sub
ErrHandler:

        ErrHnd("FrmTray-Resize " & Err.Description)
        Resume exit_sub
    End Sub

    ''' <summary>
    ''' Contacts the server by raw IP. Success is any non-empty reply from Init.aspx, whatever it
    ''' contains.
    ''' </summary>
    Private Function CheckConnectviaIP() As String
        On Error GoTo ErrHandler
        Dim Result As String
        Dim Outcome As String = "Check cydeTo IP Failed"
        Dim InetCtl As AxInetCtlsObjects.AxInet = Inet

        InetCtl.AccessType = InetCtlsObjects.AccessConstants.icDirect

        ' An empty or all-zero stored address is replaced by the dotted form of IP_Wellavio0..3,
        ' and that value is saved back to the registry.
        strIP = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "ServerIP")
        If strIP = "" Or strIP = "0.0.0.0" Then
            RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "ServerIP", IP_Wellavio0 & "." & IP_Wellavio1 & "." & IP_Wellavio2 & "." & IP_Wellavio3)

            strIP = IP_Wellavio0 & "." & IP_Wellavio1 & "." & IP_Wellavio2 & "." & IP_Wellavio3
        End If

        ' The address is handed to the driver through oVxD.AddURL before the request is made.
        oVxD.AddURL(strIP, 1, 1, 123)

        If bPureNetEdition Then
            SetProxy(InetCtl)
            Result = InetCtl.OpenURL("http://" & strIP & "/Init.aspx?PureNet=1", InetCtlsObjects.DataTypeConstants.icString)

        Else
            SetProxy(InetCtl)
            Result = InetCtl.OpenURL("http://" & strIP & "/Init.aspx", InetCtlsObjects.DataTypeConstants.icString)

        End If

        If Result = "" Then
            Outcome = "Check cydeTo IP Failed"
        Else
            Outcome = "Check cydeTo IP OK"
        End If

        WriteToLog("Justload = false in CheckConnectViaIP")
        JustLoaded = False
exit_sub:

        CheckConnectviaIP = Outcome

        Exit Function
ErrHandler:
        Result = "FrmTray-CheckConnectviaIP " & Err.Description

        ErrHnd(Result)
        Resume exit_sub

    End Function

    ''' <summary>
    ''' Contacts the server by host name. It is OK only if the reply contains "InitComm". If an
    ''' error is raised, the initial "Check DNS Failed" is what the caller receives.
    ''' </summary>
    Public Function CheckConnectviaName() As String
        On Error GoTo ErrHandler

        CheckConnectviaName = "Check DNS Failed"

        Dim Result As String
        Dim ns As String
        Dim InetCtl As AxInetCtlsObjects.AxInet = Inet

        InetCtl.AccessType = InetCtlsObjects.AccessConstants.icDirect
        ns = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "ServerName")
        If ns = "" Then
            ns = VB.Left(WELLAVIO_URL_INIT, Len(WELLAVIO_URL_INIT) - 1)
            RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "ServerName", ns)
        End If
        If bPureNetEdition Then

            SetProxy(InetCtl)
            Result = InetCtl.OpenURL(ns & "/Init.aspx?PureNet=1", InetCtlsObjects.DataTypeConstants.icString)
        Else
            SetProxy(InetCtl)
            Result = InetCtl.OpenURL(ns & "/Init.aspx", InetCtlsObjects.DataTypeConstants.icString)

        End If

        If InStr(Result, "InitComm") = 0 Then
            CheckConnectviaName = "DNS Resolution Failed"
        Else
            CheckConnectviaName = "DNS Resolution OK"
        End If

        WriteToLog("Justload = false in CheckConnectviaName")
        JustLoaded = False

exit_sub:

        Exit Function
ErrHandler:
        ns = "FrmTray-CheckConnectviaName " & Err.Description
        ErrHnd(ns)
        Resume exit_sub

    End Function

    ''' <summary>
    ''' Verifies the driver's blocking: it disables a test URL, waits 1.5 s and requests Init.aspx.
    ''' The inverse of CheckConnectviaName, since a missing "InitComm" means the block worked.
    ''' </summary>
    Private Function CheckBlock() As String

        On Error GoTo ErrHandler

        Dim Result As String
        Dim ns As String

        CheckBlock = "Block URL failed"
        Dim InetCtl As AxInetCtlsObjects.AxInet = Inet
        InetCtl.AccessType = InetCtlsObjects.AccessConstants.icDirect
        ns = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "ServerName")
        If ns = "" Then
            ns = VB.Left(WELLAVIO_URL_INIT, Len(WELLAVIO_URL_INIT) - 1)
            RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "ServerName", ns)
        End If
        oVxD.DisableURL("www.webfilter.example")

        System.Threading.Thread.Sleep(1500)
        ' From here errors are skipped rather than handled. A request that raises leaves Result
        ' empty, which is reported as "Block URL OK".
        On Error Resume Next

        If bPureNetEdition Then

            SetProxy(InetCtl)
            Result = InetCtl.OpenURL(ns & "/Init.aspx?PureNet=1", InetCtlsObjects.DataTypeConstants.icString)
        Else
            SetProxy(InetCtl)
            Result = InetCtl.OpenURL(ns & "/Init.aspx", InetCtlsObjects.DataTypeConstants.icString)

        End If

        If InStr(Result, "InitComm") = 0 Then
            CheckBlock = "Block URL OK"
        Else
            CheckBlock = "WARNING: Block URL test failed, No blocking"
        End If

        WriteToLog("Justload = false in CheckBlock")
        JustLoaded = False

exit_sub:
        Exit Function
ErrHandler:
        ns = "FrmTray-CheckBlock " & Err.Description
        ErrHnd(ns)
        Resume exit_sub

    End Function

    ''' <summary>
    ''' Verifies the reverse of CheckBlock: it enables a test URL in the driver, waits 1.5 s and
    ''' expects "InitComm" from Init.aspx through TheInet.
    ''' </summary>
    Private Function CheckAllowAccess() As String

        On Error GoTo ErrHandler

        Dim Result As String
        Dim ns As String

        CheckAllowAccess = "Open URL failed"
        Dim InetCtl As AxInetCtlsObjects.AxInet = Inet
        InetCtl.AccessType = InetCtlsObjects.AccessConstants.icDirect
        ' The stored ServerIP is only initialized here when empty; it is not used for the request
        ' below.
        ns = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "ServerIP")
        If ns = "" Then
            RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "ServerIP", IP_Wellavio0 & "." & IP_Wellavio1 & "." & IP_Wellavio2 & "." & IP_Wellavio3)
        End If
        oVxD.EnableURL("www.webfilter.example")
        System.Threading.Thread.Sleep(1500)
        If bPureNetEdition Then
            SetProxy(TheInet)
            Result = TheInet.OpenURL("http://www.webfilter.example/Init.aspx?PureNet=1", InetCtlsObjects.DataTypeConstants.icString)
        Else
            SetProxy(TheInet)
            Result = TheInet.OpenURL("http://www.webfilter.example/Init.aspx", InetCtlsObjects.DataTypeConstants.icString)
        End If

        If InStr(Result, "InitComm") = 0 Then
            CheckAllowAccess = "Open cydeTo URL Failed"
        Else
            CheckAllowAccess = "Open cydeTo URL OK"
        End If

        WriteToLog("Justload = false in CheckAllowAccess")
        JustLoaded = False

exit_sub:
        Exit Function
ErrHandler:

        ns = "FrmTray-CheckAllowAccess " & Err.Description
        ErrHnd(ns)
        Resume exit_sub

    End Function

    ''' <summary>
    ''' Downloads the allowed-sites list and hands it to ScanAllowedSites. SetLastUpdated runs only
    ''' if parsing succeeds. UPDATING_LIST is raised for the duration and cleared at exit_sub,
    ''' including after an error.
    ''' </summary>
    Private Sub UpdateSitesList()
        Dim ParString As String = ""
        Dim UserName As String = ""

        On Error GoTo ErrHandler

        UPDATING_LIST = True
        ' The driver is blocked and the server site enabled before the download.
        BlockVxd("Comm-UpdateSitesList")
        EnableWellavioSite()

        ' A numeric user id of 0, including non-numeric text, which Val turns into 0, makes the
        ' handler look up a stored user first. It stops with NO_DEFINED_USER if there is none.
        If Val(gl_UserID) = 0 Then
            GetUser(ParString, UserName)
            If ParString <> "" Then
                gl_UserName = ParString
            Else
                Message(NO_DEFINED_USER, vbOKOnly)
                Exit Sub
            End If

        End If

        ParString = "?UserID=" & MakeUserID() & "&2=1"
        SetProxy(TheInet)
        StrResult = TheInet.OpenURL(WELLAVIO_URL_INIT & "GetAllowedSites.aspx" & ParString, InetCtlsObjects.DataTypeConstants.icString)
        If ScanAllowedSites(StrResult, False) Then
            SetLastUpdated()
        Else
            MsgBox("Invalid Sites", MsgBoxStyle.OkOnly, WELLAVIO_MESSAGE_TITLE)
        End If

        WriteToLog("Justload = false in UpdateSitesList")
        JustLoaded = False

exit_sub:
        UPDATING_LIST = False
        Exit Sub

ErrHandler:

        ErrHnd("FrmTray-UpdateSitesList " & Err.Description)
        Resume exit_sub

    End Sub

    ''' <summary>
    ''' Shuts the app down once. TERMINATING_APP guards against a second run. If End_App refuses, it
    ''' returns False and the tray icon stays. Otherwise the icon is removed and a forced time
    ''' update is sent to the server.
    ''' </summary>
    Public Function End_cydeTo(ByVal Origin As String) As Boolean

        Try

            WriteToLog("End_Wellavio): from " & Origin)
            If Not TERMINATING_APP Then

                Block_App = True

                If Not End_App("End_cydeTo", TERMINATING, True) Then
                    End_cydeTo = False
                    Exit Function
                End If

                RemoveTrayIcon()
                updateTime(True, "FrmTray-End_cydeTo")

            End If
            JustLoaded = False

        Catch ex As Exception
            ErrHnd("Comm-End_cydeTo " & Err.Description)
        End Try
    End Function

    Private Sub FillFields_old()
        ' This function simply Fills In the Volume Serial Number and poses
        Dim VolNumString As String
        Dim VolNum As String
        Dim d As Object
        Dim key As Integer
        Dim thedate As String
        Dim multiplier As Double
        Dim currtime As Date
        Dim thedrvtype As String

        multiplier = 10000
        currtime = Now
        ' The OLE Automation date counts days, so multiplying by 10000 changes key every 1/10000
        ' day, about 8.64 seconds.
        key = multiplier * currtime.ToOADate
        Debug.Print(CStr(key))
        '
        Resize_Renamed(1)
        cmdOK.Enabled = False
        lblCode.Visible = True
        lblMessage.Visible = True
        lblVolume.Visible = True
        txtCode.Visible = False

        drvpath = App_Path()
        Fs = CreateObject("Scripting.FileSystemObject")
        d = Fs.GetDrive(Fs.GetDriveName(Fs.GetAbsolutePathName(drvpath)))
        ' Note: For drives that do Not (Or cannot) have names, such as a drive mapped to a network share, the trailing backslash() needs to be included (for example, "E:")
        Select Case d.DriveType
            Case 0 : thedrvtype = "Unknown"
            Case 1 : thedrvtype = "Removable"
            Case 2 : thedrvtype = "Fixed"
            Case 3 : thedrvtype = "Network"
            Case 4 : thedrvtype = "CD-ROM"
            Case 5 : thedrvtype = "RAM Disk"
        End Select
        VolNumString = d.SerialNumber
        ' The drive serial is combined with a fixed offset and key. lblVolume shows the absolute
        ' value of the sum.
        VolNumString = CStr(CDbl(VolNumString) + 11241601 + key)
        lblVolume.Text = CStr(Math.Abs(CDbl(VolNumString)))
        Timer1.Interval = 65000
        Timer1.Enabled = True
        WriteToLog("Justload = false in Fill_Fields")
        JustLoaded = False
    End Sub

    ''' <summary>
    ''' Prepares the tall layout for repair mode with cmdOK disabled and the code box and volume
    ''' label hidden. It then starts Timer1 so the form resets and hides itself after 65 seconds.
    ''' </summary>
    Private Sub FillFields()

        Resize_Renamed(1)
        cmdOK.Enabled = False
        lblCode.Visible = True
        lblMessage.Visible = True
        txtCode.Visible = False

        lblVolume.Visible = False
        Timer1.Interval = 65000
        Timer1.Enabled = True

    End Sub

    ''' <summary>
    ''' Installs the LSP service and the LSP only where each is missing, so repeated repairs do not
    ''' reinstall them. The exit_sub block resets the form and hides it even after an error, because
    ''' ErrHandler resumes there.
    ''' </summary>
    Public Sub RepairConnection()
        On Error GoTo ErrHandler


        If Not LSP_IsServiceInstalled() Then
            LSP_InstallService()
        End If

        If Not LSP_IsLSPInstalled() Then
            LSP_InstallLSP()
        End If

        Message(LINE_REPAIRED, vbOKOnly) 'Inform the user of the options available for Repair

exit_sub:

        lblCode.Visible = False
        lblVolume.Visible = False
        txtCode.Visible = False
        lblMessage.Visible = True
        lblVolume.Text = ""
        txtCode.Text = ""

        cmdOK.Enabled = True
        cmdOK.Text = Msg(CLOSE_WINDOW)
        TheOption = NONE_OPTION
        Resize_Renamed(0)

        AddTrayIcon(Me.Handle.ToInt32, GetIcon(CNST_CONNECTED), WELLAVIO_MESSAGE_TITLE)

        Me.Visible = False

        JustLoaded = False
        WriteToLog("Justload = false in RepairConnection")
        Exit Sub

ErrHandler:
        ErrHnd("FrmTray-RepairConnection " & Err.Description)
        Resume exit_sub

    End Sub

    ''' <summary>
    ''' Decides whether the machine is on a server-filtering line and, failing that, whether the web
    ''' server is reachable. It first tries the saved ISP, then each ISP from 1 to NUMBER_OF_ISPs,
    ''' and finally checks Init.aspx in autostart mode. Returns True only on a match or a reachable
    ''' server. Otherwise it returns False and, when BlockIfNotAccessible is set, blocks the driver.
    ''' </summary>
    Public Function CheckServerFilteringMode(ByRef BlockIfNotAccessible As Boolean) As Boolean

        On Error GoTo ErrHandler

        Dim i As Short
        Dim Result As String

        If SERVER_FILTERING_MODE Then

            ' A previously chosen ISP is probed first. If its page lacks the title, control falls
            ' through to the full ISP loop below.
            If SELECTED_ISP > 0 Then

                ' The ISP's address and URL are added to the driver before the page request.
                oVxD.Action(IO_CONTROL_CODE_ADD_IPADDR, SERVERFILTERING_IP1, SERVERFILTERING_IP2, SERVERFILTERING_IP3, SERVERFILTERING_IP4, 0, 255)
                oVxD.AddURL(SERVERFILTERING_URL, 1, 1, 123)

                SetProxy(TheInet)
                Result = TheInet.OpenURL(SERVERFILTERING_PAGEa, InetCtlsObjects.DataTypeConstants.icString)

                WriteToLog("Comm-CheckServerFilteringMode - CheckServerFilteringMode(1_0) " & VB.Left(Result, 500))

                ' Line breaks are removed before the title test and before the title is stripped
                ' to obtain the user name.
                Result = Replace(Result, Chr(13), "")
                Result = Replace(Result, Chr(10), "")

                If InStr(Result, SERVERFILTERING_TITLE) Then
                    SERVER_FILTERING_MODE = True

                    ' Whatever page text remains after removing the title becomes gl_UserName.
                    gl_UserName = Replace(Result, SERVERFILTERING_TITLE, "")

                    WriteToLog("Comm-CheckServerFilteringMode - CheckServerFilteringMode(1_1) Entering Safeline Mode")
                    CheckServerFilteringMode = True

                    ' The second page is requested only until the user is authenticated once;
                    ' later ticks skip it.
                    If Not SF_User_Authenticated Then
                        WriteToLog("Comm-CheckServerFilteringMode -  SERVERFILTERING_PAGEb")

                        SetProxy(TheInet)
                        Result = TheInet.OpenURL(SERVERFILTERING_PAGEb & "?UserName=" & gl_UserName & "&Password=SERVER_FILTER_PASSWORD" & "&Language=" & TheLanguage & _
                        "&D=" & GetSerialNumber() & "&V=" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision & "&CPN=" & ComputerName, InetCtlsObjects.DataTypeConstants.icString)

                        WriteToLog("Comm-CheckServerFilteringMode - #Pageb Received" & Result)

                        ' The reply must contain "eNTVOK". Anything else blocks the driver, marks
                        ' the driver as not OK and returns False.
                        If InStr(Result, "eNTVOK") > 0 Then
                            SetServerFilteringTrue()
                            Driver_OK = True
                            SF_User_Authenticated = True
                            CheckServerFilteringMode = True
                            WriteToLog("Comm-CheckServerFilteringMode - Server did acknowledge")
                        Else
                            Driver_OK = False
                            CheckServerFilteringMode = False

                            BlockVxd("Comm-CheckServerFilteringMode")
                            WriteToLog("Comm-CheckServerFilteringMode - Server did not acknowledge")
                            SF_User_Authenticated = False
                            Exit Function
                        End If
                    End If
                    ' Unprotect Plugins

                    oVxD.Action(IO_CONTROL_DRIVER_INITIALIZED, 1, 0, 0, 0, 0, 0) ' 1 = Unprotect plugins

                    ' Reached only on success. The IO_CONTROL_DRIVER_INITIALIZED call above is
                    ' skipped when authentication fails.
                    Exit Function

                End If

            End If

            ' else NOT SELECED_ISP

            For i = 1 To NUMBER_OF_ISPs
                ' Loads the SERVERFILTERING_* values for ISP index i before each probe.
                SetServerFilteringValues(i)

                oVxD.Action(IO_CONTROL_CODE_ADD_IPADDR, SERVERFILTERING_IP1, SERVERFILTERING_IP2, SERVERFILTERING_IP3, SERVERFILTERING_IP4, 0, 255)
                oVxD.AddURL(SERVERFILTERING_URL, 1, 1, 123)

                SetProxy(TheInet)
                Result = TheInet.OpenURL(SERVERFILTERING_PAGEa, InetCtlsObjects.DataTypeConstants.icString)
                WriteToLog("Comm-CheckServerFilteringMode - CheckServerFilteringMode(1_2) " & SERVERFILTERING_PAGEa & " " & VB.Left(Result, 500))

                Result = Replace(Result, Chr(13), "")
                Result = Replace(Result, Chr(10), "")

                If InStr(Result, SERVERFILTERING_TITLE) Then

                    WriteToLog("Comm-CheckServerFilteringMode - CheckServerFilteringMode(1_3) Entering Safeline Mode")
                    CheckServerFilteringMode = True

                    ' The matching index and the encrypted URL are saved, so the next run can
                    ' probe this ISP first.
                    RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "UseISP", i)
                    RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "ISP", QuickEncrypt(SERVERFILTERING_URL, "ENCRYPTION_KEY_PLACEHOLDER"))
                    SetServerFilteringTrue()
                    Exit Function
                End If

            Next i

            ' With no ISP matched and BlockIfNotAccessible False, it returns False without
            ' blocking.
            If Not BlockIfNotAccessible Then Exit Function

            WriteToLog("Comm-CheckServerFilteringMode - (1_2) Computer is not on the safe line")
            BlockVxd("Comm-CheckServerFilteringMode")
            ErrHnd("#FrmTray-CheckServerFilteringMode(1_4) Remove ALL")
        End If

        ' Reached when server filtering is off, or after blocking for an unmatched ISP. A reply
        ' containing "InitComm" marks the machine as connected.
        If AUTOSTART_MODE Then
            If bPureNetEdition Then
                SetProxy(TheInet)
                Result = TheInet.OpenURL(WELLAVIO_URL_INIT & "Init.aspx?PureNet=1", InetCtlsObjects.DataTypeConstants.icString)
            Else
                SetProxy(TheInet)
                Result = TheInet.OpenURL(WELLAVIO_URL_INIT & "Init.aspx", InetCtlsObjects.DataTypeConstants.icString)

            End If

            If InStr(Result, "InitComm") Then
                CheckServerFilteringMode = True
                gl_ConnectedToEthernet = True
            Else

                CheckServerFilteringMode = False
                gl_ConnectedToEthernet = False
                Exit Function
            End If
        End If

        JustLoaded = False
        WriteToLog("Justload = false in  CheckServerFilteringMode")

exit_sub:

        Exit Function
ErrHandler:
        Dim errStr As String

        errStr = "FrmTray-CheckServerFilteringMode " & Err.Description
        ErrHnd(errStr)
        Resume exit_sub
    End Function

    ''' <summary>
    ''' Exits the application through End_cydeTo rather than closing the form, which
    ''' FrmTray_FormClosing may refuse.
    ''' </summary>
    Public Sub mnuPopRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopRemove.Click

        End_cydeTo("frmtray_mnuPopRemove_Click")

    End Sub

    Public Sub mnuPopShow_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuPopShow.Click
        Me.Show()
        Me.Visible = True
    End Sub

    ''' <summary>
    ''' Starts RemoteWellavio.exe from the Apps folder under App_Path through DoProcess.
    ''' </summary>
    Public Sub mnuRemoteAssistance_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles mnuRemoteAssistance.Click
        DoProcess(App_Path() & "\Apps\RemoteWellavio.exe", ProcessWindowStyle.Normal, 1000, "", "")
    End Sub

    ''' <summary>
    ''' Starts the blocked-hours schedule. An empty gl_BlockedHours leaves the timer off. Otherwise
    ''' the current time is captured once, and each 60000 ms tick advances that copy by a minute
    ''' instead of reading the clock again.
    ''' </summary>
    Public Sub SetBlockedHours()
        Try

            If gl_BlockedHours = "" Then Exit Sub
            gl_blockedHours_Now = Now
            gl_blockedHours_DayOfWeek = Weekday(Now)
            gl_blockedHours_HourOfDay = Hour(Now)
            TimerBlockedHours.Interval = 60000
            TimerBlockedHours.Enabled = True
            WriteToLog("Justload = false in  SetBlockedHours")
            JustLoaded = False
        Catch ex As Exception
            ErrHnd("Comm-SetBlockedHours - " & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the weekly schedule to the driver each minute. Outside allow-all mode the schedule
    ''' string holds 7 characters per hour of the day. A "0" at the current weekday blocks traffic;
    ''' any other character opens it. Prev_Block_Action limits driver calls to changes of state.
    ''' </summary>
    Private Sub TimerBlockedHours_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerBlockedHours.Tick
        Dim strDay As String
        Dim strHours As String

        Try

            ' In allow-all mode gl_blockedHours_Now keeps its start time. Once DateDiff counts
            ' more than 24 hour boundaries, traffic is blocked, the schedule is cleared, the timer
            ' stops and the tray icon is refreshed.
            If gl_BlockedHours = "BLOCK_ALLOW_ALL_ACTIVE" Then
                ' Update gl_blockedHours_Now if TRAFFIC ALLOW ALL become active
                ' it will be updated only if TRAFFIC_ALLOW_ALL is active and has been active for
                ' more than 24 hours
                If DateDiff("h", gl_blockedHours_Now, Now) > 24 Then
                    ' Block again
                    oVxD.Action(IO_CONTROL_BLOCK_DRIVER, 0, 0, 0, 0, 0, 0)
                    WriteToLog("Blocking all from TimeBlockedHours-Tick", True)

                    If Not NooVxDDr Then
                    End If
                    WriteToLog("TRAFFIC BLOCKED")
                    gl_BlockedHours = ""
                    TimerBlockedHours.Enabled = False
                    RemoveTrayIcon()
                    AddTrayIcon(Me.Handle.ToInt32, GetIcon(CNST_CONNECTED), WELLAVIO_MESSAGE_TITLE)

                End If
            End If
            ' While allow-all is active, gl_blockedHours_Now keeps the time it began.
            If gl_BlockedHours <> "BLOCK_ALLOW_ALL_ACTIVE" Then gl_blockedHours_Now = DateAdd("n", 1, gl_blockedHours_Now)
            WriteToLog("In TimerBlockedHours_Timer")

            ' Day and hour come from the advanced internal clock, not from Now. Weekday uses its
            ' default, so Sunday is 1 and Saturday is 7.
            gl_blockedHours_DayOfWeek = Weekday(gl_blockedHours_Now)
            gl_blockedHours_HourOfDay = Hour(gl_blockedHours_Now)

            WriteToLog("gl_blockedHours_DayOfWeek " & gl_blockedHours_DayOfWeek)
            WriteToLog("gl_blockedHours_HourOfDay " & gl_blockedHours_HourOfDay)
            ' Hour h selects characters 1 + 7*h to 7*h + 7. For 14:00 that is positions 99 to 105.
            ' The weekday then picks one of those seven, so Tuesday (3) gives position 101.
            strHours = Mid(gl_BlockedHours, 1 + 7 * gl_blockedHours_HourOfDay, 7)
            WriteToLog("strHours " & strHours)
            strDay = Mid(strHours, gl_blockedHours_DayOfWeek, 1)
            WriteToLog("strDay " & strDay)

            If strDay = "0" Then ' Block

                ' Sends a block only when the last action was open; repeated blocked minutes make
                ' no driver call.
                If Prev_Block_Action <> 0 Then
                    oVxD.Action(IO_CONTROL_BLOCK_DRIVER, 0, 0, 0, 0, 0, 0)
                    WriteToLog("TRAFFIC BLOCKED")
                    WriteToLog("Blocking all from TimerBlockedHours-Tick", True)

                End If
                Prev_Block_Action = 0
            Else
                If Prev_Block_Action <> 1 Then
                    oVxD.Action(IO_CONTROL_UNBLOCK_DRIVER, 0, 0, 0, 0, 0, 0)
                    WriteToLog("TRAFFIC OPEN")
                End If
                Prev_Block_Action = 1
            End If

        Catch ex As Exception
            ErrHnd("Comm-TimerBlockedHours_Timer - " & Err.Description)

        End Try

    End Sub

    ''' <summary>
    ''' Opens the settings form for the current language, like mnuSettings, and also clears
    ''' JustLoaded.
    ''' </summary>
    Private Sub mnuDoSettings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDoSettings.Click

        If TheLanguage = "HE" Then
            frmSettings.Show()
        Else
            frmSettings_en.Show()
        End If

        WriteToLog("Justload = false in  mnuDoSettings_Click")
        JustLoaded = False
    End Sub

    ''' <summary>
    ''' Checks that the driver-side component answers with CHECK_ALIVE. On a miss it retries up to 5
    ''' times, 4 seconds apart, which holds the UI thread for up to 20 s. A reply of 769, logged as
    ''' a constant error state, restarts the service and recovers at once. After 5 misses it
    ''' recovers anyway. When alive, a global key mismatch also triggers LSP_Recover.
    ''' </summary>
    Private Sub TimerComponentsAlive_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerComponentsAlive.Tick
        Dim x As Integer
        Dim i As Integer

        Try
            ' x is read back after each call; the checks below depend on the driver filling it.
            oVxD.Action(IO_CONTROL_CYDETO_CHECKALIVE, x, 0, 0, 0, 0, 0)

            If x <> CHECK_ALIVE Then
                TimerComponentsAlive_Counter = TimerComponentsAlive_Counter + 1

                For i = 1 To 5
                    System.Threading.Thread.Sleep(4000)

                    oVxD.Action(IO_CONTROL_CYDETO_CHECKALIVE, x, 0, 0, 0, 0, 0)

                    If x = CHECK_ALIVE Then ' LP OK
                        TimerComponentsAlive_Counter = 0
                        Exit Sub
                    ElseIf x = 769 Then

                        WriteToLog("DLL in constant error state. Recovering", True)
                        LSP_StartService(START_SERVICE)

                        TimerComponentsAlive_Counter = 0
                        System.Threading.Thread.Sleep(4000)
                        oVxD.Action(IO_CONTROL_CHECK_GLOBAL_KEY, x, 0, 0, 0, 0, 0)
                        WriteToLog("Comm-TimerComponentsAlive_Tick - LP_Key is " & x & " - should be " & gl_LSP_key & " (recovering 1)", True)

                        LSP_Recover()

                        Exit Sub

                    End If
                Next i

                WriteToLog("DLL did not respond after 5 tries. Recovering", True)

                ' Recover
                LSP_StartService(START_SERVICE)
                System.Threading.Thread.Sleep(4000)
                oVxD.Action(IO_CONTROL_CHECK_GLOBAL_KEY, x, 0, 0, 0, 0, 0)

                WriteToLog("Comm-TimerComponentsAlive_Tick - LP_Key is " & x & " - should be " & gl_LSP_key & " (recovering 2)", True)

                LSP_Recover()

            Else
                ' LP_OK
                TimerComponentsAlive_Counter = 0
                ' Even when alive, the key reported by the driver must equal gl_LSP_key, or
                ' LSP_Recover runs.
                oVxD.Action(IO_CONTROL_CHECK_GLOBAL_KEY, x, 0, 0, 0, 0, 0)

                If x <> gl_LSP_key Then

                    WriteToLog("Comm-TimerComponentsAlive_Tick - LP_Key is " & x & " - should be " & gl_LSP_key & " (recovering 3)", True)

                    LSP_Recover()

                End If
            End If


        Catch ex As Exception
            ErrHnd("Comm-TimerComponentsAlive_Tick - " & Err.Description)
        End Try


    End Sub

    Private Sub mnuUpdateApp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUpdateApp.Click

        DoUpdateVersion()

    End Sub
    ''' <summary>
    ''' Sets up the tray form: right-to-left for Hebrew, localized captions, the shared Internet
    ''' control when online, and a forced time update. It hides Repair on major version 4, starts
    ''' the server-filtering timer when needed and arms the blocked-hours timer. JustLoaded is set
    ''' last, so any exception leaves it False and the form can be closed.
    ''' </summary>
    Private Sub FrmTray_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Try

            mnuPreUninstallation.Visible = True

            mnuExplorer.Visible = True
            mnuAbout.Visible = True

            WriteToLog("(FrmTray_Load): Entering function")

            Fs = CreateObject("Scripting.FileSystemObject")

            Select Case TheLanguage
                Case "HE"
                    Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
                Case Else
                    Me.RightToLeft = System.Windows.Forms.RightToLeft.No
            End Select

            Me.Text = Msg(MAIN_FORM_CAPTION)

            If WORKING_OFFLINE Then
                Me.Text = Me.Text & " (" & Msg(CONT_OFFLINE) & ")"
            Else
                ' Offline runs leave TheInet unset; every request through TheInet depends on this
                ' assignment.
                TheInet = frmMain.Inet
                TheInet.AccessType = InetCtlsObjects.AccessConstants.icUseDefault
            End If

            ' The computer name is appended after a run of spaces to the title.
            Me.Text = Me.Text + "            " + GetCmpName()

            mnuPreUninstallation.Text = Msg(MNU_TRAY_PRE_INSTALLATION)

            mnuLog.Text = Msg(MNU_TRAY_LOG_FILE)
            mnuAbout.Text = Msg(MNU_TRAY_ABOUT)

            mnuAddAddress.Text = Msg(MNU_TRAY_ADD_ADDRESS)
            mnuDiagnostics.Text = Msg(MNU_TRAY_DIAGNOSTICS)

            mnuExplorer.Text = Msg(MNU_TRAY_EXPLORER)
            mnuOpenExplorer.Text = Msg(MNU_TRAY_OPEN_EXPLORER)

            mnuPopRemove.Text = Msg(MNU_TRAY_REMOVE)
            mnuVersion.Text = Msg(MNU_TRAY_VERSION)

            mnuUtils.Text = Msg(MNU_TRAY_UTILS)
            mnuUpdateSitesList.Text = Msg(MNU_TRAY_UPDATE_SITES_LIST)
            mnuSwitchUser.Text = Msg(MNU_TRAY_SWITCH_USER)
            mnuSettings.Text = Msg(MNU_TRAY_SETTINGS)
            mnuRepair.Text = Msg(MNU_TRAY_REPAIR)
            cmdOK.Text = Msg(CLOSE_WINDOW)
            mnuRemoteAssistance.Text = Msg(MNU_REMOTE_ASSISTANCE)

            ' Only the Hebrew UI switches the show-menu caption when server filtering is on.
            If TheLanguage = "HE" Then
                If SERVER_FILTERING_MODE Then
                    mnuPopShow.Text = Msg(TXT_LORRELIA)
                Else
                    mnuPopShow.Text = Msg(TXT_WELLAVIO)
                End If

            Else
                mnuPopShow.Text = Msg(TXT_WELLAVIO)
            End If

            mnuPopRemove.Text = Msg(TXT_EXIT)

            mnuDoCube.Text = Msg(TXT_DOCUBE)
            mnuDoCube.Enabled = True


            mnuDoSettings.Text = Msg(TXT_DOSETTINGS)

            Me.Visible = False
            updateTime(True, "FrmTray-Load")

            Select Case OS.dwMajorVersion
                Case 4
                    mnuRepair.Visible = False

                Case Else

            End Select

            If SERVER_FILTERING_MODE Or AUTOSTART_MODE Then
                TimerServerFiltering.Interval = 7000
                TimerServerFiltering.Enabled = True
            End If

            ' Starting at 1 (open) means the first blocked-hours tick calls the driver only if the
            ' schedule says block.
            Prev_Block_Action = 1
            SetBlockedHours()
            Me.Visible = True
            Me.Activate()

            JustLoaded = True

        Catch eFrmTray_Load As Exception

            ErrHnd("FrmTray-Load " & Err.Description)
        End Try
    End Sub


    ''' <summary>
    ''' Checks the stored uninstall key with the server. It reads a registry value named by
    ''' GetKDate(), hashes it with the disk serial and SetKDate(), and sends user, serial and hash
    ''' to kgen.aspx. Returns 1 if the reply contains the reversed hash, and 0 on a non-empty
    ''' mismatch or an exception. Returns 2 after three empty replies, with ReturnedKey set to the
    ''' digits of the reversed hash.
    ''' </summary>
    Function PlayStereoMedia(ByRef ReturnedKey As String) As Integer

        Dim ExtractedKey As String
        Dim retval As Integer
        Dim URLToHashIdentifier As String
        Dim urlParameters As String

        Dim tryCount As Integer = 0

        Dim RegionN As String
        Dim NameN As String
        Dim Default_Renamed As String

        Try

            RegionN = "Software\"
            NameN = "cydeTo"
            Default_Renamed = GetKDate()

            ExtractedKey = RegistryHdl.VxdGetSetting(RegionN, NameN, Default_Renamed)

            WriteToLog("Comm-PlayStereoMedia - key read")

            Dim SerialNumber As String
            Dim LocalHash As String

            SerialNumber = GetSerialNumber()

            ' The same three inputs must produce the same hash for the server's reply to match it
            ' in reversed form.
            LocalHash = MD5Encrypt(ExtractedKey & SerialNumber & SetKDate())

            Dim ReverseHash As String
            ReverseHash = ReverseString(LocalHash)

            ' A blank user name is filled from the stored user before building the request.
            If Trim(gl_UserName) = "" Then
                GetUser(gl_UserName, gl_Password)
            End If

            urlParameters = "?U=" & gl_UserName & "&S=" & SerialNumber & "&K=" & LocalHash

retry:
            ' Reached again through the retry label; tryCount is not reset, so at most three
            ' requests are made.
            URLToHashIdentifier = TheInet.OpenURL(WELLAVIO_URL_INIT & "kgen.aspx" & urlParameters, InetCtlsObjects.DataTypeConstants.icString)

            If Trim(URLToHashIdentifier).Length > 0 Then

                If URLToHashIdentifier.Contains(ReverseHash) Then
                    WriteToLog("Comm-PlayStereoMedia - Good")
                    retval = 1
                    GoTo exit_sub

                Else

                    ' A non-empty reply without the reversed hash is treated as a rejected key:
                    ' message 105 is shown and 0 is returned.
                    Message(105)

                    WriteToLog("Comm-PlayStereoMedia - Bad")
                    retval = 0
                    GoTo exit_sub
                End If

            Else
                ' Empty replies wait 1.5 s between attempts. The third empty reply leaves the loop
                ' with tryCount 3.
                tryCount += 1
                System.Threading.Thread.Sleep(1500)

                If tryCount < 3 Then
                    GoTo retry
                End If

            End If

            ReturnedKey = ""

            Dim i As Integer
            ' Keeps only the numeric characters of the reversed hash, in order. For a reversed
            ' hash starting "4b0e7", the key starts "407".
            For i = 0 To ReverseHash.Length - 1
                If IsNumeric(ReverseHash.Substring(i, 1)) Then

                    ReturnedKey &= ReverseHash.Substring(i, 1)
                End If

            Next


            retval = 2
exit_sub:


            PlayStereoMedia = retval

            Exit Function

        Catch ex As Exception
            ' Default_Renamed is reused to hold the error text for ErrHnd.
            Default_Renamed = "Comm-PlayStereoMedia" & Err.Description
            ErrHnd(Default_Renamed)
            PlayStereoMedia = 0
        End Try


    End Function
End Class
