Option Strict Off
Option Explicit On
Partial Module Utils

    ''' <summary>
    ''' The caption is WELLAVIO_MESSAGE_TITLE unless MessageTray is non-empty. The not-connected
    ''' icon is chosen only when the caption equals the text of Msg(THE_COMPUTER_IS_NOT_CONNECTED).
    ''' </summary>
    Public Sub PutinTray(ByVal Origin As String, Optional ByRef MessageTray As String = "")

        Dim MsgTitre As String

        MsgTitre = WELLAVIO_MESSAGE_TITLE

        If MessageTray <> "" Then
            MsgTitre = MessageTray
        End If

        On Error GoTo PutinTray_Error
        ' The interval is 60000 ms, one minute, and the timer is re-enabled on every call.
        FrmTray.TimerComponentsAlive.Interval = 60000
        FrmTray.TimerComponentsAlive.Enabled = True
        FrmTray.Hide()
        FrmTray.Resize_Renamed(0)
        FrmTray.Text = MsgTitre
        If MsgTitre = Msg(THE_COMPUTER_IS_NOT_CONNECTED) Then
            AddTrayIcon(FrmTray.Handle.ToInt32, GetIcon(CNST_NOT_CONNECTED), MsgTitre)
        Else
            AddTrayIcon(FrmTray.Handle.ToInt32, GetIcon(CNST_CONNECTED), MsgTitre)
        End If
        WriteToLog("(PutInTray): " & MsgTitre & "(" & Origin & ")", False)
        End_Wait()
PutinTray_Exit:
        Exit Sub

PutinTray_Error:
        LastError = Err.Description
        ErrHnd(("UTILS--PutinTray " & LastError))
        Resume PutinTray_Exit

    End Sub
    ''' <summary>
    ''' Returns True when either driver file exists: in the drivers subfolder when OS.dwMajorVersion
    ''' is 5 or more, or directly in System_Directory when it is 4. Any other value, or an error,
    ''' leaves the result False.
    ''' </summary>
    Public Function IsInstalledDriver() As Boolean

        Dim WS As Object
        Dim SysDir As String

        Try

            IsInstalledDriver = False

            WS = CreateObject("Scripting.FileSystemObject")

            SysDir = System_Directory

            If OS.dwMajorVersion >= 5 Then
                If WS.FileExists(SysDir & "\drivers\" & PASSTHRU_DRIVER) Or WS.FileExists(SysDir & "\drivers\" & ALTERNATE_PASSTHRU_DRIVER) Then
                    IsInstalledDriver = True
                End If
            End If

            If OS.dwMajorVersion = 4 Then
                If WS.FileExists(SysDir & "\" & PASSTHRU_DRIVER) Or WS.FileExists(SysDir & "\" & ALTERNATE_PASSTHRU_DRIVER) Then
                    IsInstalledDriver = True
                End If
            End If
        Catch ex As Exception
            ErrHnd("UTILS-InstalledDriver" & Err.Description)
        End Try

    End Function

    Public Sub InitGlobals()

        USER_CAN_ADD_LOCAL_SITES = False
        USER_DONT_UPDATE_TIME = False
        USER_OPEN_ALL_SITES = False
        USER_NORMAL = False
        USER_EMAIL_ONLY = False
        USER_FLOATING_LICENSE = False
        USER_NO_NEWS = False
        USER_VAADA = False

    End Sub
    ''' <summary>
    ''' Scans the Uninstall subkeys under HKEY_LOCAL_MACHINE for entries whose DisplayName matches
    ''' sDisplayName, ignoring case. It returns the name of the one with the highest DisplayVersion,
    ''' or "" if none matches. Any error ends the scan and keeps what was found so far.
    ''' </summary>
    Public Function GetProductCode(ByRef sDisplayName As String) As String

        On Error GoTo ErrorHandler

        Dim iVersion As Integer
        Dim KeyList() As String = Nothing
        Dim i As Short
        Dim reg As RegTools

        GetProductCode = ""

        reg = New RegTools
        reg.hKey = Hkeys.HKEY_LOCAL_MACHINE
        reg.RegistryPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
        reg.GetAllKeys(KeyList)

        For i = 0 To UBound(KeyList)
            reg.RegistryPath = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\" & Trim(KeyList(i))
            If Trim(KeyList(i)) <> "" Then
                If StrComp(reg.GetValueData("DisplayName", ""), sDisplayName, CompareMethod.Text) = 0 Then
                    ' iVersion starts at 0, so a match counts only when its version value is above
                    ' 0. A later match with an equal value doesn't replace an earlier one. For
                    ' example, "1.2.3" (1002003) beats "1.1.9" (1001009).
                    If iVersion < GetValueFromVersion(reg.GetValueData("DisplayVersion", "")) Then
                        GetProductCode = Trim(KeyList(i))
                        iVersion = GetValueFromVersion(reg.GetValueData("DisplayVersion", ""))
                    End If
                End If
            End If
        Next i

