' Gathers system and install details for the rest of the program: whether a downloaded file
' arrived, the serial number of the drive the program runs from, an update marker in the registry,
' the UI language, the user's feature flags and a file's version resource. Getfile waits on
' FrmTray.Inet_Tray before it checks the file. WriteRegForUpdate and CheckPreviousUpdateForSuccess
' share the Update value under Software\cydeTo, written as "date,major.minor" and read back in
' that shape. SetLanguage and ScanUserType only set module-wide globals, so callers must run them
' before reading TheLanguage or the USER_ flags. Most routines log failures through ErrHnd and do
' not rethrow.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Math

Partial Module Utils
    ''' <summary>
    ''' Waits for the Inet transfer to finish, then checks that the file exists under
    ''' WELLAVIO_TEMP_PATH. A non-empty strFile2 names the file to look for instead of strFile. Returns
    ''' True only when that file is present; any error is logged and shown, and the result is False.
    ''' </summary>
    Private Function Getfile(ByRef strFile As String, Optional ByRef strFile2 As String = "") As Boolean
        On Error GoTo ErrHandler

        ' The FileSystemObject is late bound; Option Strict Off lets FileExists resolve at run
        ' time.
        Dim fso As Object = CreateObject("Scripting.FileSystemObject")

        Getfile = False
        Dim strFile_OK As String
        ' A non-empty strFile2 replaces strFile as the name checked. strFile is then ignored.
        If strFile2 <> "" Then
            strFile_OK = strFile2
        Else
            strFile_OK = strFile
        End If
        Dim sTest As String

        ' The wait ends on the first pass after more than 120 seconds have passed, or once the
        ' Inet control stops executing. With a start of 10:00:00, a timeout exits at 10:02:01,
        ' when DateDiff gives 121. DoEvents keeps the message pump running so the transfer can
        ' finish while this loop spins.
        Dim tStart As Date = Now
        Do
            If DateDiff(DateInterval.Second, tStart, Now) > 120 Then Exit Do
            System.Windows.Forms.Application.DoEvents()
            If FrmTray.Inet_Tray.StillExecuting = False Then Exit Do
        Loop

        ' The existence check runs whether the wait finished or timed out. A timeout with no file
        ' shows the message and returns False.
        If Not fso.FileExists(WELLAVIO_TEMP_PATH & "\" & strFile_OK) Then

            MsgBox("Cannot Get " & WELLAVIO_TEMP_PATH & "\" & strFile_OK)

        Else
            Getfile = True
        End If

ExitHandler:
        Exit Function

ErrHandler:
        ' The error is both logged and shown to the user. Resume ExitHandler leaves Getfile at its
        ' initial False.
        sTest = Err.Description
        ErrHnd("UTILS--GetFile " & sTest)
        MsgBox(sTest)
        Resume ExitHandler

    End Function

    Public Function GetSerialNumber() As String

        Dim tDrives As Object
        Dim tDriveType As String
        Dim tSerialNumber As String

        Dim fso As Object
        fso = CreateObject("Scripting.FileSystemObject")

        ' On any error the function returns without assigning a result, so the caller gets Nothing
        ' rather than a serial string.
        On Error GoTo ErrHandler

        Dim strDirectory As String
        strDirectory = App_Path()

        fso = CreateObject("Scripting.FileSystemObject")

        With fso
            ' The chain goes from App_Path to an absolute path, then to a drive name such as "C:",
            ' then to the Drive object. The serial is therefore the volume serial of the drive the
            ' program runs from.
            tDrives = fso.GetDrive(fso.GetDriveName(fso.GetAbsolutePathName(strDirectory)))

            Select Case tDrives.DriveType
                Case 0
                    tDriveType = "Unknown"
                Case 1
                    tDriveType = "Removable"
                Case 2
                    tDriveType = "Fixed"
                Case 3
                    tDriveType = "Network"
                Case 4
                    tDriveType = "CD-ROM"
                Case 5
                    tDriveType = "RAM Disk"
            End Select

            tSerialNumber = tDrives.SerialNumber

        End With

        ' A negative serial becomes its magnitude through CDbl and Abs, so -1234 gives "1234". The
        ' Double is turned back into a String implicitly under Option Strict Off.
        GetSerialNumber = Math.Abs(CDbl(tSerialNumber))

ExitHandler:
        Exit Function

ErrHandler:
        LastError = Err.Description
        Dim mStr As String = "UTILS--GetSerialNumber " & LastError
        ErrHnd(mStr)
        Resume ExitHandler

    End Function


    'Uses the VXD for Registry functions
    Private Sub WriteRegForUpdate(ByRef WebMajVersion As Short, ByRef WebMinVersion As Short, ByRef MajVersion As Short, ByRef MinVersion As Short)

        ' The stored value is the current date and time in culture format, then a comma, then the
        ' web version. WebMaj 3 and WebMin 14 give "<now>,3.14". MajVersion and MinVersion are not
        ' used.
        On Error GoTo ErrHandler

        With mRegTool
            ' mRegTool's hKey and path are set before the RegistryHdl call.
            .hKey = gl_Registry_Type
            .RegistryPath = "System\CurrentControlSet\Services\VxD\"

            Dim tstrUpdate As String
            tstrUpdate = Now & "," & CStr(WebMajVersion) & "." & CStr(WebMinVersion)

            RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Update", tstrUpdate)

        End With

ExitHandler:
        Exit Sub

ErrHandler:
        LastError = Err.Description
        Dim mStr As String = "UTILS--WriteRegForUpgrade " & LastError
        ErrHnd(mStr)
        Resume ExitHandler

    End Sub

    'Uses the VXD for Registry functions
    Private Function CheckPreviousUpdateForSuccess() As Boolean

        Dim tstrUpdate As String
        Dim tstrUpdateParts() As String
        Dim tstrVersionParts() As String

        On Error GoTo ErrHandler

        ' True is returned only when the stored major.minor equals the running assembly's
        ' Version.Major and Minor. Every early exit returns False.
        CheckPreviousUpdateForSuccess = False

        With mRegTool
            .hKey = gl_Registry_Type
            .RegistryPath = "System\CurrentControlSet\Services\VxD\"
            tstrUpdate = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "Update")

            ' An empty or missing Update value counts as a failed update.
            If tstrUpdate = "" Then
                'v3.07B changed from TRUE to FALSE
                CheckPreviousUpdateForSuccess = False
                Exit Function
            End If

            ' Part 0 is the date and part 1 is the version. A value with no comma makes
            ' tstrUpdateParts(1) throw, which goes to ErrHandler and returns False.
            tstrUpdateParts = Split(tstrUpdate, ",")
            tstrVersionParts = Split(tstrUpdateParts(1), ".")


            ' A version with no "." has only one part, so the function returns False.
            If UBound(tstrVersionParts) < 1 Then
                Exit Function
            End If

            ' When the stored date is today, a version mismatch returns False here. The comparison
            ' below applies the same test for any date.
            If IsDate(tstrUpdateParts(0)) Then
                If DatePart(DateInterval.Day, CDate(tstrUpdateParts(0))) = DatePart(DateInterval.Day, Now) Then
                    If DatePart(DateInterval.Month, CDate(tstrUpdateParts(0))) = DatePart(DateInterval.Month, Now) Then
                        If DatePart(DateInterval.Year, CDate(tstrUpdateParts(0))) = DatePart(DateInterval.Year, Now) Then

                            If CDbl(tstrVersionParts(0)) <> My.Application.Info.Version.Major Or _
                               CDbl(tstrVersionParts(1)) <> My.Application.Info.Version.Minor Then
                                CheckPreviousUpdateForSuccess = False
                                Exit Function
                            End If

                        End If
                    End If

                End If

            End If

            ' The parts are compared numerically. A stored "3.14" against a running 3.14 gives
            ' True, while a running 3.15 gives False.
            If CDbl(tstrVersionParts(0)) <> My.Application.Info.Version.Major Or _
               CDbl(tstrVersionParts(1)) <> My.Application.Info.Version.Minor Then
                CheckPreviousUpdateForSuccess = False
                Exit Function
            End If

            CheckPreviousUpdateForSuccess = True

        End With

ExitHandler:
        Exit Function

ErrHandler:
        LastError = Err.Description
        Dim mStr As String = "UTILS--CheckPreviousUpdateForSuccess " & LastError
        ErrHnd(mStr)
        Resume ExitHandler

    End Function

    Public Sub SetLanguage()

        Dim tCountry As Integer
        Dim tLanguage As String

        'v3.13B - reinstated defaults
        'Language dictated by Country Setting.
        'if country setting <> Hebrew or English then default to English
        TheLanguage = "EN"

        ' GetUserDefaultLangID returns the user's default language identifier. That number is what
        ' the COUNTRY_ constants are compared with.
        tCountry = GetUserDefaultLangID()


        WriteToLog("UTILS-SetLanguage - LCID " & tCountry, False)

        ' Only OS major versions 5 and 6 use the language ID. Any other major version forces HE.
        If OS.dwMajorVersion = 5 Or OS.dwMajorVersion = 6 Then
            If tCountry = COUNTRY_HEBREW Then TheLanguage = "HE" : TheCountry = CStr(COUNTRY_HEBREW) 'Hebrew
            If tCountry = COUNTRY_ENGLISH_US Then TheLanguage = "EN" : TheCountry = CStr(COUNTRY_ENGLISH_US) 'English (US)
            If tCountry = COUNTRY_ENGLISH_UK Then TheLanguage = "EN" : TheCountry = CStr(COUNTRY_ENGLISH_UK) 'English (UK)
            If tCountry = COUNTRY_FRENCH Then TheLanguage = "FR" : TheCountry = CStr(COUNTRY_FRENCH) 'French
        Else
            TheLanguage = "HE" 'Windows 98 OS
        End If


        'v3.00b added to override country defaults which are eng etc for USA etc
        'v2.06 added to check for user language override - release.v1.30.212.

        'Language dictated by user selection in Admin section of the application 

        tLanguage = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "Language")

        ' A non-empty registry Language value wins over both the OS-based choice and the default.
        If tLanguage <> "" Then TheLanguage = tLanguage

    End Sub

    ''' <summary>
    ''' Returns the low 16 bits as a signed Short. When bit 15 is set, it ORs &amp;H8000S with the
    ''' low 15 bits, so a value of &amp;H8000 or more never has to be converted into Short.
    ''' &amp;H1234ABCD gives &amp;HABCD, which is -21555, and &amp;H00001234 gives &amp;H1234. The
    ''' If relies on Option Strict Off treating a nonzero result as True.
    ''' </summary>
    Private Function LoWord(ByRef wParam As Integer) As Short

        If wParam And &H8000 Then
            LoWord = &H8000S Or (wParam And &H7FFF)
        Else
            LoWord = wParam And &HFFFF
        End If

    End Function

    'Get User Locale Info (THEORETICALLY)
    Public Function GetUserLocaleInfo(ByVal dwLocaleID As Integer, _
                                    ByVal dwLCType As Integer) As String
        Dim strBuffer As String
        Dim nReturn As Integer

        strBuffer = ""
        ' The first call uses an empty buffer to learn the required length in characters,
        ' including the terminating null.
        nReturn = GetLocaleInfo(dwLocaleID, dwLCType, strBuffer, Len(strBuffer))

        GetUserLocaleInfo = ""

        If nReturn > 0 Then
            ' The second call fills a buffer of exactly that length. Left then drops the trailing
            ' null, and a zero return from either call leaves the result "".
            strBuffer = Space(nReturn)
            nReturn = GetLocaleInfo(dwLocaleID, dwLCType, strBuffer, Len(strBuffer))

            If nReturn > 0 Then
                GetUserLocaleInfo = Microsoft.VisualBasic.Left(strBuffer, nReturn - 1)
            End If
        End If
        Exit Function

    End Function

    Public Sub ScanUserType()

        'v3.08a removed below...limits were removed way back...
        'gl_UserType is set by Web during Config.
        'mLimits() are set in web object, and contains numeric limits.
        'USER_OPEN_ALL_SITES for students, limit is in user profile.

        USER_FLOATING_LICENSE = False
        ' Every flag except IS_USER_INACTIVE is reset to its default first, so flags set by an
        ' earlier call do not carry over.
        USER_OPEN_ALL_SITES = False
        USER_NORMAL = True
        USER_EMAIL_ONLY = False
        USER_NO_COMMON_SITES = False 'v3.10.0.0
        USER_DONT_UPDATE_TIME = True
        USER_CAN_ADD_LOCAL_SITES = False
        USER_NO_NEWS = False

        USER_STANDARD_PORTAL = False
        USER_PROFESSIONAL_PORTAL = False

        USER_GUR = False
        USER_VAADA = False
        USER_BELZ = False
        USER_BOYAN = False
        USER_USA = False
        USER_PERSONAL_PORTAL = False

        Try
            Dim TheUser As String
            ' gl_UserType is read as single characters counted from the right end. The last
            ' character picks the package: 0 inactive, 2 normal, 3 USA, 7 GUR, 8 VAADA, 9 BELZ and
            ' A BOYAN.
            TheUser = Trim(gl_UserType)
            If Len(TheUser) > 0 Then

                If Mid(TheUser, Len(TheUser), 1) = "0" Then
                    IS_USER_INACTIVE = True
                End If

                If Mid(TheUser, Len(TheUser), 1) = "2" Then
                    USER_NORMAL = True 'basic support
                End If
                If Mid(TheUser, Len(TheUser), 1) = "3" Then
                    USER_USA = True 'basic support
                End If
                ' The second character from the right picks the portal type (4 personal, 5
                ' standard, 6 professional). The length guard matters because with one character
                ' Mid would get start 0 and throw.
                If Len(TheUser) > 1 AndAlso Mid(TheUser, Len(TheUser) - 1, 1) = "4" Then
                    USER_PERSONAL_PORTAL = True
                End If
                If Len(TheUser) > 1 AndAlso Mid(TheUser, Len(TheUser) - 1, 1) = "5" Then
                    USER_STANDARD_PORTAL = True
                End If
                If Len(TheUser) > 1 AndAlso Mid(TheUser, Len(TheUser) - 1, 1) = "6" Then
                    USER_PROFESSIONAL_PORTAL = True
                End If
                'v3.10b added bnei israel package
                If Mid(TheUser, Len(TheUser), 1) = "7" Then
                    ' "7" sets GUR and also bars common sites. A value of just "7" runs only these
                    ' last-character checks, because every deeper position needs a longer string.
                    USER_GUR = True : USER_NO_COMMON_SITES = True 'common sites not allowed.
                End If

                'v3.11b refer to release notes
                'One vaada setting supports Belz and Boyan users,
                'one setting for the general population [no common sites],
                If Mid(TheUser, Len(TheUser), 1) = "8" Then
                    USER_VAADA = True : USER_NO_COMMON_SITES = True 'common sites not allowed.
                End If

                If Mid(TheUser, Len(TheUser), 1) = "9" Then
                    ' BELZ and BOYAN clear USER_NO_COMMON_SITES. The seventh-from-right check
                    ' below runs later and can still set it back to True.
                    USER_BELZ = True : USER_NO_COMMON_SITES = False 'common sites allowed.
                End If

                If Mid(TheUser, Len(TheUser), 1) = "A" Then
                    USER_BOYAN = True : USER_NO_COMMON_SITES = False  'common sites allowed.
                End If
            End If

            'v3.05a added length
            If Len(TheUser) > 1 Then 'don't update web timers.
                If Mid(TheUser, Len(TheUser) - 1, 1) = "1" Then USER_DONT_UPDATE_TIME = True
            End If

            If Len(TheUser) > 2 Then
                ' A "1" in the third position from the right allows local sites, and the next
                ' block checks the fourth position for a floating license. "13" sets USA and the
                ' don't-update-time flag, and nothing further, because its length is 2.
                If Mid(TheUser, Len(TheUser) - 2, 1) = "1" Then USER_CAN_ADD_LOCAL_SITES = True
            End If

            If Len(TheUser) > 3 Then
                If Mid(TheUser, Len(TheUser) - 3, 1) = "1" Then USER_FLOATING_LICENSE = True
            End If

            If Len(TheUser) > 4 Then
                ' The same character decides both flags: "1" means no news and "2" means open all
                ' sites. The Len > 4 guard applies whatever OPEN_ALL_SITES_POSITION is.
                If Mid(TheUser, Len(TheUser) - OPEN_ALL_SITES_POSITION, 1) = "1" Then USER_NO_NEWS = True
                If Mid(TheUser, Len(TheUser) - OPEN_ALL_SITES_POSITION, 1) = "2" Then USER_OPEN_ALL_SITES = True
            End If

            If Len(TheUser) > 5 Then
                If Mid(TheUser, Len(TheUser) - 5, 1) = "1" Then USER_EMAIL_ONLY = True
            End If

            'v3.10.0.09
            If Len(TheUser) > 6 Then 'no common sites
                ' This check comes last, so a "1" here bars common sites even for the BELZ or
                ' BOYAN packages.
                If Mid(TheUser, Len(TheUser) - 6, 1) = "1" Then USER_NO_COMMON_SITES = True
            End If

        Catch
            ' A failure part-way through leaves the flags set before it in place. Later positions
            ' keep their reset defaults.
            Dim mStr As String = "UTILS-ScanUserType - " & Err.Description
            ErrHnd(mStr)
        End Try

    End Sub

    Private Function CheckPrevInstance(ByVal Verbose As Boolean) As Boolean

        Try
            WriteToLog("UTILS-CheckPrevInstance", False)

            ' The message is shown only when Verbose is set. An exception is swallowed, and the
            ' function then returns its default False.
            If App_PrevInstance() Then
                If Verbose Then
                    Message(PREVIOUS_INSTANCE_RUNNING, MsgBoxStyle.OkOnly, WELLAVIO_MESSAGE_TITLE, "")
                End If
                CheckPrevInstance = True
            Else
                CheckPrevInstance = False
            End If
        Catch
        End Try

    End Function

    Public Function VersionInformation(ByVal file_name As String) As VersionInformationType
        Dim buffer() As Byte
        Dim resource As Integer
        Dim size As Integer
        Dim file_info_ptr As IntPtr
        Dim version_info_size As Integer
        Dim file_info As VS_FIXEDFILEINFO

        ' Every failure exit leaves FileVersion as "0" and all other fields as Nothing. Callers
        ' can therefore test FileVersion.
        VersionInformation = Nothing
        VersionInformation.FileVersion = CStr(0)

        ' A size of zero means the file has no version resource or could not be read.
        version_info_size = GetFileVersionInfoSize(file_name, resource)
        If version_info_size = 0 Then
            ErrHnd("Utils-VersionInformation No version information available")
            Exit Function
        End If

        ' Get the version information buffer.
        ReDim buffer(version_info_size)
        ' The array is passed through one of its elements, so the API writes straight into the
        ' buffer's memory.
        If 0 = GetFileVersionInfo(file_name, 0, _
            version_info_size, buffer(1)) Then
            ErrHnd("Utils-VersionInformation Error getting version information")
            Exit Function
        End If

        ' Get the fixed file information. The buffer stays pinned until it is copied out, as
        ' file_info_ptr points into it.
        Dim pin As System.Runtime.InteropServices.GCHandle = System.Runtime.InteropServices.GCHandle.Alloc(buffer, System.Runtime.InteropServices.GCHandleType.Pinned)
        ' Querying the root block "\" returns a pointer to the VS_FIXEDFILEINFO stored inside the
        ' pinned buffer.
        If 0 = VerQueryValue(buffer(1), "\", _
            file_info_ptr, size) Then
            pin.Free()
            ErrHnd("Utils-VersionInformation Error getting fixed file version information")
            Exit Function
        End If
        ' The structure is copied out before Free, because after unpinning the garbage collector
        ' may move the buffer and file_info_ptr would no longer point to valid data.
        MoveMemory(file_info, file_info_ptr, New IntPtr(Len(file_info)))
        pin.Free()

        ' Get the main version information
        VersionInformation.StructureVersion = VB6.Format(file_info.dwStrucVersion)
        VersionInformation.FileVersion = VB6.Format(file_info.dwFileVersionMS) & "." & _
            VB6.Format(file_info.dwFileVersionLS)
        VersionInformation.ProductVersion = VB6.Format(file_info.dwProductVersionMS) & "." & _
            VB6.Format(file_info.dwProductVersionLS)

        ' Get the file flags.
        ' Constants defined in winver.h.

        VersionInformation.FileFlags = ""
        ' Each matching flag adds a leading space and a word. The Mid on the line below drops the
        ' first space, so " Debug Patched" becomes "Debug Patched".
        If (file_info.dwFileFlags And VS_FF_DEBUG) <> 0 Then VersionInformation.FileFlags = VersionInformation.FileFlags & " Debug"
        If (file_info.dwFileFlags And VS_FF_PRERELEASE) <> 0 Then VersionInformation.FileFlags = VersionInformation.FileFlags & " PreRel"
        If (file_info.dwFileFlags And VS_FF_PATCHED) <> 0 Then VersionInformation.FileFlags = VersionInformation.FileFlags & " Patched"
        If (file_info.dwFileFlags And VS_FF_PRIVATEBUILD) <> 0 Then VersionInformation.FileFlags = VersionInformation.FileFlags & " Private"

        If (file_info.dwFileFlags And VS_FF_INFOINFERRED) <> 0 Then VersionInformation.FileFlags = VersionInformation.FileFlags & " Info"
        If (file_info.dwFileFlags And VS_FF_SPECIALBUILD) <> 0 Then VersionInformation.FileFlags = VersionInformation.FileFlags & " Special"
        If (file_info.dwFileFlags And &H0) <> 0 Then VersionInformation.FileFlags = VersionInformation.FileFlags & " Unknown"

        If Len(VersionInformation.FileFlags) > 0 Then VersionInformation.FileFlags = Microsoft.VisualBasic.Mid$(VersionInformation.FileFlags, 2)

        ' Get the operating system.
        ' Constants defined in winver.h.

        Select Case file_info.dwFileOS
            ' Only exact matches with these OS constants get a name. Combined or other values fall
            ' through to "Unknown".
            Case VOS_DOS_WINDOWS16
                VersionInformation.TargetOperatingSystem = "DOS-Win16"
            Case VOS_DOS_WINDOWS32
                VersionInformation.TargetOperatingSystem = "DOS-Win32"

            Case VOS_OS216_PM16
                VersionInformation.TargetOperatingSystem = "OS/2-16 PM-16"
            Case VOS_OS232_PM32
                VersionInformation.TargetOperatingSystem = "OS/2-16 PM-32"

            Case VOS_NT_WINDOWS32
                VersionInformation.TargetOperatingSystem = "NT-Win32"

            Case Else
                VersionInformation.TargetOperatingSystem = "Unknown"
        End Select

        ' Get the file type
        ' Constants defined in winver.h.

        Select Case file_info.dwFileType
            Case VFT_APP
                VersionInformation.FileType = "App"
            Case VFT_DLL
                VersionInformation.FileType = "DLL"
            Case VFT_DRV
                VersionInformation.FileType = "Driver"
                ' FileSubtype is set only for drivers whose subtype matches one of these
                ' constants. All other cases leave it as Nothing.
                Select Case file_info.dwFileSubtype
                    Case VFT2_DRV_PRINTER
                        VersionInformation.FileSubtype = "Printer drv"
                    Case VFT2_DRV_KEYBOARD
                        VersionInformation.FileSubtype = "Keyboard drv"
                    Case VFT2_DRV_LANGUAGE
                        VersionInformation.FileSubtype = "Language drv"
                    Case VFT2_DRV_DISPLAY
                        VersionInformation.FileSubtype = "Display drv"
                    Case VFT2_DRV_MOUSE
                        VersionInformation.FileSubtype = "Mouse drv"
                    Case VFT2_DRV_NETWORK
                        VersionInformation.FileSubtype = "Network drv"
                    Case VFT2_DRV_SYSTEM
                        VersionInformation.FileSubtype = "System drv"
                    Case VFT2_DRV_INSTALLABLE
                        VersionInformation.FileSubtype = "Installable"
                    Case VFT2_DRV_SOUND
                        VersionInformation.FileSubtype = "Sound drv"
                    Case VFT2_DRV_COMM
                        VersionInformation.FileSubtype = "Comm drv"
                    Case VFT2_UNKNOWN
                        VersionInformation.FileSubtype = "Unknown"
                End Select
            Case VFT_FONT
                VersionInformation.FileType = "Font"
            Case VFT_VXD
                VersionInformation.FileType = "VxD"
            Case VFT_STATIC_LIB
                VersionInformation.FileType = "Lib"
            Case Else
                VersionInformation.FileType = "Unknown"
        End Select

    End Function


End Module
