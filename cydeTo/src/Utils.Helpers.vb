Option Strict Off
Option Explicit On
Partial Module Utils

    ''' <summary>
    ''' Writes the line to the log through ErrHnd, when Force is set or the Debug setting is on.
    ''' </summary>
    Public Sub WriteToLog(ByVal strText As String, Optional ByVal Force As Boolean = False)
        If Force Or GL_DEBUG_STATE Then
            ErrHnd(strText)
        End If
    End Sub

    Public Function App_Path() As String
        App_Path = My.Application.Info.DirectoryPath
    End Function

    Public Function App_EXEName() As String
        App_EXEName = My.Application.Info.AssemblyName
    End Function

    ''' <summary>
    ''' True when another process runs this same program.
    ''' </summary>
    Public Function App_PrevInstance() As Boolean
        Dim Current As Process = Process.GetCurrentProcess()
        App_PrevInstance = False
        For Each p As Process In Process.GetProcessesByName(Current.ProcessName)
            Try
                If p.Id <> Current.Id AndAlso p.MainModule.FileName = Current.MainModule.FileName AndAlso _
                   InStr(GetCommandLine(p.Id), App_EXEName() & ".exe") > 0 Then
                    App_PrevInstance = True
                End If
            Catch
            End Try
        Next
    End Function

    ' The command line of a process; under Mono every program runs as "mono", so the program's own
    ' name is only seen there.
    Private Function GetCommandLine(ByVal Id As Integer) As String
        Dim CmdLine As String = "/proc/" & Id & "/cmdline"
        If System.IO.File.Exists(CmdLine) Then
            GetCommandLine = Replace(System.IO.File.ReadAllText(CmdLine), Chr(0), " ")
        Else
            GetCommandLine = App_EXEName() & ".exe"
        End If
    End Function

    Public Sub SetProxy(ByRef Inet As AxInetCtlsObjects.AxInet)
        If WellavioProxy <> "" Then
            Inet.AccessType = InetCtlsObjects.AccessConstants.icNamedProxy
            Inet.Proxy = WellavioProxy
        End If
    End Sub

    Public Sub BlockVxd(ByVal Origin As String)
        oVxD.Action(IO_CONTROL_CODE_REMOVE_ALL, 0, 0, 0, 0, 0, 0)
        WriteToLog("Blocking all from " & Origin, True)
    End Sub

    ''' <summary>
    ''' 0 is the connected icon, any other value the not-connected one.
    ''' </summary>
    Public Function GetIcon(ByVal i As Integer) As System.Drawing.Icon
        If bPureNetEdition Then
            GetIcon = IIf(i = 0, My.Resources.PURENET32, My.Resources.PURENET32_NOTCONNECTED)
        Else
            GetIcon = IIf(i = 0, My.Resources.WELLAVIO32, My.Resources.WELLAVIO32_NOTCONNECTED)
        End If
    End Function

    Public Function cydeTo_APP_NAME() As String
        cydeTo_APP_NAME = IIf(bPureNetEdition, PURENET_CAPTION, "cydeTo")
    End Function

    Public Function MakeUserID() As String
        MakeUserID = Trim(gl_UserID)
    End Function

    Public Function GetCmpName() As String
        GetCmpName = Environment.MachineName
    End Function

    Public Sub SetServerFilteringTrue()
        SERVER_FILTERING_MODE = True
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "SF", "1")
        oVxD.Action(IO_CONTROL_CODE_ALLOW_ALL, 256, 256, 256, 256, 256, 255)
    End Sub

    Public Sub SetSafelineSignatureTrue()
        SAFELINE_SIGNATURE_MODE = True
        oVxD.Action(IO_CONTROL_SAFELINE_SIGNATURE, 1, 0, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' The stored user name and password, saved with RegistryHdl.Encrypt.
    ''' </summary>
    Public Sub GetUser(ByRef UserName As String, ByRef Password As String)
        UserName = RegistryHdl.Decrypt(RegistryHdl.VxdGetSetting("Software\", "cydeTo", "UserName"))
        Password = RegistryHdl.Decrypt(RegistryHdl.VxdGetSetting("Software\", "cydeTo", "Password"))
    End Sub

    Public Sub SetLastUpdated()
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "LastUpdated", CStr(Now))
    End Sub

    ''' <summary>
    ''' Pings the host (or the ip), or the ServerIP setting when both are empty.
    ''' </summary>
    Public Function CheckPing(ByVal Mode As Integer, ByVal Host As String, ByVal IP As String) As String
        Dim Target As String = Host
        If Target = "" Then Target = IP
        If Target = "" Then Target = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "ServerIP")
        Try
            Dim Reply As System.Net.NetworkInformation.PingReply = New System.Net.NetworkInformation.Ping().Send(Target, 3000)
            If Reply.Status = System.Net.NetworkInformation.IPStatus.Success Then
                CheckPing = "Ping " & Target & " OK"
            Else
                CheckPing = "Ping " & Target & " Failed"
            End If
        Catch ex As Exception
            CheckPing = "Ping " & Target & " Failed"
        End Try
    End Function

    Public Function GetFileVersionInformation(ByVal FilePath As String) As String
        GetFileVersionInformation = ""
        If System.IO.File.Exists(FilePath) Then
            GetFileVersionInformation = FileVersionInfo.GetVersionInfo(FilePath).FileVersion & ""
        End If
    End Function

    Public Function GetSpecialFolderByCLSID(ByVal CSIDL As Integer) As String
        GetSpecialFolderByCLSID = Environment.GetFolderPath(CType(CSIDL, Environment.SpecialFolder))
    End Function

    ''' <summary>
    ''' True when Value stands in the list before the end marker -9999.
    ''' </summary>
    Public Function IsIn(ByVal Value As Integer, ByVal ParamArray List() As Integer) As Boolean
        For Each Item As Integer In List
            If Item = -9999 Then Exit For
            If Item = Value Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Four characters, the lowest byte first: the inverse of RegTools.StrToLong.
    ''' </summary>
    Public Function LongToStr(ByVal lValue As Integer) As String
        LongToStr = ChrW(lValue And &HFF) & ChrW((lValue >> 8) And &HFF) & ChrW((lValue >> 16) And &HFF) & ChrW((lValue >> 24) And &HFF)
    End Function

    ''' <summary>
    ''' The name of the setting that holds the uninstall key.
    ''' </summary>
    Public Function GetKDate() As String
        GetKDate = "KDate"
    End Function

    ''' <summary>
    ''' Today's date as the text the uninstall hash is made with.
    ''' </summary>
    Public Function SetKDate() As String
        SetKDate = Format(Today, "yyyyMMdd")
    End Function

    Public Function MakeCode(ByVal Serial As String, ByVal Part1 As Integer, ByVal Part2 As Integer) As String
        MakeCode = MD5Encrypt(Serial & "-" & Part1 & "-" & Part2)
    End Function

End Module