GetProductCode_Exit:
        Exit Function

ErrorHandler:
        Resume GetProductCode_Exit

    End Function
    ''' <summary>
    ''' Turns "major.minor.build" into major*1000000 + minor*1000 + build, so "2.5.10" gives
    ''' 2005010. Anything without exactly three numeric parts returns 0. A major part above 2147
    ''' overflows Integer and raises an error.
    ''' </summary>
    Public Function GetValueFromVersion(ByRef sVersion As String) As Integer

        Dim sTab As Object = Split(sVersion, ".")

        If UBound(sTab) <> 2 Then Exit Function
        If IsNumeric(sTab(0)) And IsNumeric(sTab(1)) And IsNumeric(sTab(2)) Then
            GetValueFromVersion = sTab(2) + sTab(1) * 1000 + CInt(sTab(0)) * 1000000
        End If

    End Function
    Public Function GetSysDir() As String

        Try
            ' windir is taken from the machine-level environment, the path is logged, and "" is
            ' returned on error.
            GetSysDir = Environment.GetEnvironmentVariable("windir", EnvironmentVariableTarget.Machine) & "\System32"
            WriteToLog("UTILS-GetSysDir - " & GetSysDir, False)
            Exit Function
        Catch ex As Exception
            GetSysDir = ""
            LastError = Err.Description
            ErrHnd("UTILS-GetSysDir" & LastError)
        End Try

    End Function
    Public Function GetSysDir64() As String

        Try
            ' This builds the SysWow64 path the same way GetSysDir builds System32, returning ""
            ' on error.
            GetSysDir64 = Environment.GetEnvironmentVariable("windir", EnvironmentVariableTarget.Machine) & "\SysWow64"
            WriteToLog("UTILS-GetSysDir64 - " & GetSysDir64, False)
            Exit Function
        Catch ex As Exception
            GetSysDir64 = ""
            LastError = Err.Description
            ErrHnd("UTILS-GetSysDir64" & LastError)
        End Try

    End Function
    ''' <summary>
    ''' An empty TheDate makes EncryptText seed from the current time. Any other value makes it use
    ''' its fixed date string, so the output repeats. The ciphertext comes from LastResult, or
    ''' "ERROR" when EncryptText reports -1.
    ''' </summary>
    Public Function QuickEncrypt(ByRef strClear As String, ByRef TheDate As String) As String

        Dim lRet As Object
        Dim strCipherText As String

        If TheDate = "" Then
            lRet = EncryptText(strClear, "ENCRYPTION-KEY-PLACEHOLDER")
        Else
            lRet = EncryptText(strClear, "ENCRYPTION-KEY-PLACEHOLDER", TheDate)
        End If

        If lRet = -1 Then
            strCipherText = "ERROR"
        Else
            strCipherText = LastResult
        End If

        QuickEncrypt = strCipherText

    End Function
    Public Function QuickDecrypt(ByRef strCipher As String) As String

        Dim lRet As Object
        Dim strClearText As String

        ' Empty input never reaches DecryptText and gives "ERROR". DecryptText uses the same key
        ' string as QuickEncrypt.
        If strCipher <> "" Then
            lRet = DecryptText(strCipher, "ENCRYPTION-KEY-PLACEHOLDER")
        Else
            lRet = -1
        End If

        If lRet = -1 Then
            strClearText = "ERROR"
        Else
            strClearText = LastResult
        End If

        QuickDecrypt = strClearText

    End Function
    ''' <summary>
    ''' Every output byte is written as a NumToHex pair. The output holds a key check, then the seed
    ''' length and seed XORed with the cycling key, then each text character XORed with a byte from
    ''' the Generate walk. The text goes to LastResult, and the return value signals 1 or -1.
    ''' </summary>
    Public Function EncryptText(ByRef strClear As String, ByRef strKey As String, Optional ByRef TheDate As String = "") As String

        Dim iLoop As Short
        Dim b As Object
        Dim strCipher As Object
        Dim lPtr As Object
        Dim lKeyPtr As Object
        Dim lTextAsc As Object
        Dim lKeyAsc As Object
        Dim L As Object

        If strKey = "" Then
            ErrHnd(("Utils-EncryptText " & errKeyMissing.ToString & " Key Missing"))
            EncryptText = -1
            Exit Function
        End If

        If Len(strKey) <= 1 Then
            ErrHnd(("Utils-EncryptText " & errInvalidKeyLength.ToString & " Invalid Key Length"))
            EncryptText = -1
            Exit Function
        End If

        ' The current time makes each encryption of the same text differ. Either seed decrypts,
        ' because DecryptText recovers the seed from the ciphertext.
        If TheDate = "" Then
            L = GetSerial()
        Else
            L = "1913-05-07 07:07"
        End If

        ' These arrays are used from index 1, and index 0 is left unused.
        ReDim lKeyAsc(Len(strKey))

        For iLoop = 1 To Len(strKey)
            lKeyAsc(iLoop) = Asc(Mid(strKey, iLoop, 1))
        Next iLoop

        If Len(strClear) = 0 Then
            ErrHnd(("Utils-EncryptText " & errInvalidSize.ToString & " Text Has Zero Length"))
            EncryptText = -1
            Exit Function
        End If

        ReDim lTextAsc(Len(strClear))

        For iLoop = 1 To Len(strClear)
            lTextAsc(iLoop) = Asc(Mid(strClear, iLoop, 1))
        Next iLoop

        lPtr = 1
        lKeyPtr = 1
        strCipher = ""

        ' This is the key check that DecryptText compares against. A 4-character key yields two
        ' bytes: key(1) Xor key(4) and key(2) Xor key(3).
        For iLoop = 1 To UBound(lKeyAsc) / 2
            strCipher = strCipher & NumToHex(lKeyAsc(iLoop) Xor lKeyAsc(UBound(lKeyAsc) - iLoop + 1))
        Next iLoop

        lPtr = 1
        ' The seed length is XORed with the first key character, which tells DecryptText how many
        ' seed bytes follow.
        strCipher = strCipher & NumToHex(Len(L) Xor lKeyAsc(lPtr))
        lPtr = lPtr + 1

        ' Seed characters are XORed with key characters starting from the second one, and the key
        ' pointer wraps back to 1 at the end of the key.
        For iLoop = 1 To Len(L)
            strCipher = strCipher & NumToHex(lKeyAsc(lPtr) Xor Asc(Mid(L, iLoop, 1)))
            If lPtr = UBound(lKeyAsc) Then
                lPtr = 1
            Else
                lPtr = lPtr + 1
            End If
        Next iLoop

        lPtr = 1
        lKeyPtr = 1

        ' The walk starts at Y = the code of the first key character and X = the code of the first
        ' seed character.
        ReCenter(CDbl(lKeyAsc(lPtr)), Asc(Mid(L, lKeyPtr, 1)))

        lPtr = lPtr + 1
        lKeyPtr = lKeyPtr + 1

        b = False

        ' Odd positions advance the centre with Generate, using the current key code as the radius
        ' and the current seed code as the angle in degrees, and take X. Even positions take Y
        ' from that same centre. The key and seed pointers each wrap at their own length.
        For iLoop = 1 To UBound(lTextAsc)

            If b = False Then
                Generate(CDbl(lKeyAsc(lPtr)), Asc(Mid(L, lKeyPtr, 1)), False)
                strCipher = strCipher & NumToHex(lTextAsc(iLoop) Xor MakeRandom(dblCenterX, 255))
                b = True
            Else
                strCipher = strCipher & NumToHex(lTextAsc(iLoop) Xor MakeRandom(dblCenterY, 255))
                b = False
            End If

            If lPtr = UBound(lKeyAsc) Then
                lPtr = 1
            Else
                lPtr = lPtr + 1
            End If

            If lKeyPtr = Len(L) Then
                lKeyPtr = 1
            Else
                lKeyPtr = lKeyPtr + 1
            End If
        Next iLoop

        ' The ciphertext is passed back through the module-level LastResult, and the return value
        ' only signals success.
        LastResult = strCipher
        EncryptText = 1

    End Function
    ''' <summary>
    ''' Checks the key prefix, recovers the seed, then replays ReCenter and Generate with the same
    ''' key and seed. This regenerates the byte stream EncryptText used, which is then XORed off.
    ''' The plaintext goes to LastResult. The result is -1 on a failed check or any exception.
    ''' </summary>
    Public Function DecryptText(ByRef strCipher As Object, ByRef strKey As Object) As Integer

        Try

            Dim iLoop As Long
            Dim strKeyNumeric() As String
            Dim lPtr As Long
            Dim lKeyPtr As Long
            Dim lCipherAsc() As Integer
            Dim lThis As Long
            Dim lChar As Object
            Dim b As Boolean
            Dim strClear As String
            Dim strResult As String

            strResult = ""

            strCipher = CStr(strCipher)
            strKey = CStr(strKey)
            If Len(strCipher) = 0 Then
                ErrHnd(("Utils-DecryptText " & errCipherTextMissing.ToString & " Cipher Text Missing"))
                DecryptText = -1
                Exit Function
            End If

            If Len(strCipher) < 10 Then
                ErrHnd(("Utils-DecryptText " & errInvalidSize.ToString & " Bad Text Length"))
                DecryptText = -1
                Exit Function
            End If

            If Len(strKey) = 0 Then
                ErrHnd(("Utils-DecryptText " & errKeyMissing.ToString & " Key Missing"))
                DecryptText = -1
                Exit Function
            End If

            If Len(strKey) <= 1 Then
                ErrHnd(("Utils-DecryptText " & errInvalidKeyLength.ToString & " Invalid Key Length"))
                DecryptText = -1
                Exit Function
            End If

            ReDim strKeyNumeric(Len(strKey))

            For iLoop = 1 To Len(strKey)
                strKeyNumeric(iLoop) = Asc(Mid(strKey, iLoop, 1))
            Next iLoop

            ReDim lCipherAsc(Len(strCipher) / 2)

            lKeyPtr = 1

            ' Each two-character hex pair goes through HexToNum into lCipherAsc, starting at index
            ' 1.
            For iLoop = 1 To Len(strCipher) Step 2
                lCipherAsc(lKeyPtr) = HexToNum(Mid(strCipher, iLoop, 2))
                lKeyPtr = lKeyPtr + 1
            Next iLoop

            lKeyPtr = 1

            Dim strTmp As String

            strTmp = ""

            ' The key check is rebuilt exactly as EncryptText builds it. A prefix that doesn't
            ' match is rejected as an invalid key.
            For iLoop = 1 To UBound(strKeyNumeric) / 2
                strTmp = strTmp & NumToHex(strKeyNumeric(iLoop) Xor strKeyNumeric(UBound(strKeyNumeric) - iLoop + 1))
            Next iLoop

            If Left(strCipher, Len(strTmp)) <> strTmp Then
                ErrHnd(("Utils-DecryptText " & errInvalidKey.ToString & " Invalid Key"))
                DecryptText = -1
                Exit Function
            End If

            ' This skips the check bytes. With a 4-character key, strTmp has 4 hex characters, so
            ' the seed length sits at index 3.
            lKeyPtr = Len(strTmp) / 2 + 1
            lPtr = 1

            lChar = lCipherAsc(lKeyPtr) Xor strKeyNumeric(lPtr)

            lKeyPtr = lKeyPtr + 1
            lPtr = lPtr + 1

            strClear = ""

            ' Seed characters are decoded with key characters starting from the second, mirroring
            ' EncryptText.
            For iLoop = 1 To lChar

                strClear = strClear & Chr(lCipherAsc(lKeyPtr) Xor strKeyNumeric(lPtr))

                If lPtr = UBound(strKeyNumeric) Then
                    lPtr = 1
                Else
                    lPtr = lPtr + 1
                End If

                lKeyPtr = lKeyPtr + 1
            Next iLoop

            lPtr = 1
            lThis = 1

            ' The walk restarts from the same centre as in encryption: the first key character and
            ' the first seed character.
            ReCenter(CDbl(strKeyNumeric(lPtr)), Asc(Mid(strClear, lThis, 1)))

            lPtr = lPtr + 1
            lThis = lThis + 1

            b = False

            ' Every byte left after the seed is text, decoded one per pass with the same X/Y
            ' alternation.
            For iLoop = 1 To UBound(lCipherAsc) - lKeyPtr + 1

                If b = False Then
                    Generate(CDbl(strKeyNumeric(lPtr)), Asc(Mid(strClear, lThis, 1)), False)

                    If lCipherAsc(lKeyPtr) = -1 Then
                        strResult = strResult & vbCrLf
                    Else
                        strResult = strResult & Chr(lCipherAsc(lKeyPtr) Xor MakeRandom(dblCenterX, 255))
                    End If

                    b = True
                Else

                    If lCipherAsc(lKeyPtr) = -1 Then
                    Else
                        strResult = strResult & Chr(lCipherAsc(lKeyPtr) Xor MakeRandom(dblCenterY, 255))
                    End If

                    b = False

                End If

                ' The pointers advance exactly as in EncryptText, so the regenerated stream stays
                ' in step with the ciphertext.
                If lPtr = UBound(strKeyNumeric) Then
                    lPtr = 1
                Else
                    lPtr = lPtr + 1
                End If

                If lThis = Len(strClear) Then
                    lThis = 1
                Else
                    lThis = lThis + 1
                End If

                lKeyPtr = lKeyPtr + 1

            Next iLoop

            LastResult = strResult
            DecryptText = 1

        Catch ex As Exception
            ErrHnd("Utils-DecryptText " & Err.Description)
            DecryptText = -1
        End Try

    End Function
End Module
