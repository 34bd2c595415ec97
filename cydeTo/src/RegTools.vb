Option Strict Off
Option Explicit On

''' <summary>
''' Works on one root (hKey) and one path (RegistryPath); every call reopens the path and closes the
''' handle it gets before returning.
''' </summary>
Friend Class RegTools
	'/////////////////////////////////////////////////////////////////////////////
	'//
	'//   NAME:			RegTools
	'//   DESCRIPTION:	Registry funtions class
	'//
	'/////////////////////////////////////////////////////////////////////////////

	Private mRegistryPath As String
	Private mhKey As Integer
	Private mCreate As Integer
	Private mlResult As Integer

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: Result (READ/WRITE)
    '    DESCRIPTION:
    '    Return the Registry Function Result
    '//////////////////////////////////////////////////////////////////////////////
    Public Property Result() As Integer
        Get
            Result = mlResult
        End Get
        Set(ByVal Value As Integer)
            mlResult = Value
        End Set
    End Property

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: hKey (READ/WRITE)
    '    DESCRIPTION:
    '    Return/set the root registry key
    '//////////////////////////////////////////////////////////////////////////////
    Public Property hKey() As Constants_Renamed.Hkeys
        Get
            hKey = mhKey
        End Get
        Set(ByVal Value As Constants_Renamed.Hkeys)
            mhKey = Value
        End Set
    End Property

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: RegistryPath (READ/WRITE)
    '    DESCRIPTION:
    '    Return/set the current registry path
    '//////////////////////////////////////////////////////////////////////////////
    Public Property RegistryPath() As String
        Get
            RegistryPath = mRegistryPath
        End Get
        Set(ByVal Value As String)
            mRegistryPath = Value
        End Set
    End Property

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: CreateKey
    '    DESCRIPTION:
    '    Creates a new key in the registry
    '//////////////////////////////////////////////////////////////////////////////
    Public Function CreateKey(ByRef NewKey As String) As Boolean
        On Error GoTo L1

        Dim tempHKEY As Integer
        Dim lpSecurityAttributes As RegAPI.SECURITY_ATTRIBUTES

        ' The trailing backslash is kept with the name; any missing parents under mRegistryPath
        ' are created along with NewKey. The handle is only needed for this call and is closed at
        ' once.
        CreateKey = (RegAPI.RegCreateKeyEx(hKey, mRegistryPath & "\" & NewKey & "\", 0, "", 0, 63, lpSecurityAttributes, tempHKEY, mCreate) = ERROR_SUCCESS)
        Call RegAPI.RegCloseKey(tempHKEY)
L0:
        Exit Function
L1:
        ' Any error leaves CreateKey at its default False.
        Resume L0
    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: DeleteKey
    '    DESCRIPTION:
    '    Delete a key from the registry
    '//////////////////////////////////////////////////////////////////////////////
    Public Function DeleteKey(ByRef Key As String) As Boolean
        On Error GoTo L1

        Dim tempHKEY As Integer
        Dim lpSecurityAttributes As RegAPI.SECURITY_ATTRIBUTES

        ' Open our write-through key.
        RegAPI.RegCreateKeyEx(mhKey, mRegistryPath, 0, "", 0, 63, lpSecurityAttributes, tempHKEY, mCreate)

        ' Return the return value.
        If RegAPI.RegDeleteKey(tempHKEY, Key) = ERROR_SUCCESS Then
            DeleteKey = True
        Else
            DeleteKey = False
        End If
        Call RegAPI.RegCloseKey(tempHKEY)

L0:
        Exit Function
L1:
        ' Unlike the write functions, failures here are logged through Utils.ErrHnd.
        Constants_Renamed.LastError = Err.Description
        Call Utils.ErrHnd("RegTools-DeleteKey: " & Constants_Renamed.LastError)
        Resume L0
    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: GetAllKeys
    '    DESCRIPTION:
    '    Return all the keys found in the current path of the registry
    '//////////////////////////////////////////////////////////////////////////////
    Public Sub GetAllKeys(ByRef KeysList() As String)
        On Error GoTo L1

		Dim KeyIndex As Integer
		Dim SubKeyIndex As Integer
		Dim retVal As Integer

		Dim Buf As String
		Dim BufSize As Integer
		Dim ClassBuf As String
		Dim ClassBufSize As Integer
		Dim ftLastWriteTime As RegAPI.FILETIME
		Dim tempKey As Integer
        Dim lpSecurityAttributes As RegAPI.SECURITY_ATTRIBUTES

        KeyIndex = 0
        SubKeyIndex = 0
        ' Slot 0 stays empty; keys start at index 1, each stored as "name class".
        ReDim KeysList(0)
		' RegCreateKeyEx creates mRegistryPath if it is missing, so listing also creates the path.
		retVal = RegAPI.RegCreateKeyEx(mhKey, mRegistryPath, 0, "", 0, 63, lpSecurityAttributes, tempKey, mCreate)

		While retVal = ERROR_SUCCESS 
			Buf = Space(255)
			' The size is in/out, so it is reset to the buffer length before each call.
			BufSize = Len(Buf)
			ClassBuf = Space(255)
			ClassBufSize = Len(ClassBuf)
			' Any non-success result ends the loop, whether the list is exhausted or a name
			' doesn't fit in 255 characters.
			retVal = RegAPI.RegEnumKeyEx(tempKey, KeyIndex, Buf, BufSize, SubKeyIndex, ClassBuf, ClassBufSize, ftLastWriteTime)
			
			If retVal = ERROR_SUCCESS Then 
				ReDim Preserve KeysList(UBound(KeysList) + 1)
				KeysList(UBound(KeysList)) = Left( Buf, Bufsize) & " " & Left(ClassBuf, ClassBufSize)
				Debug.Print(KeysList(UBound(KeysList)))
			End If 
			KeyIndex = KeyIndex + 1
		End While 

		Call RegAPI.RegCloseKey(tempKey)
L0:
	Exit Sub
L1:
		Constants_Renamed.LastError = Err.Description
		Call Utils.ErrHnd("RegTools-GetAllKeys " & Constants_Renamed.LastError)
		Resume L0
    End Sub

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: GetAKey
    '    DESCRIPTION:
    '    Return a Specific keys found in the current path of the registry
    '//////////////////////////////////////////////////////////////////////////////
    Public Function GetAKey(ByRef Subkey As String) As String
        On Error GoTo L1

        Dim KeyIndex As Integer
        Dim SubKeyIndex As Integer
        Dim retVal As Integer
        Dim Buf As String
        Dim BufSize As Integer
        Dim ClassBuf As String
        Dim ClassBufSize As Integer
        Dim ftLastWriteTime As RegAPI.FILETIME
        Dim tempKey As Integer
        Dim TempValue As String
        Dim ParentPath As String = mRegistryPath

        KeyIndex = 0
        SubKeyIndex = 0
        ' Returned unchanged when the path cannot be opened.
        GetAKey = ""

        ' Opens without creating, so a missing path returns "" and makes no registry change.
        retVal = RegAPI.RegOpenKeyEx(mhKey, mRegistryPath, 0, KEY_ENUMERATE_SUB_KEYS, tempKey)

        While retVal = ERROR_SUCCESS 
			Buf = New String(Chr(0), 2000)
			BufSize = Len(Buf)
			ClassBuf = New String(Chr(0), 2000)
			ClassBufSize = Len(ClassBuf)
			retVal = RegAPI.RegEnumKeyEx(tempKey, KeyIndex, Buf, BufSize, 0, ClassBuf, ClassBufSize, ftLastWriteTime)
			
			If retVal = ERROR_SUCCESS Then 
                TempValue = Left(Buf, BufSize) & " " & Left(ClassBuf, ClassBufSize)
                ' DisplayName is read from the subkey itself; a match steps KeyIndex past the next
                ' subkey as well.
                mRegistryPath = ParentPath & "\" & Left(Buf, BufSize)
                If StrComp(GetValueData("DisplayName", ""), Subkey, CompareMethod.Text) = 0 Then
                    GetAKey = TempValue
                    KeyIndex = KeyIndex + 1
                End If
                mRegistryPath = ParentPath

                KeyIndex = KeyIndex + 1
            End If 
		End While 

		Call RegAPI.RegCloseKey(tempKey)
L0:
    Exit Function
L1:
        Constants_Renamed.LastError = Err.Description
        Call Utils.ErrHnd("RegTools-GetAllKeys: " & Constants_Renamed.LastError)
        Resume L0
    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: GetAllSubKeys
    '    DESCRIPTION:
    '    Return all the subkeys found in the current key of the registry
    '//////////////////////////////////////////////////////////////////////////////
    Public Function GetAllSubKeys(ByRef SubKeysList(,) As String) As Boolean
        On Error GoTo L1

        Dim KeyIndex As Integer
        Dim SubKeyIndex As Integer
        Dim retVal As Integer
        Dim KeyName As String
        Dim KeyNameSize As Integer
        Dim KeyData As String
        Dim KeyDataSize As Integer
        Dim KeyType As Integer
        Dim tempKey As Integer

        KeyIndex = 0
        SubKeyIndex = 0
        ReDim SubKeysList(2, 0)

        GetAllSubKeys = False

        retVal = RegAPI.RegOpenKeyEx(mhKey, mRegistryPath, 0, KEY_QUERY_VALUE, tempKey)

        While retVal = ERROR_SUCCESS 
			' True means only that the key opened; an empty key still returns True with no
			' entries.
			GetAllSubKeys = True
			KeyName = New String(Chr(0), 1024)
			KeyNameSize = Len(KeyName)
			KeyData = New String(Chr(0), 1024)
			KeyDataSize = Len(KeyData)
			' This lists the values of the key, not its subkeys. Both sizes are in/out and are
			' reset to the buffer length before every call.
			retVal = RegAPI.RegEnumValue(tempKey, KeyIndex, KeyName, KeyNameSize, SubKeyIndex, KeyType, KeyData, KeyDataSize)
			
			If retVal = ERROR_SUCCESS Then 
				' ReDim Preserve can only grow the last dimension, so entries are added along
				' dimension 2. Row 0 and column 0 stay unused; row 1 is the value name and row 2
				' its data.
				ReDim Preserve SubKeysList(2, UBound(SubKeysList, 2) + 1)
				SubKeysList(1, UBound(SubKeysList, 2)) = Left( KeyName, KeyNameSize)
				' KeyDataSize counts the terminating null, so one character is dropped; zero-length
				' data gives "".
				SubKeysList(2, UBound(SubKeysList, 2)) = Left(KeyData, Math.Max(KeyDataSize - 1, 0))

			End If 
			KeyIndex = KeyIndex + 1
		End While 

		Call RegAPI.RegCloseKey(tempKey)
L0:
    Exit Function
L1:
        Constants_Renamed.LastError = Err.Description
        Call Utils.ErrHnd("RegTools-GetAllSubKeys: " & Constants_Renamed.LastError)
        Resume L0
    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: DeleteSubKey
    '    DESCRIPTION:
    '    Delete a specific subkey of a key in the registry
    '//////////////////////////////////////////////////////////////////////////////
    Public Function DeleteSubKey(ByRef Subkey As String) As Boolean
        On Error GoTo L1

        Dim tempHKEY As Integer
        Dim lpSecurityAttributes As RegAPI.SECURITY_ATTRIBUTES

        ' Open our write-through key.
        RegAPI.RegCreateKeyEx(mhKey, mRegistryPath, 0, "", 0, 63, lpSecurityAttributes, tempHKEY, mCreate)

        ' Return the return value.
        If RegAPI.RegDeleteValue(tempHKEY, Subkey) = ERROR_SUCCESS Then
            DeleteSubKey = True
        Else
            DeleteSubKey = False
        End If

        Call RegAPI.RegCloseKey(tempHKEY)
L0:
    Exit Function
L1:
        Resume L0
    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: CreateSubKey
    '    DESCRIPTION:
    '    Creates a specific subkey in the registry
    '//////////////////////////////////////////////////////////////////////////////
    '//   If the function succeeds, TRUE is returned.
    Public Function CreateSubKey(ByRef Subkey As String, ByRef DefaultValue As Object) As Boolean
        On Error GoTo L1

        Dim tempHKEY As Integer
        Dim lpSecurityAttributes As RegAPI.SECURITY_ATTRIBUTES
        Dim lResult As Integer

        ' Open our write-through key.
        RegAPI.RegCreateKeyEx(mhKey, mRegistryPath, 0, "", 0, 63, lpSecurityAttributes, tempHKEY, mCreate)

        ' Try to create the key with the provided default value.
        lResult = RegAPI.RegSetValueEx(tempHKEY, Subkey, 0, REG_SZ, CType(DefaultValue, String), Len(DefaultValue))
        ' Close tempHKEY key without writing to it.
        Call RegAPI.RegCloseKey(tempHKEY)

        ' Return the success indicator.
        CreateSubKey = (lResult = ERROR_SUCCESS)

L0:
    Exit Function
L1:
        Resume L0
    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: GetValueData
    '    DESCRIPTION:
    '    Return the value of a specific key in the registry
    '//////////////////////////////////////////////////////////////////////////////
    Public Function GetValueData(ByRef Subkey As String, ByRef szDefault As Object) As Object
        On Error GoTo L1

        Dim hwndKey As Integer
        Dim lResult As Integer
        Dim lDataSize As Integer
        Dim sData As String

        ' Initialize variables.
        sData = New String(Chr(0), 500)
        lDataSize = Len(sData)

        ' Open the key.
        Call RegAPI.RegOpenKeyEx(mhKey, mRegistryPath, 0, KEY_QUERY_VALUE, hwndKey)

        ' Get the key's default string value.
        lResult = RegAPI.RegQueryValueEx(hwndKey, Subkey, 0, 0, sData, lDataSize)

        ' Determine the success of failure of the function
        sData = Trim(sData)
        ' Stored so callers can read the query status through Result; only the two Get...ValueData
        ' functions set it.
        mlResult = lResult
        Call RegAPI.RegCloseKey(hwndKey)
        If (lResult = ERROR_SUCCESS) And Len(sData) > 0 Then
            ' lDataSize now holds the bytes actually written, including the terminating null; the
            ' -1 drops that null. If it is 0, Left raises an error and the handler returns Nothing
            ' instead of szDefault.
            GetValueData = Left(sData, lDataSize - 1)
        Else
            GetValueData = szDefault
        End If

    ' Normal exit; L0 is reached only after an error.
    Exit Function
L0:
    Exit Function
L1:
        Resume L0
    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: SetValueData
    '    DESCRIPTION:
    '    Set the value of a specific key in the registry
    '//////////////////////////////////////////////////////////////////////////////
    Public Function SetValueData(ByRef Subkey As String, ByRef NewValue As Object) As Boolean
        On Error GoTo L1

        Dim tempHKEY As Integer
        Dim lpSecurityAttributes As RegAPI.SECURITY_ATTRIBUTES
        Dim lResult As Integer

        ' Open our write-through key.
        RegAPI.RegCreateKeyEx(mhKey, mRegistryPath, 0, "", 0, 63, lpSecurityAttributes, tempHKEY, mCreate)

        ' Try to create the key with the provided default value.
        lResult = RegAPI.RegSetValueEx(tempHKEY, Subkey, 0, REG_SZ, CType(NewValue, String), Len(NewValue))

        ' Close tempHKEY key without writing to it.
        Call RegAPI.RegCloseKey(tempHKEY)

        ' Return the success indicator.
        SetValueData = (lResult = ERROR_SUCCESS)

L0:
    Exit Function
L1:
        Resume L0
    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: SetBinValueData
    '    DESCRIPTION:
    '    Set binary value in the Registry
    '//////////////////////////////////////////////////////////////////////////////
    Public Function SetBinValueData(ByRef Subkey As String, ByRef NewValue As Short) As Boolean
        On Error GoTo L1

        Dim tempHKEY As Integer
        Dim lpSecurityAttributes As RegAPI.SECURITY_ATTRIBUTES
        Dim lResult As Integer
        Dim lValue As Object

        ' Open our write-through key.
        RegAPI.RegCreateKeyEx(mhKey, mRegistryPath, 0, "", 0, 63, lpSecurityAttributes, tempHKEY, mCreate)

        ' Try to create the key with the provided default value.
        lValue = Utils.LongToStr(CInt(NewValue))
        ' Always writes exactly 4 bytes, whatever length the string from Utils.LongToStr has.
        lResult = RegAPI.RegSetValueEx(tempHKEY, Subkey, 0, REG_DWORD, CType(lValue, String), 4)

        ' Close tempHKEY key without writing to it.
        Call RegAPI.RegCloseKey(tempHKEY)

        ' Return the success indicator.
        SetBinValueData = (lResult = ERROR_SUCCESS)

L0:
    Exit Function
L1:
        Resume L0
    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: GetBinValueData
    '    DESCRIPTION:
    '    Get Binary value from the Registry
    '//////////////////////////////////////////////////////////////////////////////
    Public Function GetBinValueData(ByRef Subkey As String, ByRef szDefault As Object) As Object
        On Error GoTo L1

        Dim hwndKey As Integer
        Dim lResult As Integer
        Dim lDataSize As Integer
        Dim sData As String

        ' Initialize variables.
        sData = Space(255)
        lDataSize = Len(sData)

        ' Open the key.
        Call RegAPI.RegOpenKeyEx(mhKey, mRegistryPath, 0, KEY_QUERY_VALUE, hwndKey)

        ' Get the key's default string value.
        lResult = RegAPI.RegQueryValueEx(hwndKey, Subkey, 0, 0, sData, lDataSize)

        ' Determine the success of failure of the function
        mlResult = lResult
        Call RegAPI.RegCloseKey(hwndKey)
        If (lResult = ERROR_SUCCESS) And Len(sData) > 1 Then
            ' StrToLong takes only the first four characters of the buffer.
            GetBinValueData = StrToLong(sData)
        Else
            GetBinValueData = szDefault
        End If

    Exit Function
L0:
    Exit Function
L1:
        Resume L0
    End Function

    '//////////////////////////////////////////////////////////////////////////////
    '    SUBROUTINE: StrToLong
    '    DESCRIPTION:
    '    Convert a String to a Long Integer
    '//////////////////////////////////////////////////////////////////////////////
    Private Function StrToLong(ByRef cLongStr As String) As Integer
        Dim lTemp As Integer
        Dim iX As Short

        ' Reads four characters, the first being the lowest byte: codes 1, 2, 0, 0 give 1 + 2 *
        ' 256 = 513.
        For iX = 0 To 24 Step 8
            lTemp = lTemp + Asc(cLongStr) * (2 ^ iX)
            ' Each pass drops the first character, and cLongStr is ByRef, so the caller's string
            ' loses four characters.
            cLongStr = Right(cLongStr, Len(cLongStr) - 1)
        Next iX
        StrToLong = lTemp
    End Function
End Class
