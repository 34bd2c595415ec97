' Sets up the tray icon and starts the filtering component at launch. Init reads and seeds the
' cydeTo registry settings and sends oVxD a key built from the clock. It then checks that the
' filter service is alive, restarting it and reloading its INI file if not, and passes oVxD the
' debug, blocking and URL-filter modes, the Wellavio addresses and the stored sites. AddTrayIcon
' and RemoveTrayIcon work through FrmTray's NotifyIcon, while ChangeTrayIcon goes through
' Shell_NotifyIcon with the module-level nid. EnableWellavioSite runs twice within Init, once
' before and once after the alive check.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Win32
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Partial Module Utils

''' <summary>
''' Prefix for log and error text; callers add their own leading dash, so messages read like
''' "UTILS--Init".
''' </summary>
Const MODULE_ As String = "UTILS-"

    Private mystreamReader As System.IO.Stream
    Private dblCenterY, dblCenterX, LastResult, LastErrDes, LastErrNum As Object
    Private Const errInvalidKeyLength As Int32 = 65101
    Private Const errInvalidKey As Int32 = 65102
    Private Const errInvalidSize As Int32 = 65103
    Private Const errKeyMissing As Int32 = 65303
    Private Const errClearTextMissing As Int32 = 65304
    Private Const errCipherTextMissing As Int32 = 65305
    Private Const A As Short = 10
    Private Const B As Short = 11
    Private Const C As Short = 12
    Private Const d As Short = 13
    Private Const E As Short = 14
    Private Const f As Short = 15
    Private ByteCounter As Int64
    ''' <summary>
    ''' OFFSET_4 is 2^32 (4294967296) and MAXINT_4 is 2^31 - 1, the largest signed 32-bit value.
    ''' </summary>
    Private Const OFFSET_4 As Double = 4.294967296E+09
    Private Const MAXINT_4 As Int64 = 2147483647

    Private Const S11 As Integer = 7
    Private Const S12 As Integer = 12
    Private Const S13 As Integer = 17
    Private Const S14 As Integer = 22
    Private Const S21 As Integer = 5
    Private Const S22 As Integer = 9
    Private Const S23 As Integer = 14
    Private Const S24 As Integer = 20
    Private Const S31 As Integer = 4
    Private Const S32 As Integer = 11
    Private Const S33 As Integer = 16
    Private Const S34 As Integer = 23
    Private Const S41 As Integer = 6
    Private Const S42 As Integer = 10
    Private Const S43 As Integer = 15
    Private Const S44 As Integer = 21

    ''' <summary>
    ''' Standard Win32 Shell_NotifyIcon command and flag values, plus the mouse message numbers that
    ''' TrayEvent matches.
    ''' </summary>
    Private Const NIM_ADD As Short = &H0S
    Private Const NIM_MODIFY As Short = &H1S
    Private Const NIM_DELETE As Short = &H2S
    Private Const WM_MOUSEMOVE As Short = &H200S
    Private Const NIF_MESSAGE As Short = &H1S
    Private Const NIF_ICON As Short = &H2S
    Private Const NIF_TIP As Short = &H4S
    Private Const WM_LBUTTONDBLCLK As Short = &H203S
    Private Const WM_LBUTTONDOWN As Short = &H201S
    Private Const WM_LBUTTONUP As Short = &H202S
    Private Const WM_RBUTTONDBLCLK As Short = &H206S
    Private Const WM_RBUTTONDOWN As Short = &H204S
    Private Const WM_RBUTTONUP As Short = &H205S
    ''' <summary>
    ''' Holds the tray data that ChangeTrayIcon sends with NIM_MODIFY; it assigns only hIcon, and
    ''' the other fields keep whatever they already hold.
    ''' </summary>
    Private nid As NOTIFYICONDATA


    ''' <summary>
    ''' ANSI entry point of shell32; the empty body is the P/Invoke declaration form, and
    ''' SetLastError lets Marshal.GetLastWin32Error read a failure code.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("shell32", EntryPoint:="Shell_NotifyIconA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Function Shell_NotifyIcon(ByVal dwMessage As Integer, ByRef pnid As NOTIFYICONDATA) As Boolean
    End Function

    ''' <summary>
    ''' VB sizes arrays by upper bound, so State has five elements and ByteBuffer has 64 bytes.
    ''' </summary>
    Private State(4) As Long
    Private ByteBuffer(63) As Byte

    ''' <summary>
    ''' Hides FrmTray and shows its NotifyIcon with the given icon and tooltip; any exception is
    ''' passed to ErrHnd instead of propagating.
    ''' </summary>
    Public Sub AddTrayIcon(ByRef hwnd As Integer, _
                            ByRef hIcon As System.Drawing.Icon, _
                            ByRef sTTText As String)
        Try

            FrmTray.Hide()
            FrmTray.NotifyIcon.Icon = hIcon
            FrmTray.NotifyIcon.Text = sTTText
            FrmTray.NotifyIcon.Visible = True

        Catch ex As Exception
            Dim sErrMsg As String
            sErrMsg = MODULE_ + "-AddTrayIcon " + Err.Description

            ErrHnd(sErrMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Hides only the icon; FrmTray itself is left as it is.
    ''' </summary>
    Public Sub RemoveTrayIcon()

        FrmTray.NotifyIcon.Visible = False

    End Sub

    Public Sub TrayEvent(ByRef frmApp As System.Windows.Forms.Form, ByRef mnuPop As System.Windows.Forms.ToolStripMenuItem, ByRef fXCoord As Single)

        ' Treats the X coordinate in twips as the tray callback message. For example, at 15 twips
        ' per pixel, 7725 / 15 = 515 = &H203, a left double-click, which shows frmApp. Every other
        ' case does nothing.
        Select Case CInt(fXCoord / VB6.TwipsPerPixelX())
            Case WM_LBUTTONUP
            Case WM_LBUTTONDOWN
            Case WM_LBUTTONDBLCLK
                frmApp.Show()
            Case WM_RBUTTONDOWN
            Case WM_RBUTTONUP

            Case WM_RBUTTONDBLCLK
        End Select

    End Sub

    ''' <summary>
    ''' Updates the icon through nid rather than through the FrmTray NotifyIcon used by AddTrayIcon
    ''' and RemoveTrayIcon.
    ''' </summary>
    Public Sub ChangeTrayIcon(ByRef hIcon As Integer)

        nid.hIcon = hIcon
        Shell_NotifyIcon(NIM_MODIFY, nid)

    End Sub

    ''' <summary>
    ''' Returns Success unless the blocked check fails (no_session) or a runtime error reaches
    ''' Err_Handler (error_exit_with_message).
    ''' </summary>
    Public Function Init() As Short

        On Error GoTo Err_Handler
        Dim i As Integer
        Dim bDial As String
        Dim sServerIP As String
        Dim sServerName As String
        Dim sSite As String
        Dim sRAS As String
        Dim j As Short

        Init = enum_init_result.Success

        mRegTool.hKey = Hkeys.HKEY_CURRENT_USER
        ' Current_User
        mRegTool.RegistryPath = "Software\Microsoft\Windows\CurrentVersion\"

        ' Writes 0 to GlobalUserOffline under Internet Settings each time Init runs.
        RegistryHdl.VxdSaveBinSetting("Software\Microsoft\Windows\CurrentVersion\", "Internet Settings", "GlobalUserOffline", 0, "")


        mRegTool.hKey = Hkeys.HKEY_LOCAL_MACHINE
        mRegTool.RegistryPath = "System\CurrentControlSet\Services\VxD\"

        ' Records the application folder as AppPath on every start.
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "AppPath", My.Application.Info.DirectoryPath)

        ' A missing Dial value is saved as "1" so later reads find it; g_DialDefault is then True
        ' only when the value is exactly "1".
        bDial = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "Dial")
        If bDial = "" Then
            RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Dial", "1")
            bDial = "1"
        End If

        sServerIP = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "ServerIP")
        If sServerIP = "" Or sServerIP = "0.0.0.0" Then
            RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "ServerIP", IP_Wellavio0 & "." & IP_Wellavio1 & "." & IP_Wellavio2 & "." & IP_Wellavio3)
        Else
            WriteToLog(MODULE_ & "-Init " & " - " & sServerIP, False)
        End If

        sServerName = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "ServerName")
        If sServerName = "" Then
            ' Stores WELLAVIO_URL_INIT without its last character; an empty WELLAVIO_URL_INIT makes Left
            ' fail and ends Init through Err_Handler.
            RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "ServerName", Left(WELLAVIO_URL_INIT, Len(WELLAVIO_URL_INIT) - 1))
        Else
            WriteToLog(MODULE_ & "-Init " & " - ServerName " & sServerName, False)
        End If

        g_DialDefault = (bDial = "1")

        oVxD.Init()
        ' At 14:30:15 the key is 14*1111 + 30*60 + 15 = 17369. Its largest value, at 23:59:59, is
        ' 29152. It is sent to oVxD before any site is added.
        gl_LSP_key = Now.Hour * 1111 + Now.Minute * 60 + Now.Second
        ' Logs through ErrHnd only the fact that the key was set, not its value.
        ErrHnd(MODULE_ & "-Init " & " Set gl_LSP_Key")
        oVxD.Action(IO_CONTROL_SET_GLOBAL_KEY, gl_LSP_key, 0, 0, 0, 0, 0)

        Call EnableWellavioSite()

        ' i is read back after the call. Only CHECK_ALIVE skips the restart; 769 shows message 101
        ' without retrying; any other value restores and reloads the INI file, checks again and
        ' ends the app if it is still not CHECK_ALIVE.
        oVxD.Action(IO_CONTROL_CYDETO_CHECKALIVE, i, 0, 0, 0, 0, 0)
        If i <> CHECK_ALIVE Then
            LSP_StartService(START_SERVICE)
            ' Waits one second after starting the service and before the branch that may restore
            ' the INI file and check again.
            Threading.Thread.Sleep(1000)

            If i = 769 Then
                Call Message(MSG_LSP_IN_ERROR, MsgBoxStyle.OkOnly, "", "-dll-")
            Else
                Call LSP_RestoreINIFile()
                Call LSP_LoadINIFile()
                Sleep(2000)
                oVxD.Action(IO_CONTROL_CYDETO_CHECKALIVE, i, 0, 0, 0, 0, 0)
                If i <> CHECK_ALIVE Then
                    Call Message(MSG_INVALID_LP_INSTALLATION, MsgBoxStyle.OkOnly, "", "-dll-")
                    Call End_App("-Init ", 0, False)
                End If
            End If
        End If

        ' Debug mode is sent as all ones or all zeros across the six arguments.
        If GL_DEBUG_LSP_STATE Then
            oVxD.Action(IO_CONTROL_CODE_DEBUG_MODE, 1, 1, 1, 1, 1, 1)
        Else
            oVxD.Action(IO_CONTROL_CODE_DEBUG_MODE, 0, 0, 0, 0, 0, 0)

        End If

        oVxD.Action(IO_CONTROL_BLOCK_OFFENDING_BLOC, 1, 0, 0, 0, 0, 0)

        oVxD.Action(IO_CONTROL_FILTER_BY, FILTER_BY_URL, 0, 0, 0, 0, 0)

        ' Adds the Wellavio addresses again, now after blocking and URL filtering have been set.
        Call EnableWellavioSite()


        ' Reads Site1, Site2, and so on in order and stops at the first empty slot, so entries
        ' after a gap are never loaded. Each entry is decrypted and treated as an IP address, a
        ' port or a URL by its prefix.
        For j = 1 To MAX_SITES_IN_REGISTRY
            sSite = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "Site" & CStr(j))
            If sSite <> "" Then
                sSite = QuickDecrypt(sSite)
                Debug.Print(sSite)

                WriteToLog(MODULE_ & "-Init " & " - Site: " & sSite, False)

                If Left(sSite, 3) = "IP:" Then
                    If Not oVxD Is Nothing And Len(sSite) > 3 Then
                        Dim arrIP() As String
                        arrIP = Split(Right(sSite, Len(sSite) - 3), ".")
                        If UBound(arrIP) > 2 Then
                            oVxD.Action(IO_CONTROL_CODE_ADD_IPADDR, CInt(Val(arrIP(0))), CInt(Val(arrIP(1))), CInt(Val(arrIP(2))), CInt(Val(arrIP(3))), 0, 255)

                        End If
                    End If
                ElseIf Left(sSite, 5) = "PORT:" Then
                    If Not oVxD Is Nothing And Len(sSite) > 5 Then
                        ' CInt fails on a non-numeric port, which sends Init to Err_Handler and
                        ' skips the remaining steps.
                        oVxD.Action(IO_CONTROL_ADD_PROTOCOL_AND_PORT, 0, 0, 0, 0, CInt(Right(sSite, Len(sSite) - 5)), 255)
                    End If
                Else
                    WriteToLog(MODULE_ & "-Init " & " Added site " & sSite, False)
                    ' Any entry without a recognised prefix is added as a URL with the same 1, 1,
                    ' 123 arguments used for the Wellavio addresses.
                    oVxD.AddURL(sSite, 1, 1, 123)
                End If

            Else
                Exit For
            End If

        Next

        ' The registration site is decrypted, added to oVxD, then opened with the system's default
        ' handler through Process.Start.
        sRAS = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "RegisterSite")
        If sRAS <> "" Then
            sRAS = QuickDecrypt(sRAS)
            oVxD.AddURL(sRAS, 1, 1, 123)
            System.Diagnostics.Process.Start(sRAS)
            Call WriteToLog(MODULE_ & "-Init " & " - RegisterSite: " & sRAS, False)
        End If


        ' In these modes a failed check marks the computer as not connected, shows
        ' Msg(THE_COMPUTER_IS_NOT_CONNECTED) in the tray and returns no_session without running
        ' anything further.
        If SERVER_FILTERING_MODE Or AUTOSTART_MODE Then

            If Not CheckIfBlocked(True) Then
                Call WriteToLog(MODULE_ & "-Init " & " - " & Msg(THE_COMPUTER_IS_NOT_CONNECTED), False)

                THE_COMPUTER_IS_NOT_CONNECTED_STATE = True
                Call PutinTray("Utils-Init", Msg(THE_COMPUTER_IS_NOT_CONNECTED))
                Init = enum_init_result.no_session

                Exit Function
            End If


        End If

