' Builds the localized text table, shows message boxes drawn from it, appends errors to a log
' file, and shuts the application down. InitMsg must run first: it fills Msg and
' WELLAVIO_MESSAGE_TITLE according to TheLanguage, and Message reads both of them. Runtime errors
' in InitMsg and Message go to ErrHnd, which writes a timestamped line under WELLAVIO_TEMP_PATH
' and never raises an error itself. End_App can ask the user through Message, then shows the wait
' form with Start_Wait, calls BlockVxd, hides the tray icon and closes the wait form with End_Wait
' before setting Block_App and ending the process.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Web.UI
Imports System.Threading
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Management
Imports System.ServiceProcess
Imports System.ComponentModel
Imports System.Random

Partial Module Utils

    '---------------------------------------------------------------
    '-  Initializes messages according to requested language
    '---------------------------------------------------------------

    Public Function InitMsg() As Boolean
        ' Any runtime error in the assignments below jumps to Err_rtn, and Resume Exit_rtn then
        ' skips the `InitMsg = True` line. InitMsg therefore returns False on failure, and the
        ' table is filled only up to the index that failed.
        On Error GoTo Err_rtn

        WriteToLog("UTILS-InitMsg", False)

        ' A language other than "HE" or "EN" matches no case. Msg and WELLAVIO_MESSAGE_TITLE are
        ' left as they were, and the function still returns True.
        Select Case TheLanguage
            ' Indices 1 through 106 are filled in this branch. If Msg's upper bound is below 106,
            ' the assignment that overruns it raises the error described above, and every later
            ' entry is left unset.
            Case "HE"
                WriteToLog("'--@@InitMsg: HEB_LANG", True)
                '------ General --------------
                Msg(1) = "נתיב"
                ' In this branch Msg(1) holds fixed text. In the "EN" branch Msg(1) is the
                ' application name itself.
                WELLAVIO_MESSAGE_TITLE = cydeTo_APP_NAME()
                Msg(2) = "האתר לא נמצא, אנא וודא שהחיבור לאינטרנט תקין"
                Msg(3) = "חיוג לרשת"
                Msg(4) = "אנא המתן..."
                Msg(5) = "חייג עכשיו"
                Msg(6) = "אין אפשרות לרשום את הפרטים במחשב הזה"
                Msg(7) = "תהליך ההרשמה הסתיים עתה. נציג החברה יצור עמך קשר להשלמת ההרשמה"
                Msg(8) = "משתמש או סיסמה לא חוקיים"
                Msg(9) = "אין אפשרות לקבל אישור על משתמש זה. אנא צור קשר עם המערכת"
                Msg(10) = "התוכנה אינה יכולה להתחיל. התקן אותה מחדש או פנה לנציג החברה"
                Msg(11) = "פג תוקפה של התוכנה. אנא פנה לנציג החברה לקבלת תוכנת בת תוקף"
                Msg(12) = "אין אפשרות ליצור קשר עם אתר נתיב. האם להמשיך לא מקוון?"
                Msg(13) = "הקוד אינו תקין, יש להכניס קוד הסרה"
                Msg(14) = "התקנה לא תקינה. יש לפנות לנציג החברה להסרת התוכנה"
                Msg(15) = "החלק הראשון של הסרת התוכנה עברה בהצלחה. יש לסיים את הסרת התוכנה דרך לוח הבקרה"
                Msg(16) = "הסרה"
                Msg(17) = "אישור"
                Msg(18) = "מפתח לא תקין. יש ליצור קשר עם נציג החברה לקבלת מפתח מעודכן"
                Msg(19) = "נתיב תסיים עתה ותשאיר את המחשב במצב חסום"
                Msg(20) = "על מנת להסיר את התוכנה, יש להכניס קוד מפתח מתאים. את הקוד יש להשיג מאנשי התמיכה של החברה. לאחר הסרה זו, יש להמשיך עם הסרת התוכנה דרך לוח הבקרה. כל הסרה שלא בוצעה לפי הוראות אלה עלולה להשאיר את המחשב במצב לא תקין"
                Msg(21) = "יש להריץ את הדפדפן מתוך נתיב בלבד"
                Msg(22) = "משתמש זה אינו רשום על המחשב הזה"
                Msg(23) = "מוריד פרטי חשבונך"

                Msg(24) = "הבדיקה הסתיימה בהצלחה"
                Msg(25) = "ביטול"
                Msg(26) = "אישור"
                Msg(27) = "כתובת"
                Msg(28) = "הוסף כתובת מקומית"
                Msg(29) = "נוסף אתר "
                Msg(30) = "אין אפשרות למצוא את "
                Msg(31) = "טרום הסרה"
                Msg(32) = "יומן"
                Msg(33) = "אודות cydeTo"
                Msg(34) = "הוספת כתובת מקומית"
                Msg(35) = "בדיקת תקינות"
                Msg(36) = "דפדפן"
                Msg(37) = "פתיחת דפדפן חדש"
                Msg(38) = "יציאה"
                Msg(39) = "גירסה"
                Msg(40) = "תוכניות שרות"
                Msg(41) = "אין אפשרות להשלים את החיבור"
                Msg(42) = "אורך שם האתר מעבר למותר "
                Msg(43) = "עדכן רשימת אתרים"
                Msg(44) = "הסבת משתמש"
                Msg(45) = "הגדרות"
                Msg(46) = "מחייג "
                Msg(47) = "הקידומת שעליך לחייג כדי להגיע לאזור חיוג 03"
                Msg(48) = "cydeTo שגיאה בהתקשרות עם "
                Msg(49) = "הגדרות חיוג"
                Msg(50) = "אל תשתמש בחיוג הפנימי של נתיב"
                Msg(51) = "השתמש בחיוג הפנימי של נתיב באמצעות מודם אנאלוגי"
                ' vbCr & vbLf splits the prompt onto two lines in the message box, so the request
                ' to create the entry shows as its own line.
                Msg(52) = "אין אפשרות למצוא את הערך $cydeTo בפנקס הטלפונים," & vbCr & vbLf & "עליך ליצור ערך זה ולנסות שנית."
                Msg(53) = "נתיב כבר מופעלת, לחץ על אישור להמשיך"
                Msg(54) = "תיקון חיבור"
                Msg(55) = "מערכת הפעלה אינה מאפשרת את הפעולה"
                Msg(56) = "אין אפשרות להוריד את רשימת האתרים"
                Msg(57) = "לא תקין PORT "
                Msg(58) = "כתובת IP לא תקינה"
                Msg(59) = "שרות נעצר"
                Msg(60) = "מצב לא מקוון..."
                Msg(61) = "לא נמצאה רשימת אתרים מקומית למשתמש זה"
                Msg(62) = "תיקון"
                Msg(63) = "סגור"
                Msg(64) = "התקן לא מותקן כראוי"
                Msg(65) = "פעולת תיקון הושלמה"
                Msg(66) = "בדיקת חסימה. אנא המתן..."
                Msg(67) = "בדיקת כתובות חסומות"
                Msg(68) = "בדיקת התקן"
                Msg(69) = "אין אפשרות לבצע טרום הסרה. ממשיך בכל זאת"
                Msg(70) = "אין אפשרות להשלים את התקנת החסימה"
                Msg(71) = "אין אפשרות לפתוח את קובץ הנתונים הדחוס"
                Msg(72) = "המחשב לא מחובר לרשת!"
                Msg(73) = "כרטיסי רשת לא מוגדרים"
                Msg(74) = "גילוי ממשק"
                Msg(75) = "מחובר לקו בטוח"
                Msg(76) = "מחובר לרשת"
                Msg(77) = "מחובר לשרת סינון"
                Msg(78) = "משתמש לא ידוע"
                Msg(79) = "אנא המתן עד סוף התהליך"
                Msg(80) = "קו נקי"
                Msg(81) = "נתיב"
                Msg(82) = "יציאה"
                Msg(83) = "אין גישה לשרת"
                Msg(84) = "אין לך את ההרשאות הנדרשות להריץ את התוכנה, ויתכן ולא תתפקד כראוי" & vbCr & vbLf & "האם להמשיך?"
                Msg(85) = "אין לך את ההרשאות הנדרשות להריץ את התוכנה, כתיבה על הדיסק אינה אפשרית, ויתכן ונתיב לא תתפקד כראוי" & vbCr & vbLf & "האם להמשיך?"
                ' Msg(86) is built up with +=, which appends to the string in order. Each piece
                ' ends with CR LF, so the box shows the heading, then one reason per line, then
                ' the closing question.
                Msg(86) = "אין אפשרות לגשת לאתר נתיב. ישנן שתי סיבות נפוצות לתופעה:" & vbCr & vbLf
                Msg(86) += "- תוכנת חומת אש במחשבך חוסמת גישה של תוכנה לאינטרנט" & vbCr & vbLf
                Msg(86) += "- לא הקצת לתוכנת נתיב מספיק הרשאות על מנת שתוכל לגשת לאינטרנט" & vbCr & vbLf
                Msg(86) += "האם ברצונך להמשיך?"
                Msg(87) = "המחשב אינו מחובר לרשת, ונתיב לא תוכל לתפקד כראוי" & vbCr & vbLf & "האם ברצונך להמשיך?"
                Msg(88) = "טען רשימת אתרים מהחיבור המוצלח האחרון"
                Msg(89) = "תמיכה מרחוק"
                ' This copies the text already stored in Msg(67) by this same branch. If the line
                ' moved above the Msg(67) assignment, it would copy whatever Msg(67) held before,
                ' such as the other language's text or an unset value.
                Msg(90) = Msg(67)
                ' This has the same ordering rule as the line above. Msg(45) must already be
                ' assigned in this branch.
                Msg(91) = Msg(45)
                Msg(92) = "הודעת מערכת"
                Msg(93) = "האם אתה רוצה לצאת מנתיב?"
                Msg(94) = "קוד מפתח"
                Msg(95) = "נתיב חסם את המחשב לגישה לאינטרנט"
                Msg(96) = "הסרת המרכיב החוסם הושלמה בהצלחה כעת תוכל להסיר את נתיב מלוח הבקרה"
                ' Two CR LF pairs leave a blank line after the greeting, and the pair at the end
                ' of the last support line does the same before the final sentence.
                Msg(97) = "לקוח יקר!" & vbCr & vbLf & vbCr & vbLf
                Msg(97) += "למרות שמחשבך מופיע כמחובר לרשת האינטרנט בדיקת תוכנת נתיב מעלה שהחיבור איננו תקין." & vbCr & vbLf
                Msg(97) += "על פי רוב התקלה נובעת מטעות בשם המשתמש או הסיסמה בחיבור האינטרנט." & vbCr & vbLf
                Msg(97) += "יש לפנות לספק האינטרנט ולבקש לבדוק את תקינות החיבור." & vbCr & vbLf
                Msg(97) += "מספרי הטלפון לשירות התמיכה בספקיות השונות הם:" & vbCr & vbLf
                Msg(97) += "012 קוי זהב - 0722001212" & vbCr & vbLf
                Msg(97) += "014 בזק בינלאומי - 1800014014" & vbCr & vbLf
                Msg(97) += "013 נטויז'ן ברק - *3031" & vbCr & vbLf & vbCr & vbLf
                Msg(97) += "במצב זה תוכנת נתיב לא תוכל לתפקד כראוי"
                Msg(98) = "בדיקת תקשורת"
                Msg(99) = "התקנה לא תקינה LP "
                Msg(100) = "סגור"
                Msg(101) = "מרכיב במצב שגיאה תמידי"
                ' Indices 102 and 103 hold the same untranslated text in both language branches.
                Msg(102) = "Error after the scanning process of sites"
                Msg(103) = "Error in the scanning process of sites"
                Msg(104) = "כתובות נטענו"
                Msg(105) = "לא התקבל אישור הסרה מן השרת"
                Msg(106) = "האם ברצונך לבצע טרום הסרה?"
            ' Every index assigned in the "HE" branch is assigned here too, so switching
            ' TheLanguage and calling InitMsg again replaces the whole range 1 to 106.
            Case "EN"
                Msg(1) = cydeTo_APP_NAME()
                WELLAVIO_MESSAGE_TITLE = cydeTo_APP_NAME()
                Msg(2) = "WELLAVIO site not found, please check your connection to Internet"
                Msg(3) = "Dial-Up"
                Msg(4) = "Please Wait..."
                Msg(5) = "Dial Now"
                Msg(6) = "Cannot register your details in this computer"
                Msg(7) = "The Registration process is now complete. A Wellavio representative will contact you soon to complete the registration"
                Msg(8) = "Invalid User or Password"
                Msg(9) = "Cannot validate this user. Please contact the System Administrator"
                Msg(10) = "Wellavio cannot initialize. Please reinstall or call a support person"
                Msg(11) = "The evaluation period is terminated. Please a Wellavio representative and have an updated version"
                Msg(12) = "Cannot connect to the Wellavio site. Do you want to continue offline?"
                Msg(13) = "Wrong code, please enter a valid code"
                Msg(14) = "Invalid installation. Please call a company representative"
                Msg(15) = "The first part of the removal has been successful. Please resume the operation using the Control Panel"
                Msg(16) = "Remove"
                Msg(17) = "OK"
                Msg(18) = "Invalid key. Please contact a Tornelia representative in order to get a valid key"
                Msg(19) = "Wellavio will now end the process and leave your computer in a blocked state"
                Msg(20) = "In order to remove the program, you must first get a proper code from the support staff. You will then complete the removal by using the Contro Panel. Any other attempt to remove the program may leave the computer in an indefinite state"
                Msg(21) = "In order to safely access the Internet, you have to launch the Internet Explorer from the menu of Wellavio"
                Msg(22) = "This user is not registered on this computer"
                Msg(23) = "Downloading your account details"

                Msg(24) = "The system has been succesfully checked"
                Msg(25) = "Cancel"
                Msg(26) = "OK"
                Msg(27) = "Address"
                Msg(28) = "Add local URL address"
                Msg(29) = "succesfully added "
                Msg(30) = "Could not find the site "
                Msg(31) = "Before you uninstall..."
                Msg(32) = "Log File"
                Msg(33) = "About cydeTo"
                Msg(34) = "Add a Web Site"
                Msg(35) = "Diagnostics"
                Msg(36) = "Internet Explorer"
                Msg(37) = "Open a new Internet Explorer"
                Msg(38) = "Remove"
                Msg(39) = "Version"
                Msg(40) = "Utilities"
                Msg(41) = "Timeout conecting to the cydeTo server"
                Msg(42) = "URL length beyond limits "
                Msg(43) = "Update Sites List"
                Msg(44) = "Switch User"
                Msg(45) = "Settings"
                Msg(46) = "Dialing "
                Msg(47) = "The prefix you have to dial in order to get to 03 code area"
                Msg(48) = "Error while connection cydeTo"
                Msg(49) = "Dial Settings"
                Msg(50) = "Dont use Wellavio dialer"
                Msg(51) = "Use Wellavio Dialer by analog modem"
                Msg(52) = "The system could not find cydeTo phone book entry." & vbCr & vbLf & "Please create it and try again."
                Msg(53) = "cydeTo is already running, pressOK to continue"
                Msg(54) = "Repair Connection"
                Msg(55) = "The Operating System does not allow the requested operation"
                Msg(56) = "Cannot get the list of sites from the server"
                Msg(57) = "Invalid Port"
                Msg(58) = "Invalid IP address"
                Msg(59) = "Stopped"
                Msg(60) = "Offline state"
                Msg(61) = "A local list of sites could not be found for this user"
                Msg(62) = "Repair"
                Msg(63) = "Close"
                Msg(64) = "Invalid Installation"
                Msg(65) = "Repair process complete"
                Msg(66) = "Checking Blocking, please wait..."
                Msg(67) = "Check Blocked addresses"
                Msg(68) = "Check Components"
                Msg(69) = "Cannot perform a pre-uninstall. Continuing anyway..."
                Msg(70) = "Cannot install the blocking component"
                Msg(71) = "Cannot extract data from the compressed file"
                Msg(72) = "This computer is not connectoed to the network"
                Msg(73) = "Enumerate Network Adapters failed"
                Msg(74) = "Discovering Interface"
                Msg(75) = "Connected to the Safe Line"
                Msg(76) = "Connected to the Ethernet"
                Msg(77) = "Connected to the Filtering Server"
                Msg(78) = "The current user is unknown"
                Msg(79) = "Please wait until the end of the process"
                Msg(80) = "KavNaki"
                Msg(81) = "cydeTo"
                Msg(82) = "Exit"
                Msg(83) = "Cannot access the server"
                Msg(84) = "You don't have enough privileges to run the program. It might not run correctly" & vbCr & vbLf & "Do you want to continue?"
                Msg(85) = "You don't have enough privileges to run the program, and it was impossible to access files. cydeTo might not run correctly" & vbCr & vbLf & "Do you want to continue?"
                Msg(86) = "It was not possible to access the cydeTo site. There are 2 common reasons that you should check:" & vbCr & vbLf
                Msg(86) += "- A local firewall prevents eNtaiv from accessing Internet." & vbCr & vbLf
                Msg(86) += "- cydeTo does not have sufficient privileges to access Internet" & vbCr & vbLf
                Msg(86) += "Do you want to cointinue?"
                Msg(87) = "The computer is not connected to Internet. cydeTo will therefore not work properly" & vbCr & vbLf & "Do you want to continue?"
                Msg(88) = "Load the list of sites from the last successful connection"
                Msg(89) = "Remote Assistance"
                ' This depends on the same order as the "HE" branch: Msg(67) and Msg(45) are set a
                ' few lines earlier.
                Msg(90) = Msg(67)
                Msg(91) = Msg(45)
                Msg(92) = "System Message"
                Msg(93) = "Do you really want to quit cydeTo?"
                Msg(94) = "Key"
                Msg(95) = "cydeTo has now blocked your Internet access"
                Msg(96) = "The blocking components have been removed. You can now remove cydeTo from the Control Panel"
                Msg(97) = "Dear Customer," & vbCr & vbLf & vbCr & vbLf
                Msg(97) += "Although your computer may indicate it is indeed connected to the Internet, this connection does not work properly" & vbCr & vbLf
                Msg(97) += "This can be the result in many cases of wrong username or password" & vbCr & vbLf
                Msg(97) += "Please contact your Internet Provider and check you got the correct information" & vbCr & vbLf
                Msg(97) += "Please note some support numbers:" & vbCr & vbLf
                Msg(97) += "012 Kavei Zahav 0722001212" & vbCr & vbLf
                Msg(97) += "014 Bezeq Benleumi 1800014014" & vbCr & vbLf
                Msg(97) += "013 Netvision - Barak *3031" & vbCr & vbLf & vbCr & vbLf
                Msg(97) += "cydeTo will not not be able to work without entering the corrected data"
                Msg(98) = "Checking connection"
                Msg(99) = "Invalid Installation LP "
                Msg(100) = "Close"
                Msg(101) = "Component in constant error state"
                Msg(102) = "Error after the scanning process of sites"
                Msg(103) = "Error in the scanning process of sites"
                Msg(104) = "sites were downloaded"
                Msg(105) = "The Server did not confirm uninstall"
                Msg(106) = "Do you really want to perform a pre uninstallation?"
        End Select

        ' This line is reached only when no assignment failed, including when TheLanguage matched
        ' neither case.
        InitMsg = True
