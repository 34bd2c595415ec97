Imports System.Reflection
Imports System.Windows.Forms

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' One test a job, through the program's own handlers and Utils, with the stand-ins of stubs/.
Public Class JobTests
    ''' <summary>
    ''' xUnit builds a fresh instance of the class for each test, so Prepare runs once before every
    ''' test.
    ''' </summary>
    Sub New()
        Prepare()
    End Sub

    ''' <summary>
    ''' Runs a private FrmTray handler by name, with a Nothing sender and EventArgs.Empty, so timer
    ''' and menu code runs at once. A misspelt name makes GetMethod return Nothing, and the Invoke
    ''' then fails the test.
    ''' </summary>
    Private Shared Sub Tick(ByVal Tray As FrmTray, ByVal Handler As String)
        GetType(FrmTray).GetMethod(Handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tray, New Object() {Nothing, EventArgs.Empty})
    End Sub

    <Fact>
    Sub StartInitAppliesTheKeyAndTheServerSites()
        ' Site1 holds the entry in its QuickEncrypt form. The value must be set before Init for
        ' Action 107 with port 40000 to appear in the journal.
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Site1", QuickEncrypt("PORT:40000", ""))
        ' The asserts below look only at driver calls journaled after this mark, so calls made by
        ' earlier tests cannot satisfy them.
        Dim m As Integer = Mark()
        Dim Result As Short = Init()
        ' Site1 is emptied before the asserts, so a failing assert does not leave the entry for
        ' the next test.
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Site1", "")
        Assert.Equal(CShort(enum_init_result.Success), Result)
        Dim j() As String = Journal(m)
        ' Action 142 carries gl_LSP_key in its first argument and zeros in the rest.
        Assert.Contains("Action 142 " & gl_LSP_key & " 0 0 0 0 0", j)
        Assert.Contains("AddURL http://127.0.0.1/ 1 1 123", j)
        Assert.Contains("Action 107 0 0 0 0 40000 255", j)
    End Sub

    <Fact>
    Sub CommandListReachesTheDriverAndTheSettings()
        Dim m As Integer = Mark()
        ' Records are split by "<@>" and fields by "#": a URL, an ACL, a site IP, a port and 168
        ' blocked-hour flags (7 days times 24 hours). The trailing plain line adds nothing, since
        ' the journal must hold exactly four entries.
        Global.cydeTo.My.MyProject.Forms.frmSites.Init("#URL#www.a.example#1#80#<@>#ACL#2#<@>#SIT#198.51.100.4#<@>#PRT#8080#<@>#BLH#" & New String("1"c, 168) & "#<@>plain line")
        Assert.True(Global.cydeTo.My.MyProject.Forms.frmSites.LoadSites(CYDETO_V3, True))
        Dim j() As String = Journal(m)
        Assert.Equal(New String() {"AddURL www.a.example 1 1 80", "Action 114 2 0 0 0 0 255",
                                   "Action 100 198 51 100 4 0 255", "Action 107 0 0 0 0 8080 255"}, j)
        Assert.Equal("1", Setting("RWL"))
        Assert.Equal(New String("1"c, 168), gl_BlockedHours)
    End Sub

    <Fact>
    Sub SignInFillsTheUserAndRefusesAWrongPassword()
        ' Both values are stored through RegistryHdl.Encrypt. With them, the server is expected to
        ' answer with user 42 and web major version 9.
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "UserName", RegistryHdl.Encrypt("demo"))
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Password", RegistryHdl.Encrypt("demo123"))
        Assert.True(ValidateUser())
        Assert.Equal("42", gl_UserID)
        Assert.True(USER_NO_COMMON_SITES)
        Assert.Equal(CShort(9), gl_WebMajVersion)
        Assert.Equal("42", Setting("LastLogin"))

        ' After the password changes, ValidateUser must return False while the computer still
        ' counts as connected. This shows the refusal is a rejected login, not a lost connection.
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Password", RegistryHdl.Encrypt("wrong"))
        Assert.False(ValidateUser())
        Assert.False(THE_COMPUTER_IS_NOT_CONNECTED_STATE)
    End Sub

    <Fact>
    Sub UpdateSitesListDownloadsTheUsersList()
        ' GetSites downloads the list for the user ID set here.
        gl_UserID = "42"
        Dim m As Integer = Mark()
        Assert.True(GetSites())
        Assert.Contains("AddURL www.allowed.example 1 1 80", Journal(m))
        Assert.NotEqual("", Setting("LastUpdated"))
        Assert.False(ScanAllowedSites("Invalid Sites", False))
    End Sub

    <Fact>
    Sub SettingsOkSavesAutostartProxyAndClampedTimeout()
        ' WellavioProxy is shared by all tests, so it is saved here and put back before any assert
        ' can fail.
        Dim Saved As String = WellavioProxy
        Dim f As New frmSettings_en
        f.Show()
        f.chkAutostart.Checked = True
        f.txtProxy.Text = "127.0.0.1:1"
        ' 90 is entered but the saved IETimeOut is expected to be 60000, so the entered timeout is
        ' clamped.
        f.txtTimeout.Text = "90"
        f.cmdOK.PerformClick()
        Dim Proxy As String = WellavioProxy
        WellavioProxy = Saved
        Assert.Equal("1", Setting("AutoStart"))
        Assert.Equal("127.0.0.1:1", Setting("proxy"))
        Assert.Equal("60000", Setting("IETimeOut"))
        Assert.Equal("127.0.0.1:1", Proxy)
    End Sub

    <Fact>
    Sub AddAWebSitePortBranchAddsThePort()
        Dim m As Integer = Mark()
        ' With this flag False, the Load handler hides the URL option and empties the box. The URL
        ' branch is then skipped and the designer-checked Port option handles "8080": 8080 is over
        ' 1111 but not over 11123, so RegToPort gives 8080 - 112.
        USER_CAN_ADD_LOCAL_SITES = False
        Dim f As New frmAddAddress
        f.Show()
        f.txtURL.Text = "8080"
        f.cmdOK.PerformClick()
        ' RegToPort: 8080 - 112
        Assert.Contains("Action 107 0 0 0 0 7968 255", Journal(m))
    End Sub

    <Fact>
    Sub BlockedHoursTimerOpensAndBlocksByHourAndDay()
        ' The index works out as 7 * hour + (Weekday - 1), so hour 10 on Monday is 71. Only that
        ' flag is cleared.
        Dim Hours As Char() = New String("1"c, 168).ToCharArray()
        Hours(7 * 10 + 1) = "0"c ' hour 10, Monday (Weekday 2)
        gl_BlockedHours = New String(Hours)
        Dim Tray As New FrmTray
        Dim m As Integer = Mark()
        ' Two ticks an hour apart are expected to journal exactly Action 130 and then Action 113,
        ' one entry per tick.
        gl_blockedHours_Now = #12/14/2026 8:59:00 AM#
        Tick(Tray, "TimerBlockedHours_Tick")
        gl_blockedHours_Now = #12/14/2026 9:59:00 AM#
        Tick(Tray, "TimerBlockedHours_Tick")
        Assert.Equal(New String() {"Action 130 0 0 0 0 0 0", "Action 113 0 0 0 0 0 0"}, Journal(m))

        ' Allow-all keeps the time it began, and blocks again once it is over a day old.
        gl_BlockedHours = "BLOCK_ALLOW_ALL_ACTIVE"
        ' The allow-all start is set two hours back. A tick must leave gl_blockedHours_Now as it
        ' is, since the period is still under a day old.
        Dim Since As Date = Now.AddHours(-2)
        gl_blockedHours_Now = Since
        Tick(Tray, "TimerBlockedHours_Tick")
        Assert.Equal(Since, gl_blockedHours_Now)
        ' Moving the start a further day back makes it over a day old. The tick then blocks
        ' (Action 113) and clears gl_BlockedHours.
        gl_blockedHours_Now = Since.AddDays(-1)
        m = Mark()
        Tick(Tray, "TimerBlockedHours_Tick")
        Assert.Equal("Action 113 0 0 0 0 0 0", Journal(m)(0))
        Assert.Equal("", gl_BlockedHours)
    End Sub

    <Fact>
    Sub ComponentsAliveTimerRecoversOnAWrongKey()
        ' The program's key is 5 while the driver was last given 7. The tick is expected to send
        ' 142 with 5 again and reload the frmSites list.
        gl_LSP_key = 5
        oVxD.Action(142, 7, 0, 0, 0, 0, 0)
        Global.cydeTo.My.MyProject.Forms.frmSites.Init("#URL#www.b.example#1#80#")
        Dim m As Integer = Mark()
        Tick(New FrmTray, "TimerComponentsAlive_Tick")
        Dim j() As String = Journal(m)
        Assert.Contains("Action 142 5 0 0 0 0 0", j)
        Assert.Contains("AddURL www.b.example 1 1 80", j)
    End Sub

    <Fact>
    Sub BeforeYouUninstallOfflineKeyRemovesTheComponents()
        ' cmdOK trims both strings, needs each to be over one character long, and drops the first
        ' character of each. So "x0417" and "90417" both become "0417" and match.
        gl_UninstallCode = "90417"
        Dim f As New frmPreUninstall
        f.Show()
        Assert.Equal(GetSerialNumber(), f.lblVolume.Text)
        Dim LogFile As String = Path.Combine(WELLAVIO_TEMP_PATH, "Wellavio.log")
        ' Only log text written after this length is checked. The click must log both program
        ' names and empty the Run value.
        Dim Before As Integer = File.ReadAllText(LogFile).Length
        f.txtCode.Text = "x0417"
        f.cmdOK.PerformClick()
        Dim Log As String = File.ReadAllText(LogFile).Substring(Before)
        Assert.Contains(DWINS_EXE & " ", Log)
        Assert.Contains(INTVLP_EXE & " ", Log)
        Assert.Equal("", RegistryHdl.VxdGetSetting("SOFTWARE\Microsoft\Windows\CurrentVersion\", "Run", "cydeTo"))
    End Sub

    <Fact>
    Sub DiagnosticsAndVersionShowTheirText()
        Dim Tray As New FrmTray
        Tray.mnuDiagnostics_Click(Nothing, EventArgs.Empty)
        Assert.Contains("DNS Resolution OK", Tray.lblMessage.Text)
        Assert.EndsWith(Msg(24), Tray.lblMessage.Text)

        ' The driver check on Windows 2000/XP (no driver in the system folder) and on 98/ME (there).
        Dim Major As Integer = OS.dwMajorVersion
        ' These globals are saved first. Major version 5, with an empty temp system folder, must
        ' report PT-101 failed. Major version 4, with the 9x/ME driver file written there, must
        ' report PT-103 OK.
        Dim SysDir As String = Constants_Renamed.System_Directory
        Constants_Renamed.System_Directory = Path.Combine(WELLAVIO_TEMP_PATH, "system32")
        Directory.CreateDirectory(Constants_Renamed.System_Directory)
        PASSTHRU_DRIVER = PASSTHRU_DRIVER_2K_XP
        ALTERNATE_PASSTHRU_DRIVER = ALTERNATE_PASSTHRU_DRIVER_2K_XP
        OS.dwMajorVersion = 5
        Tray.mnuDiagnostics_Click(Nothing, EventArgs.Empty)
        Dim Xp As String = Tray.lblMessage.Text
        PASSTHRU_DRIVER = PASSTHRU_DRIVER_9X_ME
        File.WriteAllText(Path.Combine(Constants_Renamed.System_Directory, PASSTHRU_DRIVER), "")
        OS.dwMajorVersion = 4
        Tray.mnuDiagnostics_Click(Nothing, EventArgs.Empty)
        OS.dwMajorVersion = Major
        Constants_Renamed.System_Directory = SysDir
        Assert.Contains("PT-101 failed", Xp)
        Assert.Contains("PT-103 OK", Tray.lblMessage.Text)
        ' The label is cleared so the version check sees only the text written by
        ' mnuVersion_Click.
        Tray.lblMessage.Text = ""
        Tray.mnuVersion_Click(Nothing, EventArgs.Empty)
        Assert.Contains("A3.20.0", Tray.lblMessage.Text)
    End Sub

    <Fact>
    Sub LogFileShowsTheLog()
        ' The line written here must come back through the Log menu.
        WriteToLog("a line for the log test", True)
        Dim Tray As New FrmTray
        Tray.mnuLog_Click(Nothing, EventArgs.Empty)
        Assert.Contains("a line for the log test", Tray.lblMessage.Text)
    End Sub

    <Fact>
    Sub Timer1PutsTheWindowBackInTheTray()
        Dim Tray As New FrmTray
        Tray.Show()
        ' Just after loading, the window refuses to close, but not when Windows shuts down.
        Dim Closing As MethodInfo = GetType(FrmTray).GetMethod("FrmTray_FormClosing", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim UserClose As New FormClosingEventArgs(CloseReason.UserClosing, False)
        Dim ShutDown As New FormClosingEventArgs(CloseReason.WindowsShutDown, False)
        Closing.Invoke(Tray, New Object() {Nothing, UserClose})
        Closing.Invoke(Tray, New Object() {Nothing, ShutDown})
        Assert.True(UserClose.Cancel)
        Assert.False(ShutDown.Cancel)
        ' The icon is cleared so the final assert proves that Timer1_Tick sets it again.
        Global.cydeTo.My.MyProject.Forms.FrmTray.NotifyIcon.Icon = Nothing
        Tray.Timer1.Enabled = True
        Tick(Tray, "Timer1_Tick")
        Assert.False(Tray.Visible)
        Assert.False(Tray.Timer1.Enabled)
        Assert.NotNull(Global.cydeTo.My.MyProject.Forms.FrmTray.NotifyIcon.Icon)
    End Sub

    <Fact>
    Sub ServerFilteringTimerChecksTheServerInAutostartMode()
        Dim Tray As New FrmTray
        ' AUTOSTART_MODE is shared, so it is turned off again before the assert.
        Tray.TheInet = TheInet
        AUTOSTART_MODE = True
        gl_ConnectedToEthernet = False
        Tick(Tray, "TimerServerFiltering_Tick")
        AUTOSTART_MODE = False
        Assert.True(gl_ConnectedToEthernet)
    End Sub

    <Fact>
    Sub DailyTimerChecksForAnUpdateAfterADay()
        Dim Tray As New FrmTray
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Update", "")
        gl_UserCanUpdate = 1
        gl_WebMajVersion = 9
        gl_WebMinVersion = 0
        ' 1440 minutes is one day. The tick must reset the count to 0 and save an Update value
        ' ending in major.minor, here "9.0".
        Tray.TheMinutes = 1440
        Tick(Tray, "Timer_Day_Tick")
        Assert.Equal(0, Tray.TheMinutes)
        Assert.EndsWith("9.0", Setting("Update"))
    End Sub

    <Fact>
    Sub UpdateSoftwareInstallsThePackageItExtracts()
        ' Both files are deleted first, so File.Exists and ProgramsLog can only pass on what this
        ' run produced.
        Dim Package As String = Path.Combine(WELLAVIO_TEMP_PATH, "Ntvsrv.msi")
        File.Delete(Package)
        File.Delete(ProgramsLogPath)
        gl_UserCanUpdate = 1
        gl_WebMajVersion = 9
        gl_WebMinVersion = 9
        Global.cydeTo.My.MyProject.Forms.FrmTray.Inet_Tray.Proxy = ""
        WriteToLog("Update test", True)
        Dim LogFile As String = Path.Combine(WELLAVIO_TEMP_PATH, "Wellavio.log")
        Dim Before As Integer = File.ReadAllText(LogFile).Length
        Tick(New FrmTray, "mnuUpdateApp_Click")
        Assert.Contains("Setup7.exe /split " & WELLAVIO_TEMP_PATH, ProgramsLog("Setup7.exe"))
        ' Both msiexec runs, the uninstall (/x) and the install (/i), are started.
        Assert.Equal(2, Split(File.ReadAllText(LogFile).Substring(Before), "Using TheCmd msiexec.exe ").Length - 1)
        Assert.True(File.Exists(Package))
        Assert.EndsWith(",9.9", Setting("Update"))
        File.Delete(Path.Combine(WELLAVIO_TEMP_PATH, "Setup7.exe"))
        ' With Setup7.exe gone, ExtractFiles must return False.
        Assert.False(ExtractFiles())
    End Sub

    <Fact>
    Sub RemoteAssistanceStartsTheRemoteProgram()
        File.Delete(ProgramsLogPath)
        Dim Tray As New FrmTray
        Tray.mnuRemoteAssistance_Click(Nothing, EventArgs.Empty)
        Assert.Contains("RemoteWellavio.exe", ProgramsLog("RemoteWellavio.exe"))
    End Sub

    <Fact>
    Sub KeySetupShowsTheVolumeCode()
        Dim f As New frmLE_Setup
        f.Show()
        ' FillFields writes the absolute value of a Double sum into the label, so the text is
        ' numeric. It also disables cmdOK until a key is accepted.
        Assert.True(IsNumeric(f.lblVolume.Text))
        Assert.False(f.cmdOK.Enabled)
        ' Disposing the form ends the process (ExitProcess), as the key setup does.
        f.Hide()
        GC.SuppressFinalize(f)
    End Sub

    <Fact>
    Sub CheckBlockedAddressesListsTheDriversFile()
        Dim Lines() As String = {"198.51.100.7", "blocked.example"}
        ' The form must list the lines of ba.dat in the temp folder, in file order.
        File.WriteAllLines(Path.Combine(WELLAVIO_TEMP_PATH, "ba.dat"), Lines)
        Dim f As New frmDoCube
        f.Show()
        Assert.Equal(Lines, f.ListBox1.Items.Cast(Of String)().ToArray())
        f.Dispose()
    End Sub
End Class
