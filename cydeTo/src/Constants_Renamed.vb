' Collects the values the rest of cydeTo works from: registry roots and relative key paths,
' numeric and short text control codes, string-table message IDs, Windows API flags and version
' numbers, and four server-filtering profiles. Constants fix these values at compile time, while
' the Public fields (list flags, mode flags, the selected profile's parts, URL and title, paths
' and LastError) start at their defaults and change at run time. It also declares kernel32 and
' shell32 entry points together with the STARTUPINFO and PROCESS_INFORMATION structures they
' marshal. Launching a program takes a fixed order: fill STARTUPINFO with cb set, call
' CreateProcess, wait on or terminate hProcess if needed, then pass both hProcess and hThread to
' CloseHandle.
Option Explicit On
Imports Microsoft.VisualBasic

''' <summary>
''' Members are reachable without qualification inside cydeTo. Each Public field has one copy per
''' process, shared by every form and thread.
''' </summary>
Module Constants_Renamed

    ''' <summary>
    ''' These are the predefined Win32 registry root handle values; because &amp;H80000000 and up
    ''' exceed Integer's positive range, each member is a negative Integer with the same 32-bit
    ''' pattern, e.g. HKEY_CURRENT_USER is -2147483647. The relative paths further down name no
    ''' hive, so one of these roots has to go with them.
    ''' </summary>
    Public Enum Hkeys
        HKEY_CLASSES_ROOT = &H80000000
        HKEY_CURRENT_USER = &H80000001
        HKEY_LOCAL_MACHINE = &H80000002
        HKEY_USERS = &H80000003
    End Enum
    ''' <summary>
    ''' The values 3 to 10 in this block are distinct and contiguous, so no two of these codes can
    ''' be confused when compared by value.
    ''' </summary>
    Public Const REGEXP_CONTENT_FILTERING As Integer = 3
    Public Const ADMUNCHER_CONTENT_FILTERING As Integer = 4
    Public Const CYDETO_CONTENT_FILTERING As Integer = 5
    Public Const GOOGLE_BUZZ_CANCEL_CODE As Integer = 6
    Public Const INI_INTERCEPT_AND_CHECK As Integer = 7
    Public Const INI_NEVER_INTERCEPT As Integer = 8
    Public Const INI_INTERCEPT_AND_CHECK_PORTS As Integer = 9
    Public Const INI_INTERCEPT_AND_BLOCK As Integer = 10
    Public Const WD_NO_ACTION As Integer = 0
    Public Const WD_INSTALL As Integer = 1
    Public Const WD_UNINSTALL As Integer = 2
    ''' <summary>
    ''' WD_ACTION is defined through WD_INSTALL, so it evaluates to 1 and follows any change made to
    ''' WD_INSTALL.
    ''' </summary>
    Public Const WD_ACTION As Integer = WD_INSTALL
    ''' <summary>
    ''' WD_UNINSTALL_ (5) and LSP_UNINSTALL_ (1) differ from WD_UNINSTALL (2), and LSP_UNINSTALL_
    ''' equals WD_INSTALL numerically, so these two can only be told apart by where they are used.
    ''' </summary>
    Public Const WD_UNINSTALL_ As Integer = 5
    Public Const LSP_UNINSTALL_ As Integer = 1
    Public Const WELLAVIO_SEPARATOR As String = "#"
    Public Const DOT_SEPARATOR As String = "."
    ''' <summary>
    ''' Four is the number of dotted parts in an IPv4 address and also the count of the IP_Wellavio0
    ''' to IP_Wellavio3 fields declared below.
    ''' </summary>
    Public Const MAX_DIM_IP As Short = 4
    Public Const ALLOW_ALWAYS As Short = 255
    Public Const HEBREW_LANG As String = "HE"
    Public Const ENGLISH_LANG As String = "EN"
    Public Const FRENCH_LANG As String = "FR"
    ''' <summary>
    ''' Windows locale identifiers: 1033 English (United States), 1036 French (France), 2057 English
    ''' (United Kingdom), 1037 Hebrew (Israel); there are two English identifiers but only one
    ''' ENGLISH_LANG code above.
    ''' </summary>
    Public Const COUNTRY_ENGLISH_US As Short = 1033
    Public Const COUNTRY_FRENCH As Short = 1036
    Public Const COUNTRY_ENGLISH_UK As Short = 2057
    Public Const COUNTRY_HEBREW As Short = 1037
    Public Const STD_HEIGHT As Short = 4000
    Public Const WELLAVIO_HOST As String = "www.webfilter.example"
    Public Const LORRELIA_HOST As String = "http://www.partnerportal.example"
    Public Const FTP_SITE As String = "www.webfilter.example"
    ''' <summary>
    ''' FTP_PREFIX ends with a backslash, so a file name appended directly lands inside the Updates
    ''' folder.
    ''' </summary>
    Public Const FTP_PREFIX As String = "webfilter.example\Updates\"
    Public Const FTP_USERNAME As String = "<FTP_USERNAME>"
    Public Const FTP_PASSWORD As String = "<FTP_PASSWORD>"
    Public Const PURENET_CAPTION As String = "PureNet"
    Public Const SMTP_SITE As String = "mail.webfilter.example"
    ''' <summary>
    ''' These are the standard well-known ports for SMTP, FTP control, FTP data and HTTP; port 20 is
    ''' the one an FTP server uses for active-mode data transfers.
    ''' </summary>
    Public Const SMTP_PORT As Short = 25
    Public Const FTP_PORT_CONTROL As Short = 21
    Public Const FTP_PORT_DATA As Short = 20
    Public Const HTTP_PORT As Short = 80
    Public Const CYDETO_SERVER_ACKONWLEDGMENT As String = "eNTVOK"
    ''' <summary>
    ''' These four fields start at 0 until assigned; as Short they can hold any value 0 to 255 that
    ''' one dotted part of an address takes.
    ''' </summary>
    Public IP_Wellavio0 As Short
    Public IP_Wellavio1 As Short
    Public IP_Wellavio2 As Short
    Public IP_Wellavio3 As Short

    ''' <summary>
    ''' The page names carry no host and no leading slash, so the base address they are appended to
    ''' has to end with a slash.
    ''' </summary>
    Public Const INIT_ASPX As String = "Init.aspx"
    Public Const LOGIN_ASPX As String = "Login.aspx"
    Public Const LOGIN_PAGE_ASPX As String = "DoLogin.aspx"
    Public Const GET_ALLOWED_SITES_ASPX As String = "GetAllowedSites.aspx"
    Public Const GET_LAST_UPDATE_ASPX As String = "GetLastUpdate.aspx"
    Public Const MAIN_PORTAL_ASPX As String = "Main.aspx"
    Public Const MYSITES_VAADA_ASPX As String = "MySites_vaada.aspx"
    Public Const PUB_PAGE_ASPX As String = "pub.aspx"
    Public Const POST_REG_ASPX As String = "PostReg.aspx"
    Public Const UPDATE_TIME_ASPX As String = "UpdateTime.aspx"

    Public Const KGEN_ASPX As String = "kgen.aspx"

    'used for getting data from web page
    Public Const INITCOMM_STRING As String = "InitComm"
    ''' <summary>
    ''' Most tags are three letters, but SF, SL, UseISP and AutoStart break that pattern, so parsing
    ''' the page by fixed width would miss them.
    ''' </summary>
    Public Const USERID_STRING As String = "UID"
    Public Const TEMPKEY_STRING As String = "TPK"
    Public Const USERTYPE_STRING As String = "UTY"
    Public Const USERACCESS_STRING As String = "UAC"
    Public Const USES_SERVER_FILTERING As String = "SF"
    Public Const USES_ISP As String = "UseISP"
    ''' <summary>
    ''' RIMON_ISP (1) and NETVISION_ISP (4) fall within 1 to NUMBER_OF_ISPs, the same numbering as
    ''' the suffixes 1 to 4 of the SERVERFILTERING profile groups below.
    ''' </summary>
    Public Const RIMON_ISP As Integer = 1
    Public Const NETVISION_ISP As Integer = 4
    Public Const USES_SAFELINE_SIGNATURE As String = "SL"
    Public Const REG_AUTOSTART_MODE As String = "AutoStart"
    Public Const SITE_STRING As String = "SIT"
    Public Const SITE_URL As String = "URL"
    Public Const USER_MESSAGE As String = "UMS"
    Public Const BLOCK_PROTOCOL As String = "BLK"
    Public Const ACTIVE_LIST As String = "ACL"
    Public Const BLOCKED_HOURS As String = "BLH"
    Public Const USER_TYPE As String = "USR"
    Public Const PORT_DEF As String = "PRT"
    Public Const BLOCK_OFFENDING_PAGE As String = "BOP"
    Public Const CONTENT_FILETRING_LEVEL As String = "CFL"
    Public Const BLOCK_OFFENDING_BLOC As String = "BOB"
    Public Const USER_CAN_UPDATE As String = "UCU"
    Public Const WEB_VERSION As String = "VER"

    Public Const REJECTED_SERIAL As String = "Rejected_Serial"

    'end of WEB creds
    Public Const ACCESS_ADMIN As Short = 7777
    Public Const SUPER_ADMIN As Short = 7778
    Public Const USER_VAADA_TYPE As Short = 7

    ''' <summary>
    ''' None of these 21 strings is a prefix of another, so a StartsWith match selects at most one
    ''' code. Most begin with CTL, but the last five (ARPRT, ARIP, CRIP, CRPRT, AAAP) do not, and
    ''' lengths run from 4 to 6 characters, so they cannot be split off at a fixed width.
    ''' </summary>
    Public Const STR_IO_CONTROL_CODE_ADD_IPADDR As String = "CTLAD"
    Public Const STR_IO_CONTROL_CODE_REMOVE As String = "CTLRMV"
    Public Const STR_IO_CONTROL_CODE_REMOVE_ALL As String = "CTLRMA"
    Public Const STR_IO_CONTROL_CODE_DEBUG_MODE As String = "CTLDBG"
    Public Const STR_IO_CONTROL_CODE_ALLOW_ALL As String = "CTLAA"
    Public Const STR_IO_CONTROL_CODE_LIST_ALL As String = "CTLLA"
    Public Const STR_IO_CONTROL_SET_PROXY As String = "CTLSP"
    ''' <summary>
    ''' Its numeric neighbour is named IO_CONTROL_ADD_PROTOCOL_AND_PORT, so pairing text and numeric
    ''' codes purely by name does not work for every entry.
    ''' </summary>
    Public Const STR_IO_CONTROL_BLOCK_PROTOCOL_AND_PORT As String = "CTLBP"
    Public Const STR_IO_CONTROL_HEARTBIT As String = "CTLHB"
    Public Const STR_IO_CONTROL_ADD_URL As String = "CTLAU"
    Public Const STR_IO_CONTROL_FILTER_BY As String = "CTLFB"
    Public Const STR_IO_CONTROL_ENABLE_URL As String = "CTLEU"
    Public Const STR_IO_CONTROL_DISABLE_URL As String = "CTLDU"
    Public Const STR_IO_CONTROL_BLOCK_DRIVER As String = "CTLBD"
    Public Const STR_IO_CONTROL_UNBLOCK_DRIVER As String = "CTLUBD"
    Public Const STR_IO_CONTROL_SET_ACTIVE_LIST As String = "CTLAL"
    Public Const STR_IO_CONTROL_ADD_REG_PORT As String = "ARPRT"
    Public Const STR_IO_CONTROL_ADD_REG_IP As String = "ARIP"
    Public Const STR_IO_CONTROL_CLEAN_REG_IP As String = "CRIP"
    Public Const STR_IO_CONTROL_CLEAN_REG_PORT As String = "CRPRT"
    Public Const STR_IO_CONTROL_ALLOW_ALL_AND_REPORT As String = "AAAP"


    Public Const MAX_URL_LENGTH As Short = 120

    ''' <summary>
    ''' 623 is the Remote Access Service error number returned when a named phonebook entry does not
    ''' exist.
    ''' </summary>
    Public Const ERROR_CANNOT_FIND_PHONEBOOK_ENTRY As Short = 623

    ''' <summary>
    ''' Each flag is a single bit and they combine with Or, e.g. INTERNET_AUTODIAL_FORCE_ONLINE Or
    ''' INTERNET_AUTODIAL_FORCE_UNATTENDED gives 3.
    ''' </summary>
    Public Const INTERNET_AUTODIAL_FORCE_ONLINE As Short = &H1
    Public Const INTERNET_AUTODIAL_FORCE_UNATTENDED As Short = &H2
    Public Const INTERNET_AUTODIAL_FAILIFSECURITYCHECK As Short = &H4

    ''' <summary>
    ''' Numeric control codes run from 100 to 146 with no gaps and one value per name, so that range
    ''' bounds every code and the next free value is 147; the STR_ group above has 21 entries, fewer
    ''' than these 47.
    ''' </summary>
    Public Const IO_CONTROL_CODE_ADD_IPADDR As Short = 100
    Public Const IO_CONTROL_CODE_REMOVE As Short = 101
    Public Const IO_CONTROL_CODE_REMOVE_ALL As Short = 102
    Public Const IO_CONTROL_CODE_DEBUG_MODE As Short = 103
    Public Const IO_CONTROL_CODE_ALLOW_ALL As Short = 104
    Public Const IO_CONTROL_CODE_LIST_ALL As Short = 105
    Public Const IO_CONTROL_SET_PROXY As Short = 106
    Public Const IO_CONTROL_ADD_PROTOCOL_AND_PORT As Short = 107
    Public Const IO_CONTROL_HEARTBIT As Short = 108
    Public Const IO_CONTROL_ADD_URL As Short = 109
    Public Const IO_CONTROL_FILTER_BY As Short = 110
    Public Const IO_CONTROL_ENABLE_URL As Short = 111
    Public Const IO_CONTROL_DISABLE_URL As Short = 112
    Public Const IO_CONTROL_BLOCK_DRIVER As Short = 113
    Public Const IO_CONTROL_SET_ACTIVE_LIST As Short = 114
    Public Const IO_CONTROL_REPLACE_MODE As Short = 115
    Public Const IO_CONTROL_REMOVE_PROTOCOL_AND_PORT As Short = 116
    Public Const IO_CONTROL_ADD_REG_PORT As Short = 117
    Public Const IO_CONTROL_ADD_REG_IP As Short = 118
    Public Const IO_CONTROL_CLEAN_REG_IP As Short = 119
    Public Const IO_CONTROL_CLEAN_REG_PORT As Short = 120
    Public Const IO_CONTROL_CYDETO_SHUTDOWN As Short = 121
    Public Const IO_CONTROL_CODE_SEND_MSG As Short = 122
    Public Const IO_CONTROL_ALLOW_ALL_AND_REPORT As Short = 123
    Public Const IO_CONTROL_CYDETO_CHECKALIVE As Short = 124
    Public Const IO_CONTROL_ENUMERATE_ADAPTERS As Short = 125
    Public Const IO_CONTROL_SAFELINE_SIGNATURE As Short = 126
    Public Const IO_CONTROL_REPORT_VISITED_SITES As Short = 127
    Public Const IO_CONTROL_SET_USERID As Short = 128
    Public Const IO_CONTROL_DRIVER_INITIALIZED As Short = 129
    Public Const IO_CONTROL_UNBLOCK_DRIVER As Short = 130
    Public Const IO_CONTROL_REPORT_ONLY As Short = 131
    Public Const IO_CONTROL_BLOCK_OFFENDING_PAGE As Short = 132
    Public Const IO_CONTROL_BLOCK_OFFENDING_BLOC As Short = 133
    Public Const IO_CONTROL_INIT As Short = 134
    Public Const IO_CONTROL_DELETE_INFO_DLL As Short = 135
    Public Const IO_CONTROL_SHOW_QUEUE As Short = 136
    Public Const IO_CONTROL_LIST_URL_FROM_LSP As Short = 137
    Public Const IO_CONTROL_CONTENT_FILTERING_LEVEL As Short = 138
    Public Const IO_CONTROL_CONTENT_FILTERING As Short = 139
    Public Const IO_CONTROL_BLOCK_MMS As Short = 140
    Public Const IO_CONTROL_HREF_FILTERING As Short = 141
    Public Const IO_CONTROL_SET_GLOBAL_KEY As Short = 142
    Public Const IO_CONTROL_CHECK_GLOBAL_KEY As Short = 143
    Public Const IO_CONTROL_WRITE_BLOCKED_ADDRESSES As Short = 144
    Public Const IO_CONTROL_SMART_CONTENT_FILTERING As Short = 145
    Public Const IO_CONTROL_CYDETO_CHECKSTATUS As Short = 146

    Public Const CHECK_ALIVE As Integer = 770
    Public Const ON_STATUS As Integer = 1
    Public Const OFF_STATUS As Integer = 0

    ''' <summary>
    ''' FILTER_BY_IP_AND_URL (2) is its own value, not FILTER_BY_IP Or FILTER_BY_URL (which gives
    ''' 1), so these are compared with = rather than tested as bits.
    ''' </summary>
    Public Const FILTER_BY_IP As Short = 0
    Public Const FILTER_BY_URL As Short = 1
    Public Const FILTER_BY_IP_AND_URL As Short = 2


    'multilingual translator module
    Public Const MAIN_FORM_CAPTION As Short = 1        'ok  MAIN_FORM_CAPTION
    Public Const WELLAVIO_SITE_NOT_FOUND As Short = 2        'ok WELLAVIO_SITE_NOT_FOUND
    Public Const DIALUP_FORM_CAPTION As Short = 3        'ok DIALUP_FORM_CAPTION
    Public Const WAIT_FORM_CAPTION As Short = 4        'ok WAIT_FORM_CAPTION
    Public Const CMD_DIAL_CAPTION As Short = 5        'ok CMD_DIAL_CAPTION
    Public Const CANNOT_UPDATE_USR_IN_REGISTRY As Short = 6
    Public Const REGISTRATION_COMPLETE As Short = 7
    Public Const INVALID_USER As Short = 8
    Public Const CANNOT_VALIDATE_USER As Short = 9
    Public Const REINSTALL As Short = 10
    Public Const OBOSOLETE_INSTALLATION As Short = 11
    Public Const CANNOT_CONNECT As Short = 12
    Public Const WRONG_CODE As Short = 13
    Public Const INVALID_INSTALLATION As Short = 14
    Public Const DRIVER_REMOVED As Short = 15
    Public Const REMOVE_MSG As Short = 16
    Public Const OK_MSG As Short = 17
    Public Const INVALID_KEY As Short = 18
    Public Const TERMINATING As Short = 19
    Public Const WARNING_REMOVAL As Short = 20
    Public Const ACCESS_EXPLORER As Short = 21
    Public Const SERIAL_DISK_DIFFER As Short = 22
    Public Const DOWNLOADING_SITES As Short = 23
    Public Const END_OF_CHECKINGS As Short = 24
    Public Const CANCEL_CAPTION As Short = 25
    Public Const OK_CAPTION As Short = 26
    Public Const ADDRESS_CAPTION As Short = 27
    Public Const ADD_URL As Short = 28
    Public Const ADDED_SITE As Short = 29
    Public Const CANNOT_FIND_SITE As Short = 30
    Public Const MNU_TRAY_PRE_INSTALLATION As Short = 31
    Public Const MNU_TRAY_LOG_FILE As Short = 32
    Public Const MNU_TRAY_ABOUT As Short = 33
    Public Const MNU_TRAY_ADD_ADDRESS As Short = 34
    Public Const MNU_TRAY_DIAGNOSTICS As Short = 35
    Public Const MNU_TRAY_EXPLORER As Short = 36
    Public Const MNU_TRAY_OPEN_EXPLORER As Short = 37
    Public Const MNU_TRAY_REMOVE As Short = 38
    Public Const MNU_TRAY_VERSION As Short = 39
    Public Const MNU_TRAY_UTILS As Short = 40
    Public Const NO_ANSWER As Short = 41
    Public Const URL_TOO_LONG As Short = 42
    Public Const MNU_TRAY_UPDATE_SITES_LIST As Short = 43
    Public Const MNU_TRAY_SWITCH_USER As Short = 44
    Public Const MNU_TRAY_SETTINGS As Short = 45
    Public Const DIAL_PHONE_NUMBER As Short = 46
    Public Const DIAL_PREFIX As Short = 47
    Public Const ERROR_CONNECTING_CYDETO As Short = 48
    Public Const DIAL_SETTINGS As Short = 49
    Public Const DONT_USE_WELLAVIO_DIAL As Short = 50
    Public Const USE_WELLAVIO_ANALOG_MODEM_DIAL As Short = 51
    Public Const CYDETO_RASENTRY_NOT_FOUND As Short = 52
    Public Const PREVIOUS_INSTANCE_RUNNING As Short = 53
    Public Const MNU_TRAY_REPAIR As Short = 54
    Public Const WRONG_OS As Short = 55
    Public Const CANNOT_GET_LIST_OF_SITES As Short = 56
    Public Const INVALID_PORT As Short = 57
    Public Const INVALID_IP_ADDRESS As Short = 58
    Public Const NTSERVICE_STOPPED As Short = 59
    Public Const CONT_OFFLINE As Short = 60
    Public Const CANNOT_ROAM As Short = 61
    Public Const REPAIR_MSG As Short = 62
    Public Const CLOSE_WINDOW As Short = 63
    Public Const DRIVER_NOT_INSTALLED As Short = 64
    Public Const LINE_REPAIRED As Short = 65
    Public Const CHECKING_BLOCKING As Short = 66
    Public Const MNU_CHECK_BLOCKED_ADDRESSES As Short = 67
    Public Const MNU_CHECK_DFRIVER As Short = 68
    Public Const UNINSTALL_FAILED_CONTINUING As Short = 69
    Public Const CANNOT_INSTALL_DRIVER As Short = 70
    Public Const CANNOT_EXTRACT_FILES_FROM_WELLAVIO_DAT As Short = 71
    Public Const THE_COMPUTER_IS_NOT_CONNECTED As Short = 72
    Public Const ENUMERATE_FAILED As Short = 73
    Public Const DISCOVERING As Short = 74
    Public Const CONNECTED_TO_SL As Short = 75
    Public Const CONNECTED_TO_ETHERNET As Short = 76
    Public Const CONNECTED_TO_SF As Short = 77
    Public Const NO_DEFINED_USER As Short = 78
    Public Const WAIT_UNTIL_END_OF_PROCESS As Short = 79
    Public Const TXT_LORRELIA As Short = 80
    Public Const TXT_WELLAVIO As Short = 81
    Public Const TXT_EXIT As Short = 82
    Public Const CANNOT_ACCESS_SERVER As Short = 83
    Public Const INSUFFICIENT_ACCESS_RIGHTS_REG As Short = 84
    Public Const INSUFFICIENT_ACCESS_RIGHTS_FIL As Short = 85
    Public Const CANNOT_GET_URL As Short = 86
    Public Const THE_COMPUTER_IS_NOT_CONNECTED2 As Short = 87
    Public Const MNU_LOAD_FROM_OFFLINE As Short = 88
    Public Const MNU_REMOTE_ASSISTANCE As Short = 89
    Public Const TXT_DOCUBE As Short = 90
    Public Const TXT_DOSETTINGS As Short = 91
    Public Const MSG_MESSAGE As Short = 92
    Public Const MSG_EXIT_CYDETO As Short = 93
    Public Const MSG_UNINSTALL_KEY As Short = 94
    Public Const MSG_CYDETO_BLOCKED As Short = 95
    Public Const TERMINATING_UNINSTALLED As Short = 96
    Public Const MSG_BAD_CONNECTION As Short = 97
    Public Const MSG_CHECKING_CONNECTION As Short = 98
    Public Const MSG_INVALID_LP_INSTALLATION As Short = 99
    Public Const CLOSE_CAPTION As Short = 100
    Public Const MSG_LSP_IN_ERROR As Short = 101
    Public Const CANNOT_GET_LIST_OF_SITES_2 As Short = 102
    Public Const CANNOT_GET_LIST_OF_SITES_3 As Short = 103
    Public Const SITES_WERE_DOWNLOADED As Short = 104
    ''' <summary>
    ''' The last two IDs are Integer rather than Short; as constants within Short's range they still
    ''' convert implicitly wherever a Short is expected.
    ''' </summary>
    Public Const MSG_NO_CONFIRMATION_FROM_SERVER_TO_UNINSTALL As Integer = 105
    Public Const REALLY_UNINSTALL As Integer = 106


    Public Const DAD_DATE As String = "1913-05-07 07:07"   'this constant will be changed in DAD period to remove deadline problem.

    ''' <summary>
    ''' Paths in this block are relative to a root from Hkeys; most end with a backslash so a subkey
    ''' or value name can be appended directly, while CYDETO_SYSTEM_KEY does not and needs one
    ''' added.
    ''' </summary>
    Public Const VXD_REG_PATH As String = "System\CurrentControlSet\Services\VxD\"

    Public Const SYSTEM_PATH As String = "System\"

    Public Const CYDETO_SYSTEM_KEY As String = "System\CurrentControlSet\Control"

    Public Const INTERNET_REG_PATH As String = "Software\Microsoft\Windows\CurrentVersion\"

    Public Const IE_REG_PATH As String = "Software\Microsoft\Internet Explorer\Main\"

    Public Const cydeTo_REG_PATH As String = "Software\"

    Public Const cydeTo_SERVERIP As String = "ServerIP"

    Public Const cydeTo_APPPATH As String = "AppPath"

    Public Const cydeTo_SERVERNAME As String = "ServerName"

    ''' <summary>
    ''' Combined with the path above, cydeTo_REG_PATH &amp; cydeTo_KEY gives "Software\cydeTo",
    ''' under which the ServerIP, AppPath and ServerName value names can sit.
    ''' </summary>
    Public Const cydeTo_KEY As String = "cydeTo"

    Public Const REG_REMOTE_WHITE_LIST As String = "RWL"

    Public Const REG_REMOTE_BLACK_LIST As String = "RBL"

    Public Const REG_REMOTE_GRAY_LIST As String = "RGL"

    ''' <summary>
    ''' VXD_NAME &amp; ".sys" reproduces PASSTHRU_DRIVER_2K_XP and VXD_NAME &amp; ".vxd" reproduces
    ''' PASSTHRU_DRIVER_9X_ME; .sys is the NT-family kernel driver format and .vxd the Windows 9x/Me
    ''' one.
    ''' </summary>
    Public Const VXD_NAME As String = "Passthru"

    Public Const INTERNET_SETTINGS As String = "Internet Settings"

    Public Const PASSTHRU_DRIVER_2K_XP As String = "Passthru.sys"

    Public Const ALTERNATE_PASSTHRU_DRIVER_2K_XP As String = "Device32.sys"

    Public Const PASSTHRU_DRIVER_9X_ME As String = "Passthru.vxd"

    ''' <summary>
    ''' Registry key names ignore case, so the upper-case SOFTWARE here names the same key as
    ''' Software elsewhere; IE_Key &amp; IE_App gives the App Paths subkey for IEXPLORE.EXE, whose
    ''' default value holds the browser's full path.
    ''' </summary>
    Public Const IE_Key As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\App Paths\"

    Public Const IE_App As String = "IEXPLORE.EXE"

    ''' <summary>
    ''' This holds exactly the same text as INTERNET_REG_PATH, so both open the same key.
    ''' </summary>
    Public Const RCV_TIMEOUT As String = "Software\Microsoft\Windows\CurrentVersion\"

    ''' <summary>
    ''' Of the four list flags, only IS_LOCAL_WHITE_LIST starts True.
    ''' </summary>
    Public IS_BLACK_LIST As Boolean = False

    Public IS_REMOTE_WHITE_LIST As Boolean = False

    Public IS_REMOTE_GRAY_LIST As Boolean = False

    Public IS_LOCAL_WHITE_LIST As Boolean = True

    Public Const REG_KEY_LANGUAGE As String = "Language"

    ''' <summary>
    ''' INDEFINITE_USE shares 255 with ALLOW_ALWAYS, and NORMAL_USE (123) and NO_CFL (101) equal
    ''' IO_CONTROL codes, so these numbers are only meaningful in their own context.
    ''' </summary>
    Public Const INDEFINITE_USE As Short = 255

    Public Const NORMAL_USE As Short = 123

    Public Const NO_CFL As Short = 101

    Public Const DIRECT_ As Short = 1

    Public Const DIAL_ As Short = 2

    'GetLocaleInfo constants
    Public Const LOCALE_ILANGUAGE As Integer = &H1
    Public Const LOCALE_SLANGUAGE As Integer = &H2
    Public Const LOCALE_SENGLANGUAGE As Integer = &H1001 'new
    Public Const LOCALE_SABBREVLANGNAME As Integer = &H3 'new
    Public Const LOCALE_SCOUNTRY As Integer = &H6
    Public Const LOCALE_SENGCOUNTRY As Integer = &H1002 'new
    Public Const LOCALE_SABBREVCTRYNAME As Integer = &H7 'new
    ''' <summary>
    ''' LOCALE_SISO639LANGNAME returns lower-case two-letter codes such as "he", "en" or "fr",
    ''' whereas HEBREW_LANG, ENGLISH_LANG and FRENCH_LANG are upper case, so matching them needs a
    ''' case-insensitive comparison.
    ''' </summary>
    Public Const LOCALE_SISO639LANGNAME As Integer = &H59
    Public Const LOCALE_SISO3166CTRYNAME As Integer = &H5A 'new

    'ShowWindow Constants
    Public Const SW_SHOWMAXIMIZED As Short = 3
    Public Const SW_NORMAL As Short = 1
    Public Const SW_HIDE As Short = 0
    Public Const SW_MAXIMIZE As Short = 3
    Public Const SW_RESTORE As Short = 9

    Public Const HWND_TOP As Short = 0
    ''' <summary>
    ''' These are SetWindowPos pseudo-handles; stored as Short, -1 and -2 widen with sign extension
    ''' to the all-ones handle values the API expects.
    ''' </summary>
    Public Const HWND_TOPMOST As Short = -1
    Public Const HWND_NOTOPMOST As Short = -2

    ''' <summary>
    ''' SWP_NOMOVE Or SWP_NOSIZE gives 3, which keeps position and size and changes only the
    ''' z-order.
    ''' </summary>
    Public Const SWP_NOMOVE As Short = &H2
    Public Const SWP_NOSIZE As Short = &H1

    'VzOpSys constants
    Public Const Windows_95_MAJ As Short = 4
    Public Const Windows_98_MAJ As Short = 4
    Public Const Windows_Me_MAJ As Short = 4
    Public Const Windows_9x_Me_MAJ As Short = 4
    Public Const Windows_NT_3_51_MAJ As Short = 3
    Public Const Windows_NT_4_0_MAJ As Short = 4
    Public Const Windows_2000_MAJ As Short = 5
    Public Const Windows_XP_MAJ As Short = 5
    Public Const Windows_Win7 As Short = 6

    Public Const Windows_95_MIN As Short = 0
    Public Const Windows_98_MIN As Short = 10
    Public Const Windows_Me_MIN As Short = 90
    Public Const Windows_NT_3_51_MIN As Short = 51
    Public Const Windows_NT_4_0_MIN As Short = 0
    Public Const Windows_2000_MIN As Short = 0
    Public Const Windows_XP_MIN As Short = 1

    '== File OS (from VzOpSys Constants) =====================================

    Public Const VFT2_UNKNOWN As Integer = &H0
    Public Const VOS_DOS_WINDOWS16 As Integer = &H10001 ' Win 3.1 16 bits
    Public Const VOS_DOS_WINDOWS32 As Integer = &H10004 ' Win 95/98 32 bits
    Public Const VOS_NT As Integer = &H40000
    Public Const VOS_NT_WINDOWS32 As Integer = &H40004 ' NT or 2000 32 bits
    Public Const VOS_OS216 As Integer = &H20000
    Public Const VOS_OS216_PM16 As Integer = &H20002
    Public Const VOS_OS232 As Integer = &H30000
    Public Const VOS_OS232_PM32 As Integer = &H30003
    Public Const VOS_UNKNOWN As Integer = &H0

    ' File Type (from winver.h)
    Public Const VFT_APP As Integer = 1
    Public Const VFT_DLL As Integer = 2
    Public Const VFT_DRV As Integer = 3
    Public Const VFT_FONT As Integer = 4
    Public Const VFT_STATIC_LIB As Integer = 7
    Public Const VFT_UNKNOWN As Integer = &H0
    Public Const VFT_VXD As Integer = 5

    ' File Subtype (from winver.h)
    Public Const VFT2_DRV_COMM As Integer = 10
    Public Const VFT2_DRV_DISPLAY As Integer = 4
    Public Const VFT2_DRV_INPUTMETHOD As Integer = 11
    Public Const VFT2_DRV_INSTALLABLE As Integer = 8
    Public Const VFT2_DRV_KEYBOARD As Integer = 2
    Public Const VFT2_DRV_LANGUAGE As Integer = 3
    Public Const VFT2_DRV_MOUSE As Integer = 5
    Public Const VFT2_DRV_NETWORK As Integer = 6
    Public Const VFT2_DRV_PRINTER As Integer = 1
    Public Const VFT2_DRV_SOUND As Integer = 9
    Public Const VFT2_DRV_SYSTEM As Integer = 7
    Public Const VFT2_FONT_RASTER As Integer = 1
    Public Const VFT2_FONT_TRUETYPE As Integer = 3
    Public Const VFT2_FONT_VECTOR As Integer = 2

    ' File Flags (from winver.h)
    Public Const VS_FF_DEBUG As Integer = &H1
    Public Const VS_FF_INFOINFERRED As Integer = &H10
    Public Const VS_FF_PATCHED As Integer = &H4
    Public Const VS_FF_PRERELEASE As Integer = &H2
    Public Const VS_FF_PRIVATEBUILD As Integer = &H8
    Public Const VS_FF_SPECIALBUILD As Integer = &H20

    ' VOS_FFI_FILEFLAGSMASK (from winver.h)
    Public Const VS_FFI_FILEFLAGSMASK As Integer = &H3F
    ''' <summary>
    ''' &amp;HFEEF04BD exceeds Integer's positive range, so it is stored as a negative Integer with
    ''' the same 32-bit pattern as the dwSignature field; &amp;H10000 is structure version 1.0 (high
    ''' word 1, low word 0).
    ''' </summary>
    Public Const VS_FFI_SIGNATURE As Integer = &HFEEF04BD
    Public Const VS_FFI_STRUCVERSION As Integer = &H10000

    Public Const INTERVAL_BETWEEN_SITE_UPDATES As Short = 720
    ''' <summary>
    ''' Active-list IDs run 0 to 5 with no gaps: 0 the local white list, 1, 4 and 5 remote black
    ''' list variants, 2 and 3 the remote white and gray lists.
    ''' </summary>
    Public Const LOCAL_WHITE_LIST_ACTIVE As Integer = 0
    Public Const REMOTE_BLACK_LIST_ACTIVE As Integer = 1
    Public Const REMOTE_WHITE_LIST_ACTIVE As Integer = 2
    Public Const REMOTE_GRAY_LIST_ACTIVE As Integer = 3
    Public Const REMOTE_BLACK_LIST_MIDDLE_ACTIVE As Integer = 4
    Public Const REMOTE_BLACK_LIST_EASY_ACTIVE As Integer = 5

    Public NTVSRV_SERVICE_ACTIVE As Boolean

    ''' <summary>
    ''' The leading backslash lets this be appended to a directory path that has no trailing
    ''' separator, e.g. "C:\Temp" &amp; WELLAVIO_LOG gives "C:\Temp\Wellavio.log".
    ''' </summary>
    Public Const WELLAVIO_LOG As String = "\Wellavio.log"

    Public Const MS_PASSTHRU_COMPONENT As Short = 0

    ''' <summary>
    ''' These begin with a space so they can be appended straight to a command line, e.g. "x.exe"
    ''' &amp; DIG_SIGNATURE_ON gives "x.exe -on"; SPLIT_PATH also ends with a space so an argument
    ''' can follow it.
    ''' </summary>
    Public Const SPLIT_PATH As String = " /split "

    Public Const DIG_SIGNATURE_ON As String = " -on"

    Public Const DIG_SIGNATURE_OFF As String = " -off"

    Public WELLAVIO_TEMP_PATH As String
    Public Const NORMAL_PRIORITY_CLASS As Integer = &H20&
    Public Block_App As Boolean
    Public LastError As String
    ''' <summary>
    ''' Set in STARTUPINFO.dwFlags, this makes the new process honour wShowWindow, e.g. SW_HIDE;
    ''' without the flag wShowWindow is ignored.
    ''' </summary>
    Public Const STARTF_USESHOWWINDOW As Short = &H1
    ''' <summary>
    ''' Ends the process behind hProcess with uExitCode as its exit code and returns nonzero on
    ''' success; the handle stays open and still needs CloseHandle.
    ''' </summary>
    Public Declare Function TerminateProcess Lib "kernel32" (ByVal hProcess As Integer, ByVal uExitCode As Integer) As Integer
    ''' <summary>
    ''' CreateProcessA takes ANSI strings and returns nonzero on success, after which
    ''' PROCESS_INFORMATION holds a process handle and a thread handle that stay open until each is
    ''' passed to CloseHandle; NORMAL_PRIORITY_CLASS above is a dwCreationFlags value.
    ''' </summary>
    Public Declare Function CreateProcess Lib "kernel32" Alias "CreateProcessA" (ByVal lpApplicationName As String, ByVal lpCommandLine As String, ByRef lpProcessAttributes As RegAPI.SECURITY_ATTRIBUTES, ByRef lpThreadAttributes As RegAPI.SECURITY_ATTRIBUTES, ByVal bInheritHandles As Integer, ByVal dwCreationFlags As Integer, ByRef lpEnvironment As Object, ByVal lpCurrentDriectory As String, ByRef lpStartupInfo As STARTUPINFO, ByRef lpProcessInformation As PROCESS_INFORMATION) As Integer
    ''' <summary>
    ''' Returns 0 once the object is signalled, which for a process handle means it has exited, or
    ''' &amp;H102 when dwMilliseconds runs out; -1 as dwMilliseconds waits with no limit.
    ''' </summary>
    Declare Function WaitForSingleObject Lib "kernel32" (ByVal hHandle As Integer, ByVal dwMilliseconds As Integer) As Integer
    Declare Function CloseHandle Lib "kernel32" (ByVal hObject As Integer) As Integer

    Public Const INTVLP_EXE As String = "intvlp.exe"
    Public Const INTVLPx64_EXE As String = "intvlp_x64.exe"
    Public Const DWINS_EXE As String = "dwins.exe"
    Public Const WELLAVIO_ENCRYPT_KEY As String = "<ENCRYPTION_KEY>"

    ''' <summary>
    ''' lpBuffer must already hold nSize characters, e.g. Space(256) with nSize 256; on success
    ''' nSize comes back as the name length without its terminating null, so a four-letter name
    ''' returns 4 and Left(lpBuffer, nSize) gives the name.
    ''' </summary>
    Public Declare Function GetComputerName Lib "kernel32" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer
    ''' <summary>
    ''' Ends the whole process at once and never returns, so Finally blocks and form closing
    ''' handlers on the way out do not run.
    ''' </summary>
    Public Declare Sub ExitProcess Lib "kernel32" (ByVal uExitCode As Integer)
    Public System_Directory As String

    Public Const MAX_SITES_IN_REGISTRY As Short = 20
    Public UPDATING_LIST As Boolean
    Public UNINSTALLING As Boolean

    Public Const GOOGLE_URL As String = "http://www.google.com"
    Public Const GOOGLE_TITLE As String = "<title>Google</title>"
    Public Const GOOGLE_STRING As String = "GOOGLE"
    Public Const MESSENGER_STRING As String = "MESSENGER"
    Public Const MICROSOFT_STRING As String = "MICROSOFT"
    Public Declare Sub RtlMoveMemory Lib "kernel32" (ByRef hpvDest As Object, ByVal hpvSource As Long, ByVal cbCopy As Long)
    Public SERVER_FILTERING_MODE As Boolean
    Public SAFELINE_SIGNATURE_MODE As Boolean
    Public AUTOSTART_MODE As Boolean
    Public ISP_MODE As String
    ''' <summary>
    ''' Matches the four SERVERFILTERING profile groups numbered 1 to 4 below.
    ''' </summary>
    Public Const NUMBER_OF_ISPs As Integer = 4

    ''' <summary>
    ''' Each profile keeps its address twice, as four numbers and as dotted text, and joining the
    ''' four numbers with DOT_SEPARATOR reproduces the URL constant, so both forms must be changed
    ''' together.
    ''' </summary>
    Public Const SERVERFILTERING_IP11 As Integer = 203
    Public Const SERVERFILTERING_IP12 As Integer = 0
    Public Const SERVERFILTERING_IP13 As Integer = 113
    Public Const SERVERFILTERING_IP14 As Integer = 10
    Public Const SERVERFILTERING_URL1 As String = "203.0.113.10"
    Public Const SERVERFILTERING_TITLE1 As String = "#XFN#"

    ''' <summary>
    ''' Profile 2 repeats every value of profile 1, so choosing either gives the same address and
    ''' title.
    ''' </summary>
    Public Const SERVERFILTERING_IP21 As Integer = 203
    Public Const SERVERFILTERING_IP22 As Integer = 0
    Public Const SERVERFILTERING_IP23 As Integer = 113
    Public Const SERVERFILTERING_IP24 As Integer = 10
    Public Const SERVERFILTERING_URL2 As String = "203.0.113.10"
    Public Const SERVERFILTERING_TITLE2 As String = "#XFN#"

    ''' <summary>
    ''' Profile 3 shares its first three parts with profiles 1 and 2 and differs only in the last
    ''' part and the title.
    ''' </summary>
    Public Const SERVERFILTERING_IP31 As Integer = 203
    Public Const SERVERFILTERING_IP32 As Integer = 0
    Public Const SERVERFILTERING_IP33 As Integer = 113
    Public Const SERVERFILTERING_IP34 As Integer = 20
    Public Const SERVERFILTERING_URL3 As String = "203.0.113.20"
    Public Const SERVERFILTERING_TITLE3 As String = "KZV"

    Public Const SERVERFILTERING_IP41 As Integer = 192
    Public Const SERVERFILTERING_IP42 As Integer = 168
    Public Const SERVERFILTERING_IP43 As Integer = 10
    Public Const SERVERFILTERING_IP44 As Integer = 1
    Public Const SERVERFILTERING_URL4 As String = "192.168.10.1"
    Public Const SERVERFILTERING_TITLE4 As String = "NTV"

    ''' <summary>
    ''' These run-time fields have the shape of one profile group (four parts, URL, title) plus two
    ''' page strings that no profile constant supplies; they start at 0 or Nothing.
    ''' </summary>
    Public SERVERFILTERING_IP1 As Integer
    Public SERVERFILTERING_IP2 As Integer
    Public SERVERFILTERING_IP3 As Integer
    Public SERVERFILTERING_IP4 As Integer

    Public SERVERFILTERING_URL As String
    Public SERVERFILTERING_PAGEa As String
    Public SERVERFILTERING_PAGEb As String
    Public SERVERFILTERING_TITLE As String
    Public SELECTED_ISP As Integer
    Public Const NO_ERROR As Short = 0
    Public Const FATAL_ERROR As Short = 1
    Public Const NON_FATAL_ERROR As Short = 2
    ''' <summary>
    ''' FileSystemObject OpenTextFile modes: 1 reads, 2 writes over existing content, 8 appends;
    ''' TristateUseDefault (-2) opens the file in the system default format.
    ''' </summary>
    Public Const ForReading As Short = 1
    Public Const ForWriting As Short = 2
    Public Const ForAppending As Short = 8
    Public Const TristateUseDefault As Short = -2
    Public DISPLAY_BLOCKED_URLS As Boolean

    Public INSTALL_SETTING As Boolean
    Public INSTALL_SETTING_OPT1 As Boolean
    ''' <summary>
    ''' Here 0 means connected and 1 not connected, the reverse of ON_STATUS and OFF_STATUS, so a
    ''' nonzero value signals no connection.
    ''' </summary>
    Public Const CNST_NOT_CONNECTED As Integer = 1
    Public Const CNST_CONNECTED As Integer = 0
    Public REMOVE_MS_PASSTHRU As Boolean
    ''' <summary>
    ''' INSTALL_SETTING_PARAMETER is a prefix of INSTALL_SETTING_PARAMETER_OPT1, so a substring or
    ''' StartsWith test for the first also matches the second unless the longer one is checked
    ''' first.
    ''' </summary>
    Public Const INSTALL_SETTING_PARAMETER As String = "install_setting"
    Public Const KEYGEN_INSTALL_PARAMETER As String = "KG"
    Public Const INSTALL_SETTING_PARAMETER_OPT1 As String = "install_setting_opt1"
    Public Const REMOVE_MS_PASSTHRU_PARAMETER As String = "rem_passthru"
    Public Const UNINSTALL_PARAMETER As String = "-UNINSTALL"
    ''' <summary>
    ''' Several codes in this block share numbers (INSTALL_SERVICE and STOP_SERVICE_ are both 2,
    ''' INSTALL_WD and INSTALL_SERVICE_ both 4), so a value means something only with the argument
    ''' it is passed in.
    ''' </summary>
    Public Const STOP_SERVICE As Integer = 0
    Public Const STOP_SERVICE_ As Integer = 2
    Public Const START_SERVICE As Integer = 1
    Public Const START_SERVICE_ As Integer = 3
    Public Const SVC_NTSERVICE As Integer = 1
    Public Const INSTALL_SERVICE As Integer = 2
    Public Const INSTALL_SERVICE_ As Integer = 4
    Public Const SVC_NWMEDIA As Integer = 3
    Public Const INSTALL_WD As Integer = 4
    Public Const WD_NWMEDIA As Integer = 5
    Public Const UNINSTALL_WD As Integer = 6
    Public Const INSTALL_TIME As Integer = 1
    Public Const UNINSTALL_TIME As Integer = 2

'For GetLocaleInfo API - must correspond to any directive
    Public Const LOCALE_SDECIMAL As Long = &HE&
    Public Const LOCALE_SLONGDATE As Long = &H20&
    Public Const LOCALE_SSHORTDATE As Long = &H1F&
    Public Const LOCALE_SCURRENCY As Long = &H14&
    Public Const LOCALE_STHOUSAND As Long = &HF&
    Public Const LOCALE_SINTLSYMBOL As Long = &H15&
    Public Const LOCALE_STIMEFORMAT As Long = &H1003&
    Public Const LOCALE_SNEGATIVESIGN As Long = &H51&
    Public Const LOCALE_SPOSITIVESIGN As Long = &H50&
    ''' <summary>
    ''' LOCALE_SDAYNAME1 is Monday and LOCALE_SDAYNAME7 Sunday; day n is &amp;H29 + n, so day 3 is
    ''' &amp;H2C.
    ''' </summary>
    Public Const LOCALE_SDAYNAME1 As Long = &H2A&
    ''' <summary>
    ''' No As clause here; the &amp; suffix on each literal still makes these constants Long like
    ''' the typed ones above.
    ''' </summary>
    Public Const LOCALE_SDAYNAME2 = &H2B&
    Public Const LOCALE_SDAYNAME3 = &H2C&
    Public Const LOCALE_SDAYNAME4 = &H2D&
    Public Const LOCALE_SDAYNAME5 = &H2E&
    Public Const LOCALE_SDAYNAME6 = &H2F&
    Public Const LOCALE_SDAYNAME7 = &H30&
    ''' <summary>
    ''' Month n is &amp;H37 + n (month 1 &amp;H38, month 12 &amp;H43), listed out of numeric order;
    ''' abbreviated months are &amp;H43 + n, and LOCALE_SABBREVMONTHNAME13 (&amp;H100F) sits outside
    ''' that run for 13-month calendars.
    ''' </summary>
    Public Const LOCALE_SMONTHNAME1 = &H38&
    Public Const LOCALE_SMONTHNAME10 = &H41&
    Public Const LOCALE_SMONTHNAME11 = &H42&
    Public Const LOCALE_SMONTHNAME12 = &H43&
    Public Const LOCALE_SMONTHNAME2 = &H39&
    Public Const LOCALE_SMONTHNAME3 = &H3A&
    Public Const LOCALE_SMONTHNAME4 = &H3B&
    Public Const LOCALE_SMONTHNAME5 = &H3C&
    Public Const LOCALE_SMONTHNAME6 = &H3D&
    Public Const LOCALE_SMONTHNAME7 = &H3E&
    Public Const LOCALE_SMONTHNAME8 = &H3F&
    Public Const LOCALE_SMONTHNAME9 = &H40&
    ''' <summary>
    ''' Abbreviated day n is &amp;H30 + n, Monday first.
    ''' </summary>
    Public Const LOCALE_SABBREVDAYNAME1 = &H31&
    Public Const LOCALE_SABBREVDAYNAME3 = &H33&
    Public Const LOCALE_SABBREVDAYNAME2 = &H32&
    Public Const LOCALE_SABBREVDAYNAME4 = &H34&
    Public Const LOCALE_SABBREVDAYNAME5 = &H35&
    Public Const LOCALE_SABBREVDAYNAME6 = &H36&
    Public Const LOCALE_SABBREVDAYNAME7 = &H37&
    Public Const LOCALE_SABBREVMONTHNAME1 = &H44&
    Public Const LOCALE_SABBREVMONTHNAME10 = &H4D&
    Public Const LOCALE_SABBREVMONTHNAME11 = &H4E&
    Public Const LOCALE_SABBREVMONTHNAME12 = &H4F&
    Public Const LOCALE_SABBREVMONTHNAME13 = &H100F&
    Public Const LOCALE_SABBREVMONTHNAME2 = &H45&
    Public Const LOCALE_SABBREVMONTHNAME3 = &H46&
    Public Const LOCALE_SABBREVMONTHNAME4 = &H47&
    Public Const LOCALE_SABBREVMONTHNAME5 = &H48&
    Public Const LOCALE_SABBREVMONTHNAME6 = &H49&
    Public Const LOCALE_SABBREVMONTHNAME7 = &H4A&
    Public Const LOCALE_SABBREVMONTHNAME8 = &H4B&
    Public Const LOCALE_SABBREVMONTHNAME9 = &H4C&
    Public Const LOCALE_SNATIVECTRYNAME = &H8&
    Public Const LOCALE_SNATIVELANGNAME = &H4&
    ''' <summary>
    ''' This is a locale identifier passed as GetLocaleInfo's first argument, not an information
    ''' type like the rest of this group.
    ''' </summary>
    Public Const LOCALE_USER_DEFAULT = &H400&

    ''' <summary>
    ''' LOGOFF, SHUTDOWN, REBOOT and POWEROFF pick the action and FORCE or FORCEIFHUNG are Or-ed on,
    ''' e.g. EWX_REBOOT Or EWX_FORCE gives 6; shutdown, reboot and power-off need the shutdown
    ''' privilege enabled in the process token.
    ''' </summary>
    Public Const EWX_LOGOFF As Long = 0
    Public Const EWX_SHUTDOWN As Long = 1
    Public Const EWX_REBOOT As Long = 2
    Public Const EWX_FORCE As Long = 4
    Public Const EWX_POWEROFF As Long = 8
    Public Const EWX_FORCEIFHUNG As Long = &H10


    ''' <summary>
    ''' Enabling a privilege runs OpenProcessToken with TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY (40),
    ''' then LookupPrivilegeValue, then AdjustTokenPrivileges with SE_PRIVILEGE_ENABLED;
    ''' ANYSIZE_ARRAY (1) is the declared array length in TOKEN_PRIVILEGES, so one privilege fits.
    ''' </summary>
    Public Const TOKEN_QUERY As Integer = 8
    Public Const TOKEN_ADJUST_PRIVILEGES As Integer = 32
    Public Const SE_PRIVILEGE_ENABLED As Integer = 2
    Public Const ANYSIZE_ARRAY As Integer = 1
    Public Const SUCCESS As Integer = 0
    Public Const HIGH_VERSION As Integer = 2
    Public Const LOW_VERSION As Integer = 2
    Public Const WORD_VERSION As Short = &H24S
    Public Const STOP_AND_START As Integer = 1
    ''' <summary>
    ''' lpszPath must be preallocated to at least 260 characters; the call returns 0 on success and
    ''' writes a null-terminated path, so the folder is the text up to the first Chr(0), and hToken
    ''' 0 selects the current user.
    ''' </summary>
    Public Declare Function SHELL32_GetFolderPath Lib "shell32.dll" Alias "SHGetFolderPathA" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByVal hToken As Integer, ByVal dwFlags As Integer, ByVal lpszPath As String) As Integer

    ''' <summary>
    ''' CreateProcess fills all four fields; hProcess goes to WaitForSingleObject or
    ''' TerminateProcess, and both hProcess and hThread must be closed with CloseHandle.
    ''' </summary>
    Structure PROCESS_INFORMATION
        Dim hProcess As Integer
        Dim hThread As Integer
        Dim dwProcessId As Integer
        Dim dwThreadId As Integer
    End Structure

    ''' <summary>
    ''' cb must hold the structure's size before CreateProcess reads it; dwFlags decides which other
    ''' members apply, e.g. STARTF_USESHOWWINDOW enables wShowWindow.
    ''' </summary>
    Structure STARTUPINFO
        Dim cb As Integer
        Dim lpReserved As String
        Dim lpDesktop As String
        Dim lpTitle As String
        Dim dwX As Integer
        Dim dwY As Integer
        Dim dwXSize As Integer
        Dim dwYSize As Integer
        Dim dwXCountChars As Integer
        Dim dwYCountChars As Integer
        Dim dwFillAttribute As Integer
        Dim dwFlags As Integer
        Dim wShowWindow As Short
        Dim cbReserved2 As Short
        Dim lpReserved2 As Integer
        Dim hStdInput As Integer
        Dim hStdOutput As Integer
        Dim hStdError As Integer
    End Structure
End Module