Exit_rtn:
        Exit Function

Err_rtn:
        ErrHnd("UTILS-InitMsg" & Err.Description)
        ' Resume clears the pending error, so the caller sees only the returned value and no
        ' exception.
        Resume Exit_rtn
    End Function
    ''' <summary>
    ''' The Title argument is not used. The box title is always WELLAVIO_MESSAGE_TITLE, so InitMsg
    ''' must have run first.
    ''' </summary>
    Public Function Message(ByVal Prompt As Integer, Optional ByVal Button As MsgBoxStyle = MsgBoxStyle.OkOnly, Optional ByVal Title As String = "", Optional ByVal AdditionalString As String = "") As MsgBoxResult

        ' An error here, for example a Prompt above Msg's upper bound, is logged, and the function
        ' returns the default value 0. End_App treats 0 as a refusal.
        On Error GoTo Err_rtn

        Dim msg1 As String = ""

        ' A Prompt of 0 or less shows only AdditionalString. For example, Message(0, , , "abc")
        ' displays " abc", because the space separator below is always added.
        If Prompt > 0 Then
            msg1 = Msg(Prompt) ' מולטיליניגואלי
        Else
            msg1 = ""
        End If

        ' Hebrew boxes add right-to-left reading and right alignment to the caller's style flags
        ' by arithmetic. With YesNo (4), the style becomes 4 + 1048576 + 524288 = 1572868. This
        ' equals a bitwise OR only while Button does not already contain either flag.
        If TheLanguage = "HE" Then
            Message = MsgBox(msg1 & " " & AdditionalString, Button + MsgBoxStyle.MsgBoxRtlReading + MsgBoxStyle.MsgBoxRight, WELLAVIO_MESSAGE_TITLE)
        Else
            ' The space is appended even when AdditionalString is empty, so every prompt ends with
            ' a trailing space.
            Message = MsgBox(msg1 & " " & AdditionalString, Button, WELLAVIO_MESSAGE_TITLE)
        End If

