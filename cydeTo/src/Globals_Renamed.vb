' Holds the program's shared state and its Win32 bindings in one module, so every form and module
' reads and writes the same flags, credentials, server addresses and version numbers without
' passing them as arguments. The Declare statements bind entry points in kernel32, advapi32,
' user32, wininet, version.dll, shell32 and PSAPI, and the structures next to them are laid out to
' match the buffers those functions fill. Process listing is a fixed sequence: take a snapshot
' with CreateToolhelp32Snapshot, call ProcessFirst once, then call ProcessNext on the same
' PROCESSENTRY32 until it returns zero. Raising privileges is another sequence: OpenProcessToken
' on GetCurrentProcess, LookupPrivilegeValue into a LUID, then AdjustTokenPrivileges with a
' TOKEN_PRIVILEGES. Because every field is module-level, each value depends on which code ran
' earlier; most flags start False, and the few with initializers start at the value shown.
Option Strict Off
Option Explicit On
Module Globals_Renamed
    '/****************************************************************************************
    '* Module Globals

    '*****************************************************************************
    'Declares needed by Process List
    Public Structure PROCESSENTRY32
        ''' <summary>
        ''' Set dwSize to the marshalled size of this structure before calling ProcessFirst, because
        ''' the API uses it to check the layout it is given.
        ''' </summary>
        Dim dwSize As Integer
        Dim cntUsage As Integer
        ''' <summary>
        ''' th32ProcessID is the ID to pass to OpenProcess when a listed process has to be opened.
        ''' </summary>
        Dim th32ProcessID As Integer
        ''' <summary>
        ''' th32DefaultHeapID is an IntPtr so it follows pointer width, while the other counters
        ''' stay fixed 32-bit Integers.
        ''' </summary>
        Dim th32DefaultHeapID As IntPtr
        Dim th32ModuleID As Integer
        Dim cntThreads As Integer
        Dim th32ParentProcessID As Integer
        Dim pcPriClassBase As Integer
        Dim dwFlags As Integer
        ''' <summary>
        ''' szExeFile is an inline buffer of MAX_PATH (260) characters. Declare defaults to Ansi, so
        ''' it occupies 260 bytes, and the marshaller cuts the returned name at its terminating
        ''' null.
        ''' </summary>
        <VBFixedString(MAX_PATH), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> Dim szExeFile As String
    End Structure

    ''' <summary>
    ''' With lFlags set to TH32CS_SNAPPROCESS (2), the snapshot lists every process and lProcessID
    ''' is not used. The returned handle is what ProcessFirst and ProcessNext walk.
    ''' </summary>
    Declare Function CreateToolhelp32Snapshot Lib "kernel32" (ByVal lFlags As Integer, ByVal lProcessID As Integer) As IntPtr
    ''' <summary>
    ''' The entry is passed ByRef so the fields the API fills come back to the caller. A nonzero
    ''' return means an entry was written.
    ''' </summary>
    Declare Function ProcessFirst Lib "kernel32" Alias "Process32First" (ByVal hSnapShot As IntPtr, ByRef uProcess As Globals_Renamed.PROCESSENTRY32) As Integer
    ''' <summary>
    ''' Returns zero when the snapshot has no further entries, which is the condition that ends a
    ''' listing loop.
    ''' </summary>
    Declare Function ProcessNext Lib "kernel32" Alias "Process32Next" (ByVal hSnapShot As IntPtr, ByRef uProcess As Globals_Renamed.PROCESSENTRY32) As Integer
    ''' <summary>
    ''' Declared As Long but passed to an Integer parameter; with Option Strict Off the value 2
    ''' converts implicitly.
    ''' </summary>
    Public Const TH32CS_SNAPPROCESS As Long = &H2

    '*****************************************************************************
    ' Windows NT/2000 requires special processing to succeed in killing a task
    ' In particular it is necessary to acquire and set all of the privileges available to the
    ' current process
    '------------------------------------------------------------------------------------------
    Public Structure LUID
        ''' <summary>
        ''' The two halves together form the 64-bit identifier that LookupPrivilegeValue writes for
        ''' a privilege name.
        ''' </summary>
        Dim LowPart As Integer
        Dim HighPart As Integer
    End Structure

    Public Structure LUID_AND_ATTRIBUTES
        ''' <summary>
        ''' pLuid names the privilege and Attributes carries its enable flag for
        ''' AdjustTokenPrivileges.
        ''' </summary>
        Dim pLuid As Globals_Renamed.LUID
        Dim Attributes As Integer
    End Structure

    Public Structure TOKEN_PRIVILEGES
        ''' <summary>
        ''' PrivilegeCount tells the API how many entries of Privileges to read.
        ''' </summary>
        Dim PrivilegeCount As Integer
        ''' <summary>
        ''' Marshalled inline as ANYSIZE_ARRAY (1) elements, so this layout passes exactly one
        ''' privilege per call, and PrivilegeCount should be 1 to match.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=ANYSIZE_ARRAY)> Dim Privileges() As Globals_Renamed.LUID_AND_ATTRIBUTES
    End Structure

    ''' <summary>
    ''' Returns a pseudo-handle for the calling process that needs no closing. It is the
    ''' ProcessHandle given to OpenProcessToken.
    ''' </summary>
    Declare Function GetCurrentProcess Lib "kernel32" () As IntPtr

    ''' <summary>
    ''' DesiredAccess must include the rights AdjustTokenPrivileges needs. The token handle comes
    ''' back through the ByRef TokenHandle.
    ''' </summary>
    Declare Function OpenProcessToken Lib "advapi32" (ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Integer, ByRef TokenHandle As IntPtr) As Integer

    ''' <summary>
    ''' Passing Nothing as lpSystemName looks the privilege up on the local system. The LUID is
    ''' returned ByRef.
    ''' </summary>
    Declare Function LookupPrivilegeValue Lib "advapi32" Alias "LookupPrivilegeValueA" (ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As Globals_Renamed.LUID) As Integer

    ''' <summary>
    ''' A nonzero return does not by itself prove that every privilege was enabled. BufferLength
    ''' gives the size of the PreviousState buffer.
    ''' </summary>
    Declare Function AdjustTokenPrivileges Lib "advapi32" (ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Integer, ByRef NewState As Globals_Renamed.TOKEN_PRIVILEGES, ByVal BufferLength As Integer, ByRef PreviousState As Globals_Renamed.TOKEN_PRIVILEGES, ByRef ReturnLength As Integer) As Integer

    ''' <summary>
    ''' The caller must pre-size sLCData before the call. This overload and the one declared further
    ''' down differ in parameter types, and VB picks between them by argument types.
    ''' </summary>
    Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal lLocale As Long, ByVal lLocaleType As Long, ByVal sLCData As String, ByVal lBufferLength As Long) As Long
    ''' <summary>
    ''' Returns the language identifier of the system default locale.
    ''' </summary>
    Declare Function GetSystemDefaultLangID Lib "kernel32" () As Integer
    ''' <summary>
    ''' Writes the name of a language ID into the pre-sized szLang buffer, up to nSize characters.
    ''' </summary>
    Declare Function VerLanguageName Lib "kernel32" Alias "VerLanguageNameA" (ByVal wLang As Long, ByVal szLang As String, ByVal nSize As Long) As Long

    ''' <summary>
    ''' dwOptions selects the kind of session end. Shutdown and reboot require the shutdown
    ''' privilege to be enabled through the token declarations above.
    ''' </summary>
    Declare Function ExitWindowsEx Lib "user32" (ByVal dwOptions As Integer, ByVal dwReserved As Integer) As Integer


    '* Global variables


    Public g_DialDefault As Boolean

    Public RELOADING As Boolean 'this is normally false. It is turned on when the Filter is RELOADING

    Public WORKING_OFFLINE As Boolean

    Public GL_DEBUG_STATE As Boolean
    Public GL_DEBUG_LSP_STATE As Boolean
    Public GL_TRAY_STATE As Boolean
    Public GL_FORCEUPDATE As Boolean
    Public GL_FAST_CONNECTION As Boolean
    Public GL_DISCOVER_STATE As Boolean
    Public GL_NATIVTEST As Short

    Public Driver_OK As Boolean

    Public THE_COMPUTER_IS_NOT_CONNECTED_STATE As Boolean

    Public LanguageID As Short

    ''* Global arrays
    Public Msg(500) As String
    ''******************************************************************************
    Public gl_UserID As String
    Public UserId As Short 'this is the one that varies per license. The "gl_type" is always 2
    Public gl_TempKey As String
    Public gl_UserType As String
    Public gl_UserAccess As Integer
    Public gl_UsesServerFiltering As Integer
    Public gl_UsesSafelineSignature As Integer

    Public gl_ConnectedToEthernet As Boolean

    '***********************************************************************************************
    ' Info for retrieving an encrypted password
    '-----------------------------------------------------------------------------------------------

    Public gl_UserName As String
    Public gl_Password As String


    '***********************************************************************************************
    ' System maintenance public data
    '-----------------------------------------------------------------------------------------------
    Public Reg_Username As String
    Public Reg_Password As String

    Public TheUsername As String
    Public ThePassword As String
    Public TheLanguage As String
    Public TheCountry As String
    Public RememberPwd As Boolean
    Public ComputerName As String

    Public WELLAVIO_URL_INIT As String

    Public IP_Wellavio_Port As String

    Public WELLAVIO_MESSAGE_TITLE As String

    Public PASSTHRU_DRIVER As String
    Public ALTERNATE_PASSTHRU_DRIVER As String
    Public ResponseTimeout As Short

    Public NO_MINUTE_UPDATE As Boolean
    Public strCmd As String
    Public strArgs As String

    ' Registry User definitions

    Public Const USER_TYPE_NORMAL_WELLAVIO As String = "2"
    ''' <summary>
    ''' Each user type code is a one-character string, so tests against them are string comparisons.
    ''' The code after "9" is "A" rather than "10", which keeps every code a single character.
    ''' </summary>
    Public Const USER_TYPE_STANDARD_PORTAL As String = "5"
    Public Const USER_TYPE_PROFESSIONAL_PORTAL As String = "6"
    Public Const USER_TYPE_GUR As String = "7"
    Public Const USER_TYPE_VAADA As String = "8"
    Public Const USER_TYPE_TORVELOR As String = "9"
    Public Const USER_TYPE_EVDABEX As String = "A"


    ''' <summary>
    ''' These USER_ flags are independent Booleans, and nothing in this module keeps them mutually
    ''' exclusive.
    ''' </summary>
    Public USER_CAN_ADD_LOCAL_SITES As Boolean
    Public USER_DONT_UPDATE_TIME As Boolean
    Public USER_OPEN_ALL_SITES As Boolean
    Public USER_NORMAL As Boolean
    Public USER_NO_COMMON_SITES As Boolean
    Public USER_EMAIL_ONLY As Boolean
    Public USER_FLOATING_LICENSE As Boolean
    Public USER_NO_NEWS As Boolean
    Public USER_STANDARD_PORTAL As Boolean
    Public USER_PERSONAL_PORTAL As Boolean
    Public USER_PROFESSIONAL_PORTAL As Boolean
    Public USER_GUR As Boolean
    Public USER_BELZ As Boolean
    Public USER_BOYAN As Boolean
    Public USER_VAADA As Boolean
    Public USER_USA As Boolean
    Public USER_TORVELOR As Boolean
    Public USER_EVDABEX As Boolean

    Public IS_USER_INACTIVE As Boolean

    ' Operating System Info
    Structure OSVERSIONINFO
        ''' <summary>
        ''' Set dwOSVersionInfoSize to the marshalled size of the structure before calling
        ''' GetVersionEx.
        ''' </summary>
        Dim dwOSVersionInfoSize As Integer
        Dim dwMajorVersion As Integer
        Dim dwMinorVersion As Integer
        Dim dwBuildNumber As Integer
        Dim dwPlatformId As Integer
        ''' <summary>
        ''' An inline 128-character buffer that receives the service-pack text. It is 128 bytes
        ''' under the Ansi default of Declare.
        ''' </summary>
        <VBFixedString(128), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=128)> Public szCSDVersion() As Char
    End Structure
    ''' <summary>
    ''' OS receives the structure that GetVersionEx fills, and any code can read it afterwards.
    ''' </summary>
    Public OS As Globals_Renamed.OSVERSIONINFO

    Declare Function InternetAutodialHangup Lib "wininet.dll" (ByVal dwReserved As Integer) As Integer
    ''' <summary>
    ''' Returns True when the machine reports a connection, and writes flags describing that
    ''' connection into lpdwFlags.
    ''' </summary>
    Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef lpdwFlags As Integer, ByVal dwReserved As Integer) As Boolean
    ''' <summary>
    ''' Asks the system to dial its default connection. InternetAutodialHangup above disconnects
    ''' such a dial-up.
    ''' </summary>
    Declare Function InternetAutodial Lib "wininet.dll" (ByVal dwFlags As Integer, ByVal dwReserved As Integer) As Integer


    Declare Function ShowWindow Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    Declare Function ShowWindowAsync Lib "user32" (ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
    ''' <summary>
    ''' Passing Nothing for either argument drops that criterion from the match. A return of 0 means
    ''' no window matched.
    ''' </summary>
    Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As String) As Integer


    ''' <summary>
    ''' hWndInsertAfter sets the z-order position, and wFlags can tell the call to keep the current
    ''' position or size.
    ''' </summary>
    Declare Function SetWindowPos Lib "user32" (ByVal hwnd As Integer, ByVal hWndInsertAfter As Integer, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer

    ''' <summary>
    ''' These field names mirror the standard string names in a version resource, which are queried
    ''' by name through VerQueryValue.
    ''' </summary>
    Public Structure FILEINFO
        Dim CompanyName As String
        Dim FileDescription As String
        Dim FileVersion As String
        Dim InternalName As String
        Dim LegalCopyright As String
        Dim OriginalFileName As String
        Dim ProductName As String
        Dim ProductVersion As String
    End Structure

    ''' <summary>
    ''' Receives the fixed block that VerQueryValue points to for the root path "\", copied in
    ''' through MoveMemory.
    ''' </summary>
    Structure VS_FIXEDFILEINFO
        Dim dwSignature As Integer
        Dim dwStrucVersion As Integer
        ''' <summary>
        ''' Each MS/LS pair packs four 16-bit numbers. For example, dwFileVersionMS = &amp;H00030002
        ''' gives major 3 (high word) and minor 2 (low word), and dwFileVersionLS holds build and
        ''' revision the same way.
        ''' </summary>
        Dim dwFileVersionMS As Integer
        Dim dwFileVersionLS As Integer
        Dim dwProductVersionMS As Integer
        Dim dwProductVersionLS As Integer
        Dim dwFileFlagsMask As Integer
        Dim dwFileFlags As Integer
        Dim dwFileOS As Integer
        Dim dwFileType As Integer
        Dim dwFileSubtype As Integer
        Dim dwFileDateMS As Integer
        Dim dwFileDateLS As Integer
    End Structure

    ''' <summary>
    ''' Holds the text forms of the numeric fields of VS_FIXEDFILEINFO.
    ''' </summary>
    Structure VersionInformationType
        Dim FileFlags As String
        Dim StructureVersion As String
        Dim FileVersion As String
        Dim ProductVersion As String
        Dim TargetOperatingSystem As String
        Dim FileType As String
        Dim FileSubtype As String
    End Structure


    ''' <summary>
    ''' No member is zero, so an unassigned variable of this type equals neither eOK nor eNoVersion.
    ''' </summary>
    Enum VersionReturnValue
        eOK = 1
        eNoVersion = 2
    End Enum

    ''' <summary>
    ''' Copies Length bytes. RtlMoveMemory handles overlapping source and destination.
    ''' </summary>
    Declare Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef Destination As String, ByRef Source As String, ByVal Length As Integer)

    ''' <summary>
    ''' Call GetFileVersionInfoSize first and allocate a Byte array of that size. Passing the
    ''' array's first element ByRef here lets the API write the whole version block into that array.
    ''' </summary>
    Declare Function GetFileVersionInfo Lib "version.dll" Alias "GetFileVersionInfoA" (ByVal lptstrFilename As String, ByVal dwHandle As Integer, ByVal dwLen As Integer, ByRef lpData As Byte) As Integer
    ''' <summary>
    ''' Returns the number of bytes needed for the version block, or 0 when the file has no version
    ''' resource.
    ''' </summary>
    Declare Function GetFileVersionInfoSize Lib "version.dll" Alias "GetFileVersionInfoSizeA" (ByVal lptstrFilename As String, ByRef lpdwHandle As Integer) As Integer
    ''' <summary>
    ''' lplpBuffer comes back as a pointer into pBlock, not a copy. The byte array must stay alive
    ''' until the data is copied out, for example with MoveMemory.
    ''' </summary>
    Declare Function VerQueryValue Lib "version.dll" Alias "VerQueryValueA" (ByRef pBlock As Byte, ByVal lpSubBlock As String, ByRef lplpBuffer As IntPtr, ByRef puLen As Integer) As Integer


    ''' <summary>
    ''' Fills the OS structure passed ByRef. The size field must be set first.
    ''' </summary>
    Declare Function GetVersionEx Lib "kernel32" Alias "GetVersionExA" (ByRef lpVersionInformation As Globals_Renamed.OSVERSIONINFO) As Integer
    Declare Function SetCurrentDirectory Lib "kernel32" Alias "SetCurrentDirectoryA" (ByVal lpPathName As String) As Integer
    ''' <summary>
    ''' Blocks the calling thread for the full duration. On the UI thread, the interface stops
    ''' responding for that long.
    ''' </summary>
    Declare Sub Sleep Lib "kernel32" (ByVal dwMilliseconds As Integer)

    ''' <summary>
    ''' A return value greater than 31 means the command started.
    ''' </summary>
    Declare Function WinExec Lib "kernel32" (ByVal lpCmdLine As String, ByVal nCmdShow As Integer) As Integer

    ''' <summary>
    ''' Sizes the szExeFile buffer of PROCESSENTRY32.
    ''' </summary>
    Public Const MAX_PATH As Integer = 260
    ''' <summary>
    ''' Sizes the inline Privileges array of TOKEN_PRIVILEGES.
    ''' </summary>
    Public Const ANYSIZE_ARRAY As Integer = 1
    ''' <summary>
    ''' lpBuffer must already hold nSize characters. The return is the length copied, or the length
    ''' required when it exceeds nSize.
    ''' </summary>
    Public Declare Function GetSystemDirectory Lib "kernel32" Alias "GetSystemDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer
    Public Declare Function GetWindowsDirectory Lib "kernel32" Alias "GetWindowsDirectoryA" (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

    ''' <summary>
    ''' Passing 0 queries the current thread. The low word of the result is a language identifier.
    ''' </summary>
    Declare Function GetKeyboardLayout Lib "user32" (ByVal dwLayout As Integer) As Integer
    Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" (ByVal Locale As Integer, ByVal LCType As Integer, ByVal lpLCData As String, ByVal cchData As Integer) As Integer

    ''' <summary>
    ''' Returns 0 when the handle is signalled and 258 when the timeout elapses first.
    ''' </summary>
    Public Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer

    ''' <summary>
    ''' nSize goes in as the buffer length and comes back as the number of characters written,
    ''' without the terminator.
    ''' </summary>
    Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer

    ''' <summary>
    ''' A return greater than 32 means the operation started.
    ''' </summary>
    Declare Function ShellExecute Lib "shell32.dll" Alias "ShellExecuteA" (ByVal hwnd As Long, ByVal lpOperation As String, ByVal lpFile As String, ByVal lpParameters As String, ByVal lpDirectory As String, ByVal nShowCmd As Long) As Long

    'the STANDARD Beep API refires the beep if called twice in a short time whereas THIS beep really beeps late:
    Declare Function Beep_Renamed Lib "kernel32" Alias "Beep" (ByVal dwFreq As Integer, ByVal dwDuration As Integer) As Integer

    ''' <summary>
    ''' Copies Length bytes from the address in Source into dest. It pairs with the pointer
    ''' VerQueryValue returns.
    ''' </summary>
    Public Declare Sub MoveMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef dest As Globals_Renamed.VS_FIXEDFILEINFO, ByVal Source As IntPtr, ByVal Length As IntPtr)
    ''' <summary>
    ''' Copies the string at the given address into lpString, which must already be long enough to
    ''' hold it.
    ''' </summary>
    Public Declare Function lstrcpy Lib "kernel32" Alias "lstrcpyA" (ByVal lpString As String, ByVal lpString2 As Long) As Long

    ''' <summary>
    ''' Queues the message and returns without waiting for the target window to handle it.
    ''' </summary>
    Public Declare Function PostMessage Lib "user32" Alias "PostMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
    ''' <summary>
    ''' The same string returns the same message number in every process of the session, which lets
    ''' separate programs agree on a message.
    ''' </summary>
    Public Declare Function RegisterWindowMessage Lib "user32" Alias "RegisterWindowMessageA" (ByVal lpString As String) As Integer

    Public Declare Function GetUserDefaultLangID Lib "kernel32" () As Short

    ''' <summary>
    ''' A nonzero return means the locale identifier is valid for the given flags.
    ''' </summary>
    Public Declare Function IsValidLocale Lib "kernel32" (ByVal Locale As Integer, ByVal dwFlags As Integer) As Integer


    'FREE EMPTY MEMORY FROM WORKING SETS!
    '-------------------------------------
    Public Declare Function EmptyWorkingSet Lib "PSAPI.DLL" (ByVal hProcess As Long) As Long
    Public Declare Function EnumDeviceDrivers Lib "PSAPI.DLL" (ByVal lpImageBase() As Long, ByVal cb As Long, ByVal lpcbNeeded As Long) As Long
    ''' <summary>
    ''' Fills a buffer with process IDs and reports the bytes written through cbNeeded. For example,
    ''' 400 bytes means 100 four-byte IDs.
    ''' </summary>
    Public Declare Function EnumProcesses Lib "PSAPI.DLL" (ByVal lpidProcess As Long, ByVal cb As Long, ByVal cbNeeded As Long) As Long
    Public Declare Function EnumProcessModules Lib "PSAPI.DLL" (ByVal hProcess As Long, ByVal lphModule As Long, ByVal cb As Long, ByVal lpcbNeeded As Long) As Long
    Public Declare Function GetDeviceDriverBaseName Lib "PSAPI.DLL" Alias "GetDeviceDriverBaseNameA" (ByVal ImageBase As Long, ByVal lpBaseName As String, ByVal nSize As Long) As Long
    Public Declare Function GetDeviceDriverFileName Lib "PSAPI.DLL" Alias "GetDeviceDriverFileNameA" (ByVal ImageBase As Long, ByVal lpFileName As String, ByVal nSize As Long) As Long
    Public Declare Function GetMappedFileName Lib "PSAPI.DLL" Alias "GetMappedFileNameA" (ByVal hProcess As Long, ByVal lpv As Long, ByVal lpFileName As String, ByVal nSize As Long) As Long
    Public Declare Function GetModuleBaseName Lib "PSAPI.DLL" Alias "GetModuleBaseNameA" (ByVal hProcess As Long, ByVal hModule As Long, ByVal lpFileName As String, ByVal nSize As Long) As Long
    Public Declare Function GetModuleFileNameEx Lib "PSAPI.DLL" Alias "GetModuleFileNameExA" (ByVal hProcess As Long, ByVal hModule As Long, ByVal lpFileName As String, ByVal nSize As Long) As Long

    ''' <summary>
    ''' Describes a loaded module: its base address, its image size and its entry point.
    ''' </summary>
    Public Structure MODULEINFO
        Dim lpBaseOfDLL As Long
        Dim SizeOfImage As Long
        Dim EntryPoint As Long
    End Structure
    Public Declare Function GetModuleInformation Lib "PSAPI.DLL" (ByVal hProcess As Long, ByVal hModule As Long, ByVal lpmodinfo As Globals_Renamed.MODULEINFO, ByVal cb As Long) As Long

    ''' <summary>
    ''' Set cb to the structure size before GetProcessMemoryInfo fills the counters.
    ''' </summary>
    Public Structure PROCESS_MEMORY_COUNTERS
        Dim cb As Long
        Dim PageFaultCount As Long
        Dim PeakWorkingSetSize As Long
        Dim workingSetSize As Long
        Dim QuotaPeakPagedPoolUsage As Long
        Dim QuotaPagedPoolUsage As Long
        Dim QuotaPeakNonPagedPoolUsage As Long
        Dim QuotaNonPagedPoolUsage As Long
        Dim PagefileUsage As Long
        Dim PeakPagefileUsage As Long
    End Structure
    Public Declare Function GetProcessMemoryInfo Lib "PSAPI.DLL" (ByVal hProcess As Long, ByVal ppsmemCounters As Globals_Renamed.PROCESS_MEMORY_COUNTERS, ByVal cb As Long) As Long

    Public Structure PSAPI_WS_WATCH_INFORMATION
        Dim FaultingPc As Long
        Dim FaultingVa As Long
    End Structure
    Public Declare Function GetWsChanges Lib "PSAPI.DLL" (ByVal hProcess As Long, ByVal lpWatchInfo As Globals_Renamed.PSAPI_WS_WATCH_INFORMATION, ByVal cb As Long) As Long
    ''' <summary>
    ''' Must succeed for a process before GetWsChanges can report that process's page faults.
    ''' </summary>
    Public Declare Function InitializeProcessForWsWatch Lib "PSAPI.DLL" (ByVal hProcess As Long) As Long
    Public Declare Function QueryWorkingSet Lib "PSAPI.DLL" (ByVal hProcess As Long, ByVal pv As Long, ByVal cb As Long) As Long
    ''' <summary>
    ''' Combine the PROCESS_ constants below with Or to form dwDesiredAccess. A zero handle means
    ''' the open failed.
    ''' </summary>
    Public Declare Function OpenProcess Lib "kernel32" (ByVal dwDesiredAccess As Integer, ByVal bInheritHandle As Integer, ByVal dwProcessId As Integer) As IntPtr

    ''' <summary>
    ''' Each access right is a separate bit. For example, PROCESS_TERMINATE Or
    ''' PROCESS_QUERY_INFORMATION = 1 + 1024 = 1025.
    ''' </summary>
    Public Const PROCESS_TERMINATE As Integer = 1
    Public Const PROCESS_CREATE_THREAD As Integer = 2
    Public Const PROCESS_VM_OPERATION As Integer = 8
    Public Const PROCESS_VM_READ As Integer = 16
    Public Const PROCESS_VM_WRITE As Integer = 32
    Public Const PROCESS_DUP_HANDLE As Integer = 64
    Public Const PROCESS_CREATE_PROCESS As Integer = 128
    Public Const PROCESS_SET_QUOTA As Integer = 256
    Public Const PROCESS_SET_INFORMATION As Integer = 512
    Public Const PROCESS_QUERY_INFORMATION As Integer = 1024

    ' netservice constants

    Public Const NWMEDIA_SERVICE As String = "nwmedia"

    ' version stuff

    Public MinVersion As Short
    Public MajVersion As Short
    Public Revision As Short

    Public TimerComponentsAlive_Counter As Integer

    Public gl_iStage As Integer


    ''' <summary>
    ''' Created when the module is first used. An exception during creation surfaces as a
    ''' type-initialization error on whichever global is read first.
    ''' </summary>
    Public oVxD As New VXDCONNECTORLPLib.Connector
    Public NooVxDDr As Boolean = False
    Public deb_stage As Integer = 0
    ''' <summary>
    ''' One shared RegTools instance that every caller uses.
    ''' </summary>
    Public mRegTool As RegTools = New RegTools()
    ''' <summary>
    ''' The literal of four quote marks is a single double-quote character, used when building
    ''' quoted text.
    ''' </summary>
    Public QUOTE_ As String = """"

    'begin--------------------------------------------------------------------------
    Public GL_BYPASS_LOGIN As Boolean = True
    ''' <summary>
    ''' Starts True, like GL_BYPASS_LOGIN and GL_HREF_FILTERING, unless other code changes it.
    ''' </summary>
    Public GL_CONTENT_FILTERING As Boolean = True
    Public GL_HREF_FILTERING As Boolean = True
    'end-----------------------------------------------------------------------------
    Public TERMINATING_APP As Boolean = False
    Public gl_ALLOW_ALL As Boolean = False

    Public gl_CorrectKeyEntered As Boolean = False
    ''' <summary>
    ''' Starts as an empty string and only holds a value once code assigns one.
    ''' </summary>
    Public gl_CorrectKeyCode As String = String.Empty

    Public OPEN_ALL_SITES_POSITION As Integer = 4

    Public CYDETO_V3 As Integer = 3

    Public gl_LSP_key As Integer


    'to support blockedHours parameter
    Public SF_User_Authenticated As Boolean
    Public gl_BlockedHours As String
    Public gl_blockedHours_Now As Date
    Public gl_blockedHours_DayOfWeek As Integer
    Public gl_blockedHours_HourOfDay As Integer


    'global variables used to determine if we are
    'limited edition or PureNet or if we are WellavioPC

    Public bLimitedEdition As Boolean
    ''' <summary>
    ''' bLimitedEdition, bPureNetEdition and bWellavioEdition are separate Booleans. Nothing here
    ''' ensures that exactly one of them is set.
    ''' </summary>
    Public bPureNetEdition As Boolean
    Public bWellavioEdition As Boolean

    Public WellavioProxy As String

    'the Inet control every page is read through (frmMain.Inet once the program has started)
    Public TheInet As AxInetCtlsObjects.AxInet

    Public IMFPath As String
    ''' <summary>
    ''' A constant, so it cannot change at run time, unlike the server fields around it.
    ''' </summary>
    Public Const Application_Name As String = "cydeTo"

    'the server's address ("http://" & ServerIP & "/") and its two fall-backs
    Public WELLAVIO_IP_INIT As String
    Public Const SECONDARY_WELLAVIO_IP_INIT As String = "http://203.0.113.11/"
    Public Const TERTIARY_WELLAVIO_IP_INIT As String = "http://203.0.113.12/"
    ''' <summary>
    ''' Holds only the host part, without scheme or slash, unlike the two fall-backs above.
    ''' </summary>
    Public Const DEFAULT_SERVER_IP As String = "203.0.113.10"

    ''' <summary>
    ''' Success is 0, so an unassigned variable of this type already reads as Success.
    ''' </summary>
    Public Enum enum_init_result
        Success = 0
        no_session = 1
        error_exit_with_message = 2
    End Enum

    ' Special folder (CSIDL) constants
    Public Const CSIDL_ADMINTOOLS As Long = 48
    Public Const CSIDL_ALTSTARTUP As Long = 29
    Public Const CSIDL_APPDATA As Long = 26
    Public Const CSIDL_BITBUCKET As Long = 10
    Public Const CSIDL_COMMON_ADMINTOOLS As Long = 47
    Public Const CSIDL_COMMON_ALTSTARTUP As Long = 30
    Public Const CSIDL_COMMON_APPDATA As Long = 35
    Public Const CSIDL_COMMON_DESKTOPDIRECTORY As Long = 25
    Public Const CSIDL_COMMON_DOCUMENTS As Long = 46
    Public Const CSIDL_COMMON_FAVORITES As Long = 31
    Public Const CSIDL_COMMON_PROGRAMS As Long = 23
    Public Const CSIDL_COMMON_STARTMENU As Long = 22
    Public Const CSIDL_COMMON_STARTUP As Long = 24
    Public Const CSIDL_COMMON_TEMPLATES As Long = 45
    Public Const CSIDL_CONNECTIONS As Long = 49
    Public Const CSIDL_CONTROLS As Long = 3
    Public Const CSIDL_COOKIES As Long = 33
    Public Const CSIDL_DESKTOP As Long = 0
    Public Const CSIDL_DESKTOPDIRECTORY As Long = 16
    Public Const CSIDL_DRIVES As Long = 17
    Public Const CSIDL_FAVORITES As Long = 6
    ''' <summary>
    ''' Flag values are Or-ed into a folder number, and CSIDL_FLAG_MASK (65280 = &amp;HFF00) covers
    ''' the flag bits. For example, CSIDL_APPDATA Or CSIDL_FLAG_CREATE = 26 + 32768 = 32794, and
    ''' 32794 And Not 65280 returns 26.
    ''' </summary>
    Public Const CSIDL_FLAG_CREATE As Long = 32768
    Public Const CSIDL_FLAG_DONT_VERIFY As Long = 16384
    Public Const CSIDL_FLAG_MASK As Long = 65280
    Public Const CSIDL_FLAG_PFTI_TRACKTARGET As Long = 16384
    Public Const CSIDL_FONTS As Long = 20
    Public Const CSIDL_HISTORY As Long = 34
    Public Const CSIDL_INTERNET As Long = 1
    Public Const CSIDL_INTERNET_CACHE As Long = 32
    Public Const CSIDL_LOCAL_APPDATA As Long = 28
    Public Const CSIDL_MYPICTURES As Long = 39
    Public Const CSIDL_NETHOOD As Long = 19
    Public Const CSIDL_NETWORK As Long = 18
    Public Const CSIDL_PERSONAL As Long = 5
    Public Const CSIDL_PRINTERS As Long = 4
    Public Const CSIDL_PRINTHOOD As Long = 27
    Public Const CSIDL_PROFILE As Long = 40
    Public Const CSIDL_PROGRAM_FILES As Long = 38
    Public Const CSIDL_PROGRAM_FILES_COMMON As Long = 43
    Public Const CSIDL_PROGRAM_FILES_COMMONX86 As Long = 44
    Public Const CSIDL_PROGRAM_FILESX86 As Long = 42
    Public Const CSIDL_PROGRAMS As Long = 2
    Public Const CSIDL_RECENT As Long = 8
    Public Const CSIDL_SENDTO As Long = 9
    Public Const CSIDL_STARTMENU As Long = 11
    Public Const CSIDL_STARTUP As Long = 7
    Public Const CSIDL_SYSTEM As Long = 37
    Public Const CSIDL_SYSTEMX86 As Long = 41
    Public Const CSIDL_TEMPLATES As Long = 21
    Public Const CSIDL_WINDOWS As Long = 36

    'Global variables for the un-installation process
    Public Const UNINSTALL_WRONG_CODE As Integer = 0
    ''' <summary>
    ''' The three UNINSTALL_ codes are 0, 1 and 2, with 0 for a wrong code.
    ''' </summary>
    Public Const UNINSTALL_CODE_OK As Integer = 1
    Public Const UNINSTALL_NO_ANSWER_FROM_SERVER As Integer = 2
    Public gl_Registry_Type As Integer
    Public gl_UninstallCode As String

    ''' <summary>
    ''' gl_WebMajVersion, gl_WebMinVersion and gl_WebRevision form a major, minor and revision
    ''' triple that parallels gl_MajVersion, gl_MinVersion and gl_Revision below.
    ''' </summary>
    Public gl_WebMajVersion As Short
    Public gl_WebMinVersion As Short
    Public gl_WebRevision As Short

    Public gl_MajVersion As Short
    Public gl_MinVersion As Short
    Public gl_Revision As Short

    Public gl_UserCanUpdate As Short

End Module
