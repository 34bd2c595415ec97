Option Strict Off
Option Explicit On
Partial Module Utils

    ' The value of a "#TAG#value#" entry in a server answer; "" when the tag is absent.
    Private Function GetTag(ByVal Page As String, ByVal Tag As String) As String
        ' For example, if the page holds "#UID#42#", Start is 1, and adding Len("UID")+2 moves it
        ' to the "4". Finish is 8, so Mid returns "42".
        Dim Start As Integer = InStr(Page, WELLAVIO_SEPARATOR & Tag & WELLAVIO_SEPARATOR)
        GetTag = ""
        If Start = 0 Then Exit Function
        Start = Start + Len(Tag) + 2
        Dim Finish As Integer = InStr(Start, Page, WELLAVIO_SEPARATOR)
        ' When there is no closing separator, the value runs to the end of the page.
        If Finish = 0 Then Finish = Len(Page) + 1
        GetTag = Mid(Page, Start, Finish - Start)
    End Function

    ''' <summary>
    ''' Signs the stored user in at Login.aspx. True when the server knows the user (UID above 0) and
    ''' the user is not inactive. An empty answer sets THE_COMPUTER_IS_NOT_CONNECTED_STATE, so the
    ''' caller can tell "unreachable" from "refused".
    ''' </summary>
    Public Function ValidateUser() As Boolean
        Dim Page As String
        Dim Version() As String

        On Error GoTo ErrHandler
        ValidateUser = False

        ' Credentials are re-read here, so values just saved by the login form are the ones sent.
        GetUser(gl_UserName, gl_Password)
        SetProxy(TheInet)
        Page = TheInet.OpenURL(WELLAVIO_URL_INIT & LOGIN_ASPX & "?UserName=" & gl_UserName & "&Password=" & gl_Password & "&Language=" & TheLanguage & _
            "&D=" & GetSerialNumber() & "&V=" & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision & "&CPN=" & ComputerName, InetCtlsObjects.DataTypeConstants.icString)
        WriteToLog("UTILS-ValidateUser - " & Left(Page, 500))

        ' Only an empty answer counts as not connected. A non-empty answer without INITCOMM_STRING
        ' returns False with the flag cleared, which the caller treats as a refusal.
        THE_COMPUTER_IS_NOT_CONNECTED_STATE = (Page = "")
        If InStr(Page, INITCOMM_STRING) = 0 Then Exit Function

        gl_UserID = GetTag(Page, USERID_STRING)
        gl_TempKey = GetTag(Page, TEMPKEY_STRING)
        gl_UserType = GetTag(Page, USERTYPE_STRING)
        ScanUserType()
        ' An absent tag gives Val("") = 0, so missing flags read as off.
        gl_UserAccess = Val(GetTag(Page, USERACCESS_STRING))
        gl_UsesServerFiltering = Val(GetTag(Page, USES_SERVER_FILTERING))
        gl_UsesSafelineSignature = Val(GetTag(Page, USES_SAFELINE_SIGNATURE))
        ' Only the value 1 switches these features on. Nothing here switches them off.
        If gl_UsesServerFiltering = 1 Then SetServerFilteringTrue()
        If gl_UsesSafelineSignature = 1 Then SetSafelineSignatureTrue()

        ' The ".." padding ensures three parts. For example, "7.2" becomes "7", "2", "", and the
        ' revision becomes 0.
        Version = Split(GetTag(Page, WEB_VERSION) & "..", ".")
        gl_WebMajVersion = Val(Version(0))
        gl_WebMinVersion = Val(Version(1))
        gl_WebRevision = Val(Version(2))
        gl_UserCanUpdate = Val(GetTag(Page, USER_CAN_UPDATE))

        ' LastLogin is written before the final check, so it is written even for a user ID of 0 or
        ' an inactive user.
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "LastLogin", gl_UserID)
        ValidateUser = Val(gl_UserID) > 0 And Not IS_USER_INACTIVE
        Exit Function
' On error the result stays False, and the not-connected flag keeps whatever was set before the
' failure.
ErrHandler:
        ErrHnd("UTILS-ValidateUser " & Err.Description)
    End Function

    ''' <summary>
    ''' Downloads the user's command list and applies it; Message(CANNOT_GET_LIST_OF_SITES) when that
    ''' fails.
    ''' </summary>
    Public Function GetSites() As Boolean
        Dim StrResult As String

        On Error GoTo ErrHandler
        GetSites = False
        Start_Wait(Msg(DOWNLOADING_SITES))
        SetProxy(TheInet)
        StrResult = TheInet.OpenURL(WELLAVIO_URL_INIT & GET_ALLOWED_SITES_ASPX & "?UserID=" & MakeUserID(), InetCtlsObjects.DataTypeConstants.icString)
        ' The wait window is closed on both the success and error paths.
        End_Wait()
        ' This is False for an answer without any separator, such as an empty page.
        If ScanAllowedSites(StrResult, False) Then
            SetLastUpdated()
            GetSites = True
        Else
            Message(CANNOT_GET_LIST_OF_SITES)
        End If
        Exit Function
ErrHandler:
        End_Wait()
        ErrHnd("UTILS-GetSites " & Err.Description)
    End Function

    ''' <summary>
    ''' Hands a V3 command list to frmSites; False when it holds no "#" command.
    ''' </summary>
    Public Function ScanAllowedSites(ByVal TheList As String, ByVal Recover As Boolean) As Boolean
        ScanAllowedSites = False
        ' A list with no separator is rejected before frmSites is touched.
        If InStr(TheList & "", WELLAVIO_SEPARATOR) = 0 Then Exit Function
        frmSites.Init(TheList)
        ' The result comes from LoadSites, and the form is hidden whether or not that succeeds.
        ScanAllowedSites = frmSites.LoadSites(CYDETO_V3, Recover)
        frmSites.Hide()
    End Function

    Public Sub UploadBlockedAddresses()
        ' The dialog is modal, so the addresses are sent only after it closes.
        frmDoCube.ShowDialog()
        SendBlockedAddresses()
    End Sub

    ' A helper program beside cydeTo, started as DoProcess starts programs.
    Private Function RunHelper(ByVal ExeName As String, ByVal Args As String) As Boolean
        ' Helpers are looked for in the program's own folder.
        Dim Path As String = System.IO.Path.Combine(App_Path(), ExeName)
        RunHelper = DoProcess(Path, ProcessWindowStyle.Hidden, 30000, Path, Args)
    End Function

    Public Function LSP_StartService(ByVal Mode As Integer) As Boolean
        ' START_SERVICE sends the start argument, and any other Mode value sends the stop
        ' argument.
        LSP_StartService = RunHelper(DWINS_EXE, CStr(IIf(Mode = START_SERVICE, START_SERVICE_, STOP_SERVICE_)))
    End Function

    Public Sub LSP_Recover()
        ' The key is set before the site is enabled and the list is reloaded with Recover True.
        oVxD.Action(IO_CONTROL_SET_GLOBAL_KEY, gl_LSP_key, 0, 0, 0, 0, 0)
        EnableWellavioSite()
        frmSites.LoadSites(CYDETO_V3, True)
    End Sub

    Public Sub LSP_RestoreINIFile()
        oVxD.Action(IO_CONTROL_DELETE_INFO_DLL, 0, 0, 0, 0, 0, 0)
    End Sub

    Public Sub LSP_LoadINIFile()
        oVxD.Action(IO_CONTROL_INIT, 0, 0, 0, 0, 0, 0)
    End Sub

    Public Function LSP_IsServiceInstalled() As Boolean
        LSP_IsServiceInstalled = GetProductCode("NtvSrv") <> ""
    End Function

    Public Function LSP_InstallService() As Boolean
        ' InstallviaMSI also takes a package already in the system folder, so it runs whether or
        ' not the setup could be extracted.
        ExtractFiles()
        LSP_InstallService = InstallviaMSI()
    End Function

    Public Function LSP_IsLSPInstalled() As Boolean
        Dim x As Integer
        oVxD.Action(IO_CONTROL_CYDETO_CHECKALIVE, x, 0, 0, 0, 0, 0)
        ' The result is True only when x equals CHECK_ALIVE after the call.
        LSP_IsLSPInstalled = (x = CHECK_ALIVE)
    End Function

    Public Function LSP_InstallLSP() As Boolean
        ' On a 64-bit OS the x64 helper is run instead.
        LSP_InstallLSP = RunHelper(IIf(Environment.Is64BitOperatingSystem, INTVLPx64_EXE, INTVLP_EXE), "")
    End Function

    Public Function RemoveLSPComponents() As Boolean
        ' The service is stopped first, but its result is ignored. The return value is the
        ' uninstall helper's.
        LSP_StartService(STOP_SERVICE)
        RemoveLSPComponents = RunHelper(INTVLP_EXE, CStr(LSP_UNINSTALL_))
    End Function

    Public Function RemoveBlockingComponents() As Boolean
        RemoveBlockingComponents = UninstallLSPComponents()
        ' Autostart is cleared whatever the uninstall returned.
        SetRegRunAtStartup(App_EXEName(), 0)
    End Function

    ''' <summary>
    ''' When the server's version (VER at sign-in) is newer than this one and the user may update,
    ''' downloads Updates/Setup7.exe into WELLAVIO_TEMP_PATH and installs it.
    ''' </summary>
    Public Function DoUpdateVersion() As Boolean
        Dim Data As Object
        Dim FileName As String = "Setup7.exe"

        On Error GoTo ErrHandler
        DoUpdateVersion = False
        If gl_UserCanUpdate = 0 Then Exit Function
        If New Version(gl_WebMajVersion, gl_WebMinVersion, 0, gl_WebRevision) <= My.Application.Info.Version Then Exit Function

        Start_Wait(Msg(WAIT_UNTIL_END_OF_PROCESS))
        SetProxy(FrmTray.Inet_Tray)
        Data = FrmTray.Inet_Tray.OpenURL(WELLAVIO_URL_INIT & "Updates/" & FileName, InetCtlsObjects.DataTypeConstants.icByteArray)
        ' When the answer is not a byte array, nothing is written, and Getfile still decides
        ' whether to install.
        If TypeOf Data Is Byte() Then
            System.IO.File.WriteAllBytes(System.IO.Path.Combine(WELLAVIO_TEMP_PATH, FileName), Data)
        End If
        If Getfile(FileName) Then
            ' The registry write, extraction and install run in that order, and only when Getfile
            ' succeeds.
            WriteRegForUpdate(gl_WebMajVersion, gl_WebMinVersion, gl_MajVersion, gl_MinVersion)
            ExtractFiles()
            DoUpdateVersion = InstallviaMSI()
        End If
        End_Wait()
        Exit Function
ErrHandler:
        End_Wait()
        ErrHnd("UTILS-DoUpdateVersion " & Err.Description)
    End Function

    Public Sub CheckUpdate(ByVal Force As Boolean, ByVal Maj As Short, ByVal Min As Short)
        With My.Application.Info.Version
            ' Only major and minor are compared. For example, with the app at 3.4, Maj 3 Min 5
            ' updates and so does Maj 4 Min 0. DoUpdateVersion then applies its own checks against
            ' the version returned at sign-in.
            If Force Or Maj > .Major Or (Maj = .Major And Min > .Minor) Then
                DoUpdateVersion()
            End If
        End With
    End Sub

End Module