Exit_rtn:
        Exit Function

Err_rtn:
        ErrHnd("UTILS--Message " & Err.Description)
        Resume Exit_rtn
    End Function

    ''' <summary>
    ''' Every failure inside this routine is swallowed by its own handler. Error handlers elsewhere
    ''' can call it without risk of a second error escaping. strErr is only read, never changed,
    ''' despite being passed ByRef.
    ''' </summary>
    Public Sub ErrHnd(ByRef strErr As String)
        On Error GoTo Err_rtn
        Dim fso As Object, logFile As String
        Dim f As Object

        ' The scripting object is late bound, which Option Strict Off permits. Its methods are
        ' resolved at run time, so a misspelled member fails only when this line executes.
        fso = CreateObject("Scripting.FileSystemObject")

        ' The path is joined and then doubled backslashes are collapsed. For example, "C:\Temp"
        ' becomes "C:\Temp\\Wellavio.log", which becomes "C:\Temp\Wellavio.log".
        logFile = WELLAVIO_TEMP_PATH & "\\Wellavio.log"
        logFile = Replace(logFile, "\\", "\")

        ' An existing log is opened for appending and create is False, because the file is known
        ' to exist. Otherwise the file is opened for writing with create set to True, which makes
        ' a new file.
        If fso.FileExists(logFile) Then
            f = fso.OpenTextFile(logFile, ForAppending, False)
        Else
            f = fso.OpenTextFile(logFile, ForWriting, True)
        End If

        ' Now is formatted with the current culture, so the timestamp layout depends on the
        ' machine's regional settings.
        f.WriteLine(Now & ": " & strErr)
        f.Close()
Exit_rtn:
        ' Releasing the reference happens on both the success path and the error path, because
        ' both paths pass through Exit_rtn.
        fso = Nothing
        Exit Sub
Err_rtn:
        Resume Exit_rtn
    End Sub

    ''' <summary>
    ''' The function returns False only when the user declines. Every other path ends in End, which
    ''' stops the process, so the function never returns True.
    ''' </summary>
    Public Function End_App(Optional ByVal origin As String = "", Optional ByVal msgNumber As Integer = 0, Optional ByVal AskUser As Boolean = False) As Boolean
        Dim res As Integer
        Dim ErrM As String = String.Empty

        Try
            ' The two branches differ only in the language tag written into the log text and in
            ' the second WriteToLog argument.
            If TheLanguage = "HE" Then
                WriteToLog("UTILS-End_App (@@HEB_LANG Ending cydeTo called from " & origin & ")", False)
            Else
                WriteToLog("UTILS-End_App (@@ENG_LANG Ending cydeTo called from " & origin & ")", True)
            End If
            If AskUser Then
                ' With YesNo the box returns Yes or No. Yes passes the check below, and No leaves
                ' the application running.
                res = Message(MSG_EXIT_CYDETO, MsgBoxStyle.YesNo)
                ' Any answer but OK or Yes, including 0 from a failed Message call, cancels before
                ' anything is changed.
                If res <> MsgBoxResult.Ok And res <> MsgBoxResult.Yes Then
                    End_App = False
                    Exit Function
                End If
            End If

            ' The flag is set before any shutdown step, so it is already in place while the wait
            ' form, blocking and tray steps run.
            TERMINATING_APP = True
            ' With the default msgNumber of 0, no wait form is shown. End_Wait still runs below,
            ' and its Try block absorbs any error from closing a form that was never opened.
            If msgNumber > 0 Then
                Utils.Start_Wait(Msg(msgNumber))
            End If
            Utils.BlockVxd("UTILS-End_App")
            My.Forms.FrmTray.NotifyIcon.Visible = False
            ' The one-second pause runs on the calling thread. It keeps the wait form, if shown,
            ' on screen for at least that long before End_Wait closes it.
            Threading.Thread.Sleep(1000)
            Utils.End_Wait()
            RemoveTrayIcon()
            ' Block_App is set after the tray icon is removed and just before the process ends.
            Block_App = True

            WriteToLog("Utils-End_App: The End (" & origin & ")", True)
            End
        Catch ex As Exception
            ' Err.Description is also filled when a .NET exception is caught, so the box shows the
            ' exception's message. Application.Exit closes the open forms, and End then stops the
            ' process anyway.
            MsgBox("End_App " & Err.Description)
            Application.Exit()
            End
        End Try
    End Function

    ''' <summary>
    ''' Start_Wait shows the default frmWait instance. An empty strMessage leaves the label's
    ''' existing text unchanged. Trim strips outer spaces, so Msg(46) "Dialing " is displayed as
    ''' "Dialing".
    ''' </summary>
    Public Sub Start_Wait(Optional ByRef strMessage As String = "")
        On Error GoTo Err_rtn

        My.Forms.frmWait.Show()
        If strMessage <> "" Then
            My.Forms.frmWait.lblMsg.Text = Trim(strMessage)
            My.Forms.frmWait.lblMsg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        End If
        My.Forms.frmWait.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Refresh repaints the form immediately. Callers such as End_App may block the thread
        ' next, for example with Sleep, and the form would not otherwise redraw during that time.
        My.Forms.frmWait.Refresh()

Exit_rtn:
        Exit Sub

Err_rtn:
        ' Any error showing the form is ignored, so the caller continues without a wait form.
        Resume Exit_rtn
    End Sub

    Public Sub End_Wait()
        ' Start_Wait's wait cursor is reset, then the default instance is closed and disposed. The
        ' next access through My.Forms creates a new instance, so Start_Wait works again after
        ' End_Wait. Errors are discarded silently.
        Try
            My.Forms.frmWait.Cursor = System.Windows.Forms.Cursors.Arrow
            My.Forms.frmWait.Close()
            My.Forms.frmWait.Dispose()
        Catch ex As Exception
        End Try
    End Sub

End Module
