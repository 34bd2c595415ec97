Option Strict Off
Option Explicit On
Partial Module Utils

    ''' <summary>
    ''' The start: reads the environment and the settings, handles the command-line modes, signs
    ''' the user in, downloads the command list and puts the program in the tray.
    ''' </summary>
    Public Sub Main()
        Dim ServerIP As String
        Dim IPParts() As String
        Dim Attempts As Integer

        ' TrimEnd drops a trailing separator so that later joins add exactly one, so "C:\Temp\" is
        ' stored as "C:\Temp".
        WELLAVIO_TEMP_PATH = System.IO.Path.GetTempPath().TrimEnd(System.IO.Path.DirectorySeparatorChar)
        ' This is set before the first RegistryHdl call below.
        gl_Registry_Type = Hkeys.HKEY_LOCAL_MACHINE
        WELLAVIO_URL_INIT = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "ServerName")
        ' An empty ServerName falls back to WELLAVIO_HOST. Either way the URL ends in "/", so page
        ' names can be appended directly.
        If WELLAVIO_URL_INIT = "" Then
            WELLAVIO_URL_INIT = "http://" & WELLAVIO_HOST & "/"
        Else
            WELLAVIO_URL_INIT = WELLAVIO_URL_INIT & "/"
        End If
        ServerIP = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "ServerIP")
        If ServerIP = "" Or ServerIP = "0.0.0.0" Then ServerIP = DEFAULT_SERVER_IP
        ' The "..." padding guarantees at least four parts even for a short value. For example,
        ' "10.0" becomes "10.0...", which splits into "10", "0", "", "", "", and Val("") gives 0
        ' for the missing parts.
        IPParts = Split(ServerIP & "...", ".")
        IP_Wellavio0 = Val(IPParts(0))
        IP_Wellavio1 = Val(IPParts(1))
        IP_Wellavio2 = Val(IPParts(2))
        IP_Wellavio3 = Val(IPParts(3))
        ' The URL uses the ServerIP text as given, not the four parsed parts.
        WELLAVIO_IP_INIT = "http://" & ServerIP & "/"

        OS.dwMajorVersion = Environment.OSVersion.Version.Major
        OS.dwMinorVersion = Environment.OSVersion.Version.Minor
        OS.dwBuildNumber = Environment.OSVersion.Version.Build
        OS.dwPlatformId = Environment.OSVersion.Platform
        System_Directory = GetSysDir()
        ' A major version of 4 picks the 9X_ME driver. Every other major version picks the 2K_XP
        ' pair.
        If OS.dwMajorVersion = 4 Then
            PASSTHRU_DRIVER = PASSTHRU_DRIVER_9X_ME
        Else
            PASSTHRU_DRIVER = PASSTHRU_DRIVER_2K_XP
            ALTERNATE_PASSTHRU_DRIVER = ALTERNATE_PASSTHRU_DRIVER_2K_XP
        End If
        ComputerName = GetCmpName()
        WellavioProxy = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "proxy")
        GL_DEBUG_STATE = (RegistryHdl.VxdGetSetting("Software\", "cydeTo", "Debug") = "1")
        ' Any other Edition value, including an empty one, sets bWellavioEdition, so exactly one
        ' edition flag is set here.
        Select Case RegistryHdl.VxdGetSetting("Software\", "cydeTo", "Edition")
            Case "PureNet"
                bPureNetEdition = True
            Case "LE"
                bLimitedEdition = True
            Case Else
                bWellavioEdition = True
        End Select
        IMFPath = App_Path() & "\"

        SetLanguage()
        ' Msg and the message title must be filled before any Message call, including any during
        ' the previous-instance check below.
        InitMsg()
        If CheckPrevInstance(True) Then End

        InitServerFiltering()
        InitAutoStartMode()
        InitSafelineSignature()
        ' TheInet must be assigned before ValidateUser and GetSites, which both call SetProxy and
        ' OpenURL on it.
        TheInet = frmMain.Inet
        SetProxy(TheInet)

        ' Each recognised argument runs its mode and then ends the process, so only the first one
        ' found takes effect. Unrecognised arguments are skipped.
        For Each Word As String In My.Application.CommandLineArgs
            Select Case Word
                Case INSTALL_SETTING_PARAMETER
                    frmInit.ShowDialog()
                    ' InitMsg runs again so that Msg matches whatever TheLanguage frmInit left,
                    ' which is also saved here.
                    RegistryHdl.VxdSaveSetting("Software\", "cydeTo", REG_KEY_LANGUAGE, TheLanguage)
                    InitMsg()
                    INSTALL_SETTING = True
                    If TheLanguage = "HE" Then
                        frmSettings.ShowDialog()
                    Else
                        frmSettings_en.ShowDialog()
                    End If
                    End
                Case KEYGEN_INSTALL_PARAMETER
                    frmLE_Setup.ShowDialog()
                    End
                Case UNINSTALL_PARAMETER
                    UNINSTALLING = True
                    FrmTray.TheInet = TheInet
                    FrmTray.PlayMonoMedia()
                    End
            End Select
        Next

        ' The limited edition skips sign-in and the tray entirely.
        If bLimitedEdition Then
            frmLE_Main.ShowDialog()
            End
        End If

        ' An Init result other than these two cases goes straight to the tray with no sign-in.
        Select Case Init()
            Case enum_init_result.error_exit_with_message
                Message(REINSTALL)
                End
            Case enum_init_result.Success
                GetUser(gl_UserName, gl_Password)
                ' The loop exits on a valid user or an offline choice. Only refusals count toward
                ' the three attempts, and an unreachable server never does.
                Do
                    If gl_UserName = "" Or Not GL_BYPASS_LOGIN Then
                        If TheLanguage = "HE" Then
                            frmLogin.ShowDialog()
                        Else
                            frmLogin_en.ShowDialog()
                        End If
                        ' Both values are stored encrypted. ValidateUser then reads them back
                        ' through GetUser.
                        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Password", RegistryHdl.Encrypt(ThePassword))
                        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "UserName", RegistryHdl.Encrypt(TheUsername))
                    End If
                    If ValidateUser() Then Exit Do
                    If THE_COMPUTER_IS_NOT_CONNECTED_STATE Then
                        If g_DialDefault Then
                            frmDialUp.cmbDialNames.Items.Add(cydeTo_APP_NAME())
                            frmDialUp.cmbDialNames.SelectedIndex = 0
                            frmDialUp.ShowDialog()
                        End If
                        ' Any answer other than Yes ends the program.
                        If Message(CANNOT_CONNECT, MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then End
                        WORKING_OFFLINE = True
                        Exit Do
                    End If
                    Message(INVALID_USER)
                    Attempts = Attempts + 1
                    If Attempts >= 3 Then
                        Message(CANNOT_VALIDATE_USER)
                        End
                    End If
                    ' Clearing the bypass makes every later pass show the login form.
                    GL_BYPASS_LOGIN = False
                Loop
                ' When offline, no list is downloaded, but the tray still starts.
                If Not WORKING_OFFLINE Then GetSites()
        End Select

        PutinTray("Main")
        Application.Run(FrmTray)
    End Sub

End Module
