' Puts the program's globals as Sub Main leaves them, against the stand-in server that test.sh
' starts (port in PORT), and reads the driver connector's journal.
Module TestEnv
    Private Prepared As Boolean

    Sub Prepare()
        If Prepared Then Exit Sub
        Prepared = True
        WELLAVIO_TEMP_PATH = Path.GetTempPath().TrimEnd(Path.DirectorySeparatorChar)
        WELLAVIO_URL_INIT = "http://" & WELLAVIO_HOST & "/"
        WELLAVIO_IP_INIT = "http://127.0.0.1/"
        WellavioProxy = "127.0.0.1:" & If(Environment.GetEnvironmentVariable("PORT"), "8099")
        GL_DEBUG_STATE = True
        TheLanguage = "EN"
        InitMsg()
        TheInet = Global.cydeTo.My.MyProject.Forms.frmMain.Inet
    End Sub

    ' The journal lines written since Mark (a count of lines read before).
    Function Journal(Optional ByVal Mark As Integer = 0) As String()
        Dim Lines() As String = If(File.Exists(VXDCONNECTORLPLib.Connector.JournalPath), File.ReadAllLines(VXDCONNECTORLPLib.Connector.JournalPath), New String() {})
        Return Lines.Skip(Mark).Select(Function(l) l.Substring(l.IndexOf(" "c) + 1)).ToArray()
    End Function

    Function Mark() As Integer
        Return Journal().Length
    End Function

    Function Setting(ByVal Name As String) As String
        Return RegistryHdl.VxdGetSetting("Software\", "cydeTo", Name)
    End Function

    Function ProgramsLogPath() As String
        Return Path.Combine(Path.GetTempPath(), "programs.log")
    End Function

    ' programs.log of the stand-in programs, once it holds Text (at most 10 s later).
    Function ProgramsLog(ByVal Text As String) As String
        For i As Integer = 1 To 100
            If File.Exists(ProgramsLogPath) AndAlso File.ReadAllText(ProgramsLogPath).Contains(Text) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return If(File.Exists(ProgramsLogPath), File.ReadAllText(ProgramsLogPath), "")
    End Function
End Module