Exit_Handler:
        Exit Function
' Any runtime error after On Error lands here. It is logged, Init returns error_exit_with_message,
' and Resume clears the error before leaving through Exit_Handler.
Err_Handler:
        ErrHnd(MODULE_ & "-Init " & Err.Description)
        Init = enum_init_result.error_exit_with_message
        Resume Exit_Handler
    End Function

    ''' <summary>
    ''' Adds the Wellavio URL and IP addresses only when the URL fits within MAX_URL_LENGTH;
    ''' otherwise it logs URL_TOO_LONG with the URL and adds none of them. Errors from AddURL are
    ''' logged and stop the remaining additions.
    ''' </summary>
    Public Sub EnableWellavioSite()

        On Error GoTo Err_Handler
        WriteToLog(MODULE_ & "-EnableeWellavioSite ", False)

        If Len(WELLAVIO_URL_INIT) <= MAX_URL_LENGTH Then
            oVxD.AddURL(WELLAVIO_URL_INIT, 1, 1, 123)

            oVxD.AddURL(WELLAVIO_IP_INIT, 1, 1, 123)
            oVxD.AddURL(WELLAVIO_IP_INIT, 1, 1, 123)

            oVxD.AddURL(SECONDARY_WELLAVIO_IP_INIT, 1, 1, 123)
            oVxD.AddURL(TERTIARY_WELLAVIO_IP_INIT, 1, 1, 123)
        Else
            ErrHnd(Msg(URL_TOO_LONG) + WELLAVIO_URL_INIT)
        End If

Exit_Handler:
        Exit Sub
Err_Handler:

        ErrHnd(MODULE_ & "-EnableeWellavioSite " & Err.Description)

        Resume Exit_Handler
    End Sub

End Module
