Option Strict Off
Option Explicit On

Imports Microsoft.Win32

''' <summary>
''' The registry calls RegTools makes, with their Win32 signatures and return codes, done over
''' Microsoft.Win32.Registry. Handles are numbers in a small table; the four Hkeys roots are handles
''' that are always open. Sizes go in as the buffer length and come back as the length written.
''' </summary>
Module RegAPI

    ''' <summary>
    ''' Win32 error codes that every public wrapper returns in place of throwing. ERROR_MORE_DATA
    ''' and ERROR_NO_MORE_ITEMS drive the buffer-retry and enumeration loops the way the real API
    ''' does.
    ''' </summary>
    Public Const ERROR_SUCCESS As Integer = 0
    Public Const ERROR_FILE_NOT_FOUND As Integer = 2
    Public Const ERROR_ACCESS_DENIED As Integer = 5
    Public Const ERROR_INVALID_HANDLE As Integer = 6
    Public Const ERROR_MORE_DATA As Integer = 234
    Public Const ERROR_NO_MORE_ITEMS As Integer = 259

    ''' <summary>
    ''' ValueText reports a value as one of these three types. RegSetValueEx picks its conversion by
    ''' them and stores any other dwType as a string.
    ''' </summary>
    Public Const REG_SZ As Integer = 1
    Public Const REG_BINARY As Integer = 3
    Public Const REG_DWORD As Integer = 4

    ''' <summary>
    ''' Of these bits, only KEY_SET_VALUE and KEY_CREATE_SUB_KEY have any effect: RegOpenKeyEx opens
    ''' the key writable when samDesired has either of them.
    ''' </summary>
    Public Const KEY_QUERY_VALUE As Integer = &H1
    Public Const KEY_SET_VALUE As Integer = &H2
    Public Const KEY_CREATE_SUB_KEY As Integer = &H4
    Public Const KEY_ENUMERATE_SUB_KEYS As Integer = &H8

    ''' <summary>
    ''' These structures are kept so that callers can pass the Win32 argument shapes. RegCreateKeyEx
    ''' never reads the security attributes, and RegEnumKeyEx never writes the FILETIME.
    ''' </summary>
    Public Structure SECURITY_ATTRIBUTES
        Dim nLength As Integer
        Dim lpSecurityDescriptor As Integer
        Dim bInheritHandle As Integer
    End Structure

    Public Structure FILETIME
        Dim dwLowDateTime As Integer
        Dim dwHighDateTime As Integer
    End Structure

    ''' <summary>
    ''' Handle table. RegOpenKeyEx and RegCreateKeyEx add a key under a fresh number, and
    ''' RegCloseKey closes it and removes it. Every access locks on the dictionary itself.
    ''' </summary>
    Private OpenKeys As New Dictionary(Of Integer, RegistryKey)
    ''' <summary>
    ''' Handles start at 1001. Only NewHandle changes this value, and only upward, so a closed
    ''' handle's number isn't handed out again in the same run.
    ''' </summary>
    Private LastHandle As Integer = 1000

    ''' <summary>
    ''' The four root constants map straight to the shared Registry root keys. Those roots never
    ''' enter the table, so RegCloseKey never closes them. Any other number is looked up in the
    ''' table, and an unknown one gives Nothing, which callers turn into ERROR_INVALID_HANDLE.
    ''' </summary>
    Private Function KeyOf(ByVal hKey As Integer) As RegistryKey
        Select Case hKey
            Case Hkeys.HKEY_CLASSES_ROOT : Return Microsoft.Win32.Registry.ClassesRoot
            Case Hkeys.HKEY_CURRENT_USER : Return Microsoft.Win32.Registry.CurrentUser
            Case Hkeys.HKEY_LOCAL_MACHINE : Return Microsoft.Win32.Registry.LocalMachine
            Case Hkeys.HKEY_USERS : Return Microsoft.Win32.Registry.Users
        End Select
        SyncLock OpenKeys
            If OpenKeys.ContainsKey(hKey) Then Return OpenKeys(hKey)
        End SyncLock
        Return Nothing
    End Function

    Private Function NewHandle(ByVal Key As RegistryKey) As Integer
        ' The increment and the store happen under one lock, so two threads can't receive the same
        ' number.
        SyncLock OpenKeys
            LastHandle = LastHandle + 1
            OpenKeys(LastHandle) = Key
            Return LastHandle
        End SyncLock
    End Function

    ' Copies Text to the start of Buffer, keeping the rest of the buffer as it was.
    Private Function Fill(ByVal Text As String, ByRef Buffer As String, ByRef Size As Integer) As Integer
        ' Size counts characters. When the text doesn't fit, Size is set to the length needed and
        ' Buffer is left as it was, so a caller can grow the buffer and retry. For example, "abc"
        ' with Size 2 gives Size 3 and ERROR_MORE_DATA.
        If Len(Text) > Size Then
            Size = Len(Text)
            Return ERROR_MORE_DATA
        End If
        ' Only the leading characters are overwritten: Buffer "xxxxxx" with Text "abc" becomes
        ' "abcxxx" and Size 3. Appending "" makes a Nothing buffer count as empty.
        Buffer = Text & Mid(Buffer & "", Len(Text) + 1)
        Size = Len(Text)
        Return ERROR_SUCCESS
    End Function

    ' A value as the characters Win32 hands over: text with its terminating null, a DWORD as four
    ' characters (low byte first), binary data a character a byte.
    Private Function ValueText(ByVal Key As RegistryKey, ByVal Name As String, ByRef ValueType As Integer) As String
        ' GetValue returns Nothing for a missing value, and callers report that as
        ' ERROR_FILE_NOT_FOUND. lpType is then left untouched.
        Dim Value As Object = Key.GetValue(Name)
        If Value Is Nothing Then Return Nothing
        Select Case Key.GetValueKind(Name)
            Case RegistryValueKind.DWord
                ValueType = REG_DWORD
                ' The four characters produced here are read back by RegSetValueEx, which takes
                ' the first character as the low byte.
                Return Utils.LongToStr(CInt(Value))
            Case RegistryValueKind.Binary
                ValueType = REG_BINARY
                Dim Text As String = ""
                ' Each byte becomes the character with that code, so bytes 0x41 0x00 give "A"
                ' followed by a null character.
                For Each b As Byte In CType(Value, Byte())
                    Text = Text & ChrW(b)
                Next
                Return Text
            Case Else
                ' Any other value kind is reported as REG_SZ after conversion with CStr.
                ValueType = REG_SZ
                ' The added null counts toward the length, so a value "ab" needs a buffer of 3 and
                ' reports 3.
                Return CStr(Value) & ChrW(0)
        End Select
    End Function

    Public Function RegCreateKeyEx(ByVal hKey As Integer, ByVal lpSubKey As String, ByVal Reserved As Integer, ByVal lpClass As String, ByVal dwOptions As Integer, ByVal samDesired As Integer, ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES, ByRef phkResult As Integer, ByRef lpdwDisposition As Integer) As Integer
        Dim Parent As RegistryKey = KeyOf(hKey)
        If Parent Is Nothing Then Return ERROR_INVALID_HANDLE
        Try
            ' The key is opened here only to learn whether it already exists, for the disposition,
            ' and is closed again. Backslashes are trimmed from both ends because OpenSubKey and
            ' CreateSubKey take a relative path.
            Dim Existing As RegistryKey = Parent.OpenSubKey(lpSubKey.Trim("\"c))
            ' 1 is REG_CREATED_NEW_KEY, 2 REG_OPENED_EXISTING_KEY.
            lpdwDisposition = IIf(Existing Is Nothing, 1, 2)
            If Existing IsNot Nothing Then Existing.Close()
            ' CreateSubKey also opens an existing key, so both dispositions end with a new
            ' writable handle. Any exception comes back as ERROR_ACCESS_DENIED.
            phkResult = NewHandle(Parent.CreateSubKey(lpSubKey.Trim("\"c)))
            Return ERROR_SUCCESS
        Catch ex As Exception
            Return ERROR_ACCESS_DENIED
        End Try
    End Function

    Public Function RegOpenKeyEx(ByVal hKey As Integer, ByVal lpSubKey As String, ByVal ulOptions As Integer, ByVal samDesired As Integer, ByRef phkResult As Integer) As Integer
        Dim Parent As RegistryKey = KeyOf(hKey)
        If Parent Is Nothing Then Return ERROR_INVALID_HANDLE
        Try
            ' Write access is requested only when samDesired asks to set values or create subkeys.
            ' A key opened read-only makes a later RegSetValueEx fail with ERROR_ACCESS_DENIED.
            Dim Key As RegistryKey = Parent.OpenSubKey(lpSubKey.Trim("\"c), (samDesired And (KEY_SET_VALUE Or KEY_CREATE_SUB_KEY)) <> 0)
            If Key Is Nothing Then Return ERROR_FILE_NOT_FOUND
            phkResult = NewHandle(Key)
            Return ERROR_SUCCESS
        Catch ex As Exception
            Return ERROR_ACCESS_DENIED
        End Try
    End Function

    Public Function RegQueryValueEx(ByVal hKey As Integer, ByVal lpValueName As String, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As String, ByRef lpcbData As Integer) As Integer
        Dim Key As RegistryKey = KeyOf(hKey)
        If Key Is Nothing Then Return ERROR_INVALID_HANDLE
        Dim Text As String = ValueText(Key, lpValueName, lpType)
        If Text Is Nothing Then Return ERROR_FILE_NOT_FOUND
        ' lpcbData is measured in characters, not bytes. A REG_SZ "ab" reports 3, and a DWORD
        ' reports 4.
        Return Fill(Text, lpData, lpcbData)
    End Function

    Public Function RegSetValueEx(ByVal hKey As Integer, ByVal lpValueName As String, ByVal Reserved As Integer, ByVal dwType As Integer, ByVal lpData As String, ByVal cbData As Integer) As Integer
        Dim Key As RegistryKey = KeyOf(hKey)
        If Key Is Nothing Then Return ERROR_INVALID_HANDLE
        ' Only the first cbData characters are used. Appending "" lets a Nothing lpData count as
        ' empty.
        Dim Data As String = Left(lpData & "", cbData)
        Try
            Select Case dwType
                Case REG_DWORD
                    Dim Value As Integer = 0
                    ' Up to four characters are read from last to first, so the first character
                    ' lands in the low byte. For example, characters 1 and 2 give 2*256+1 = 513.
                    ' Shorter data leaves the high bytes zero.
                    For i As Integer = Math.Min(Len(Data), 4) To 1 Step -1
                        Value = (Value << 8) Or (AscW(Mid(Data, i, 1)) And &HFF)
                    Next
                    Key.SetValue(lpValueName, Value, RegistryValueKind.DWord)
                Case REG_BINARY
                    ' Empty data declares Bytes(-1), a zero-length array, which stores an empty
                    ' binary value.
                    Dim Bytes(Len(Data) - 1) As Byte
                    For i As Integer = 1 To Len(Data)
                        Bytes(i - 1) = AscW(Mid(Data, i, 1)) And &HFF
                    Next
                    Key.SetValue(lpValueName, Bytes, RegistryValueKind.Binary)
                Case Else
                    ' Trailing nulls are stripped because the Win32 form includes the terminator
                    ' that ValueText adds.
                    Key.SetValue(lpValueName, Data.TrimEnd(ChrW(0)), RegistryValueKind.String)
            End Select
            Return ERROR_SUCCESS
        Catch ex As Exception
            Return ERROR_ACCESS_DENIED
        End Try
    End Function

    Public Function RegEnumKeyEx(ByVal hKey As Integer, ByVal dwIndex As Integer, ByRef lpName As String, ByRef lpcbName As Integer, ByVal lpReserved As Integer, ByRef lpClass As String, ByRef lpcbClass As Integer, ByRef lpftLastWriteTime As FILETIME) As Integer
        Dim Key As RegistryKey = KeyOf(hKey)
        If Key Is Nothing Then Return ERROR_INVALID_HANDLE
        ' Indexes run over GetSubKeyNames as it is at each call, so keys added or removed between
        ' calls shift the positions.
        Dim Names() As String = Key.GetSubKeyNames()
        ' An index out of range ends the enumeration. Callers count dwIndex up from 0 until they
        ' receive this code.
        If dwIndex < 0 Or dwIndex >= Names.Length Then Return ERROR_NO_MORE_ITEMS
        ' Class names aren't kept: lpClass is left as it was and its length is reported as 0.
        lpcbClass = 0
        Return Fill(Names(dwIndex), lpName, lpcbName)
    End Function

    Public Function RegEnumValue(ByVal hKey As Integer, ByVal dwIndex As Integer, ByRef lpValueName As String, ByRef lpcbValueName As Integer, ByVal lpReserved As Integer, ByRef lpType As Integer, ByRef lpData As String, ByRef lpcbData As Integer) As Integer
        Dim Key As RegistryKey = KeyOf(hKey)
        If Key Is Nothing Then Return ERROR_INVALID_HANDLE
        Dim Names() As String = Key.GetValueNames()
        If dwIndex < 0 Or dwIndex >= Names.Length Then Return ERROR_NO_MORE_ITEMS
        ' The name is filled first. If the name doesn't fit, lpData and lpcbData are returned
        ' untouched.
        Dim Result As Integer = Fill(Names(dwIndex), lpValueName, lpcbValueName)
        If Result <> ERROR_SUCCESS Then Return Result
        Return Fill(ValueText(Key, Names(dwIndex), lpType), lpData, lpcbData)
    End Function

    Public Function RegDeleteKey(ByVal hKey As Integer, ByVal lpSubKey As String) As Integer
        Dim Key As RegistryKey = KeyOf(hKey)
        If Key Is Nothing Then Return ERROR_INVALID_HANDLE
        Try
            ' Probing first makes a missing key return ERROR_FILE_NOT_FOUND rather than an
            ' exception. DeleteSubKey throws when the key still has subkeys, and that comes back
            ' as ERROR_ACCESS_DENIED.
            If Key.OpenSubKey(lpSubKey.Trim("\"c)) Is Nothing Then Return ERROR_FILE_NOT_FOUND
            Key.DeleteSubKey(lpSubKey.Trim("\"c))
            Return ERROR_SUCCESS
        Catch ex As Exception
            Return ERROR_ACCESS_DENIED
        End Try
    End Function

    Public Function RegDeleteValue(ByVal hKey As Integer, ByVal lpValueName As String) As Integer
        Dim Key As RegistryKey = KeyOf(hKey)
        If Key Is Nothing Then Return ERROR_INVALID_HANDLE
        If Key.GetValue(lpValueName) Is Nothing Then Return ERROR_FILE_NOT_FOUND
        Try
            Key.DeleteValue(lpValueName)
            Return ERROR_SUCCESS
        Catch ex As Exception
            Return ERROR_ACCESS_DENIED
        End Try
    End Function

    Public Function RegCloseKey(ByVal hKey As Integer) As Integer
        ' The lock is held across the lookup, the close and the removal, so no other thread can
        ' resolve the handle while it is being closed.
        SyncLock OpenKeys
            If Not OpenKeys.ContainsKey(hKey) Then
                ' A number not in the table succeeds only if it is one of the root constants, and
                ' that root stays open. KeyOf takes the same lock again, which is allowed on the
                ' same thread.
                Return IIf(KeyOf(hKey) Is Nothing, ERROR_INVALID_HANDLE, ERROR_SUCCESS)
            End If
            OpenKeys(hKey).Close()
            OpenKeys.Remove(hKey)
        End SyncLock
        Return ERROR_SUCCESS
    End Function

End Module
