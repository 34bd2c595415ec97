' Reads a blocked-address list from the all-users application data folder and e-mails it through
' CDO over authenticated SMTP. The message is tagged with a last-login value read from the
' registry, and the result is shown to the user in message boxes. The module also holds a
' string-reversal helper and a notify-icon layout for interop. Both routines pass exceptions to
' ErrHnd instead of rethrowing them.
Option Strict Off
Option Explicit On
Imports System.Management
Partial Module Utils

    Structure NOTIFYICONDATA
        Dim cbSize As Integer
        Dim hwnd As Integer
        Dim uId As Integer
        Dim uFlags As Integer
        Dim uCallBackMessage As Integer
        Dim hIcon As Integer
		''' <summary>
		''' The tooltip is marshaled as an inline array of exactly 64 chars, which keeps the
		''' structure's unmanaged size fixed.
		''' </summary>
		<VBFixedString(64), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=64)> Public szTip() As Char
    End Structure

	''' <summary>
	''' Returns True when the file is missing (after telling the user) or when Send yields 0. A
	''' failed send or any exception leaves the default False.
	''' </summary>
	Public Function SendBlockedAddresses() As Boolean

		Dim FilePath As String
		Dim TheFile As String
		Dim MyUserNumber As Object
		Dim fs As Object
		Dim oShell As Object
		Dim oMsg As Object
		Dim rdr As System.IO.StreamReader
		Try

			' The path sits under the all-users folder, so every user on the machine reports the
			' same file.
			FilePath = GetSpecialFolderByCLSID(CSIDL_COMMON_APPDATA) & "\cydeTo\blocked.txt"
			fs = CreateObject("Scripting.FileSystemObject")
			If fs.FileExists(FilePath) Then
				rdr = New System.IO.StreamReader(FilePath)
				TheFile = rdr.ReadToEnd
				rdr.Close()
			Else
				MsgBox("קובץ כתובות חסומות לא נמצא")
				Return True
			End If

			oShell = CreateObject("WScript.Shell")
            ' HKEY_LOCAL_MACHINE selects the machine-wide key; any other value reads the current user's
            ' key.
            If gl_Registry_Type = Hkeys.HKEY_LOCAL_MACHINE Then
                MyUserNumber = oShell.RegRead("HKEY_LOCAL_MACHINE\SOFTWARE\cydeto\LastLogin")
            Else
                MyUserNumber = oShell.RegRead("HKEY_CURRENT_USER\SOFTWARE\cydeto\LastLogin")
            End If
            oMsg = CreateObject("CDO.Message")
			oMsg.Subject = "כתובות חסומות מגירסה 3 - " & MyUserNumber
			oMsg.From = """דיווח כתובות חסומות"" <reports@mail.example>"
			oMsg.To = "support@mail.example"
			oMsg.TextBody = "זה הקובץ של רשימת הכתובות החסומות מהמחשב שלי" & vbCrLf & "מספר המשתמש שלי בנתיב הוא - " & MyUserNumber & vbCrLf & vbCrLf & vbCrLf & vbCrLf & TheFile

			' A sendusing value of 2 sends through the network SMTP server set below, using
			' implicit SSL on port 465. The credentials come from the registry through
			' VxdGetSetting.
			oMsg.Configuration.Fields.Item("http://schemas.microsoft.com/cdo/configuration/sendusing") = 2
			oMsg.Configuration.Fields.Item("http://schemas.microsoft.com/cdo/configuration/smtpserver") = "smtp.gmail.com"
			oMsg.Configuration.Fields.Item("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate") = 1
			oMsg.Configuration.Fields.Item("http://schemas.microsoft.com/cdo/configuration/sendusername") = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "SmtpUser")
			oMsg.Configuration.Fields.Item("http://schemas.microsoft.com/cdo/configuration/sendpassword") = RegistryHdl.VxdGetSetting("Software\", "cydeTo", "SmtpPassword")
			oMsg.Configuration.Fields.Item("http://schemas.microsoft.com/cdo/configuration/smtpserverport") = 465
			oMsg.Configuration.Fields.Item("http://schemas.microsoft.com/cdo/configuration/smtpusessl") = True
			oMsg.Configuration.Fields.Item("http://schemas.microsoft.com/cdo/configuration/smtpconnectiontimeout") = 60
			' Update must run after every field is set, or Send does not use the new
			' configuration.
			oMsg.Configuration.Fields.Update()
			If oMsg.Send = 0 Then
				MsgBox("הדיווח נשלח בהצלחה")
				SendBlockedAddresses = True
			Else
				MsgBox("הדיווח לא נשלח")
			End If

			oShell = Nothing


		Catch ex As Exception
			ErrHnd("UTILS-SendBlockedAddresses - " & Err.Description)
		End Try
	End Function

	''' <summary>
	''' Appends characters from last to first, so "abc" gives "cba". An empty input gives "", and a
	''' Nothing input throws inside the Try, so ErrHnd runs and "" is returned.
	''' </summary>
	Function ReverseString(ByVal TheString As String) As String
		Dim x As Integer
		Dim CurrentString As String

		ReverseString = ""
		Try
			For x = TheString.Length - 1 To 0 Step -1
				CurrentString = TheString.Substring(x, 1)
				ReverseString = ReverseString & CurrentString
			Next
		Catch ex As Exception
			ErrHnd("UTILS-ReverseString - " & Err.Description)
		End Try
	End Function
End Module
