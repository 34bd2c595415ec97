''' <summary>
''' Provides registry read, write and delete wrappers around the shared mRegTool object, each
''' joining path and key into mRegTool.RegistryPath before making one mRegTool call, so whatever
''' each call sets persists into later calls. Errors go to ErrHnd with the module prefix instead of
''' being thrown. Encrypt and Decrypt form a pair that turns each character into two printable
''' characters and back.
''' </summary>
Module RegistryHdl


    Private Const MODULE_ As String = "RegistryHdl-"

    Public Function VxdGetSetting(ByRef PATH As String, _
                                  ByRef RegistryKey As String, _
                                  ByRef RegistryString As String) As String
        On Error GoTo ErrHnd


        ' Only this exact path and key pair forces HKEY_LOCAL_MACHINE; any other pair keeps
        ' whichever hKey an earlier call left on mRegTool.
        If PATH = "Software\" And RegistryKey = "cydeTo" Then
            mRegTool.hKey = Hkeys.HKEY_LOCAL_MACHINE
        End If



        mRegTool.RegistryPath = PATH & RegistryKey
        VxdGetSetting = mRegTool.GetValueData(RegistryString, "")
Exit_Function:
        Exit Function
ErrHnd:
        Call ErrHnd(MODULE_ & "VxdGetSetting - " & Err.Description)
        Resume Exit_Function
    End Function

    Public Function VxdGetBinSetting(ByRef PATH As String, _
                                     ByRef RegistryKey As String, _
                                     ByRef RegistryString As String) As Object
        On Error GoTo ErrHnd
        If PATH = "Software\" And RegistryKey = "cydeTo" Then
            mRegTool.hKey = Hkeys.HKEY_LOCAL_MACHINE
        End If

        mRegTool.RegistryPath = PATH & RegistryKey
        VxdGetBinSetting = mRegTool.GetBinValueData(RegistryString, "")

Exit_Function:
        Exit Function
ErrHnd:
        Call ErrHnd(MODULE_ & "VxdGetBinSetting " & Err.Description)
        Resume Exit_Function
    End Function

    Public Function VxdSaveBinSetting(ByRef PATH As String, _
                                      ByRef RegistryKey As String, _
                                      ByRef RegistrySubKey As String, _
                                      ByRef RegistryValue As Long, Optional ByVal MainKey As String = "") As Object
        On Error GoTo ErrHnd

        If PATH = "Software\" And RegistryKey = "cydeTo" Then
            mRegTool.hKey = Hkeys.HKEY_LOCAL_MACHINE
        End If

        ' MainKey is applied after the HKEY_LOCAL_MACHINE check, so a numeric MainKey overrides
        ' it, while a non-numeric one makes CInt raise and skips the save.
        If MainKey <> "" Then
            mRegTool.hKey = CInt(MainKey)
        End If

        mRegTool.RegistryPath = PATH & RegistryKey
        VxdSaveBinSetting = mRegTool.SetBinValueData(RegistrySubKey, RegistryValue)

Exit_Function:
        Exit Function
ErrHnd:
        Call ErrHnd(MODULE_ & "VxdSaveBinSetting " & Err.Description)
        Resume Exit_Function
    End Function

    Public Function VxdSaveSetting(ByRef PATH As String, _
                                   ByRef RegistryKey As String, _
                                   ByRef RegistrySubKey As String, _
                                   ByRef RegistryValue As String) As Boolean
        Try
            If PATH = "Software\" And RegistryKey = "cydeTo" Then
                mRegTool.hKey = Hkeys.HKEY_LOCAL_MACHINE
            End If

            mRegTool.RegistryPath = PATH & RegistryKey
            VxdSaveSetting = mRegTool.SetValueData(RegistrySubKey, RegistryValue)
            ' SetValueData's result is overwritten here, so callers get True whenever no exception
            ' occurs and False only from the Catch.
            Return True
        Catch ex As Exception
            Call ErrHnd(MODULE_ & "VxdSaveSetting " & Err.Description)
            Return False
        End Try
    End Function

    Public Sub VxdDeleteSetting(ByRef PATH As String, _
                                ByRef RegistryKey As String, _
                                ByRef RegistrySubKey As String)
        On Error GoTo ErrHnd

        ' No hKey is set here, so the delete runs under the hive left by the last read or save.
        mRegTool.RegistryPath = PATH & RegistryKey
        mRegTool.DeleteSubKey(RegistrySubKey)

Exit_Sub:
        Exit Sub
ErrHnd:
        Call ErrHnd(MODULE_ & "VxdDeleteSetting " & Err.Description)
        Resume Exit_Sub
    End Sub

    Public Sub VxdDeleteKey(ByRef PATH As String, _
                            ByRef RegistryKey As String, _
                            ByVal TheKey As String)
        On Error GoTo ErrHnd

        mRegTool.RegistryPath = PATH & RegistryKey
        mRegTool.DeleteKey(TheKey)
Exit_Sub:
        Exit Sub
ErrHnd:
        Call ErrHnd(MODULE_ & "VxdDeleteSetting " & Err.Description)
        Resume Exit_Sub
    End Sub

    Public Function Encrypt(ByRef TheString As String) As String

        Dim i As Short
        Dim j As Short, Last As String, Temp2 As String

        On Error GoTo NoStringPassed

        ' Each input character becomes exactly two output characters, so the buffer is twice the
        ' input length and is filled by position j.
        Encrypt = Space(Len(TheString) * 2)
        j = 1
        For i = 1 To Len(TheString)
            Debug.Print(Asc(Mid(TheString, i, 1)))
            ' The first hex digit of the character code, taken as a value from 0 to 15 and offset
            ' from "!", gives the first output character; "A" is 65, hex 41, so 4 gives "%" and 1
            ' gives a double quote.
            Last = UCase(Left(Hex(Asc(Mid(TheString, i, 1))), 1))
            If Asc(Last) > Asc("9") Then Last = Asc(Last) - Asc("A") + 10
            Mid(Encrypt, j, 1) = Chr(Asc("!") + Last)
            j = j + 1
            Temp2 = UCase(Right(Hex(Asc(Mid(TheString, i, 1))), 1))
            If Asc(Temp2) > Asc("9") Then Temp2 = Asc(Temp2) - Asc("A") + 10
            Mid(Encrypt, j, 1) = Chr(Asc("!") + Temp2)
            j = j + 1

        Next

ProgramExit:    'Jump here if no string was passed in.
        Exit Function

' On error, the input is returned with a leading space, which Decrypt recognizes and strips
' instead of decoding.
NoStringPassed:
        Encrypt = " " & TheString
        Call Utils.ErrHnd(TheString)

        Resume ProgramExit

    End Function


    Public Function Decrypt(ByRef TheString As String) As String

        Dim Hi As Short, Lo As Short, i As Short, j As Short


        On Error GoTo CantDecrypt


        Decrypt = Space(Len(TheString))
        If Left(TheString, 1) = " " Then Decrypt = Right(TheString, Len(TheString) - 1) : Exit Function
        j = 1

        For i = 1 To Len(TheString) Step 2
            ' Each pair reverses Encrypt: for "%" and a double quote, Hi is 16 * 4 = 64 and Lo is
            ' 1, giving character 65, "A".
            Hi = 16 * (Asc(Mid(TheString, i, 1)) - Asc("!"))
            Lo = (Asc(Mid(TheString, i + 1, 1)) - Asc("!"))
            Mid(Decrypt, j, 1) = Chr(Hi + Lo)
            j = j + 1
        Next

        ' The buffer has twice as many slots as decoded characters, so Trim drops the unused
        ' trailing spaces, along with any leading or trailing spaces of the original text.
        Decrypt = Trim(Decrypt)
ProgramExit:
        Exit Function

CantDecrypt:
        LastError = Err.Description
        Call ErrHnd(MODULE_ & "Decrypt - " & LastError)
        Resume ProgramExit
    End Function

End Module
