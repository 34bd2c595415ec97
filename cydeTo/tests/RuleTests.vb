' The rules the jobs rest on.
Public Class RuleTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so Prepare runs every time, but its Prepared flag
    ''' means the shared globals are set up only once.
    ''' </summary>
    Sub New()
        Prepare()
    End Sub

    <Fact>
    Sub ScanUserTypeReadsTheCharactersFromTheRight()
        ' ScanUserType reads the global gl_UserType and sets the USER_* flags, so each new string
        ' must be assigned before the call that scans it.
        gl_UserType = "1000012"
        ScanUserType()
        Assert.Equal({True, True, True, False, False}, {USER_NORMAL, USER_NO_COMMON_SITES, USER_DONT_UPDATE_TIME, USER_CAN_ADD_LOCAL_SITES, USER_GUR})
        gl_UserType = "0021159"
        ScanUserType()
        Assert.Equal({True, True, True, True, True, False, False}, {USER_BELZ, USER_STANDARD_PORTAL, USER_CAN_ADD_LOCAL_SITES, USER_FLOATING_LICENSE, USER_OPEN_ALL_SITES, USER_NO_COMMON_SITES, USER_NO_NEWS})
        gl_UserType = "0000007"
        ScanUserType()
        Assert.Equal({True, True, False}, {USER_GUR, USER_NO_COMMON_SITES, IS_USER_INACTIVE})
    End Sub

    <Fact>
    Sub CheckIfValidIPWantsFourPartsBelow256()
        ' 255 is accepted as the upper bound of a part, while 256, three parts or a non-numeric
        ' part are each rejected.
        Assert.True(CheckIfValidIP("198.51.100.255"))
        Assert.False(CheckIfValidIP("198.51.100.256"))
        Assert.False(CheckIfValidIP("198.51.100"))
        Assert.False(CheckIfValidIP("198.51.x.1"))
    End Sub

    <Fact>
    Sub QuickEncryptRoundTripsAndErrorsGiveERROR()
        ' Both an empty key and the key "x" round-trip, according to the following asserts.
        Dim Cipher As String = QuickEncrypt("www.site.example", "")
        Assert.NotEqual("www.site.example", Cipher)
        Assert.Equal("www.site.example", QuickDecrypt(Cipher))
        Assert.Equal("www.site.example", QuickDecrypt(QuickEncrypt("www.site.example", "x")))
        ' Bad input gives the literal "ERROR" instead of an exception: empty text, a 16-character
        ' string of zeros, a cipher cut to 30 characters, and encrypting an empty string.
        Assert.Equal("ERROR", QuickDecrypt(""))
        Assert.Equal("ERROR", QuickDecrypt("0000000000000000"))
        Assert.Equal("ERROR", QuickDecrypt(Left(Cipher, 30)))
        Assert.Equal("ERROR", QuickEncrypt("", ""))
    End Sub

    <Fact>
    Sub PsEncryptGivesTheIVThenTheCipherOfTheKey()
        ' The output is decoded independently here. The key is the MD5 hash of the ASCII key
        ' bytes, the first 8 decoded bytes are the IV, and the rest is the cipher decrypted with
        ' the provider's default mode and padding.
        Dim Data() As Byte = Convert.FromBase64String(psEncrypt("plain text", "a key"))
        Dim Des As New System.Security.Cryptography.TripleDESCryptoServiceProvider
        Des.Key = New System.Security.Cryptography.MD5CryptoServiceProvider().ComputeHash(System.Text.Encoding.ASCII.GetBytes("a key"))
        Des.IV = Data.Take(8).ToArray()
        Assert.Equal("plain text", System.Text.Encoding.ASCII.GetString(Des.CreateDecryptor().TransformFinalBlock(Data, 8, Data.Length - 8)))
    End Sub

    <Fact>
    Sub RegistryHdlEncryptRoundTrips()
        ' The expected output for "demo" is fixed, with two output characters for each input
        ' character.
        Assert.Equal("'%'&'.'0", RegistryHdl.Encrypt("demo"))
        Assert.Equal("demo 123", RegistryHdl.Decrypt(RegistryHdl.Encrypt("demo 123")))
        ' Text that starts with a space comes back from Decrypt with the space dropped and
        ' otherwise unchanged.
        Assert.Equal("plain", RegistryHdl.Decrypt(" plain"))
    End Sub

    <Fact>
    Sub RegToolsKeepsStringAndBinaryValuesThroughRegAPI()
        ' The test writes under HKEY_LOCAL_MACHINE and removes everything it made, so values must
        ' be deleted before their keys and Tests last.
        Dim Reg As New RegTools
        Reg.hKey = Hkeys.HKEY_LOCAL_MACHINE
        Reg.RegistryPath = "Software\cydeTo\Tests"
        Assert.True(Reg.SetValueData("Text", "ab c"))
        Assert.Equal("ab c", Reg.GetValueData("Text", "none"))
        Assert.True(Reg.SetBinValueData("Bin", 513))
        Assert.Equal(513, Reg.GetBinValueData("Bin", -1))
        Assert.Equal("none", Reg.GetValueData("Missing", "none"))
        ' Result keeps the status of the last registry call, so a missing value returns the
        ' default and leaves a non-success code.
        Assert.NotEqual(ERROR_SUCCESS, Reg.Result)
        Dim Values(,) As String = Nothing
        Assert.True(Reg.GetAllSubKeys(Values))
        ' Text and Bin give an upper bound of 2; the zero-length binary value written next through
        ' the .NET API raises it to 3, so empty values are listed too.
        Assert.Equal(2, UBound(Values, 2))
        Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\cydeTo\Tests", "Empty", New Byte() {}, Microsoft.Win32.RegistryValueKind.Binary)
        Assert.True(Reg.GetAllSubKeys(Values))
        Assert.Equal(3, UBound(Values, 2))
        Assert.True(Reg.DeleteSubKey("Text"))
        Assert.False(Reg.DeleteSubKey("Text"))
        Reg.RegistryPath = "Software\cydeTo\Tests\Product"
        Assert.True(Reg.SetValueData("DisplayName", "A Product"))
        Reg.RegistryPath = "Software\cydeTo\Tests"
        ' GetAKey finds the subkey whose DisplayName matches, and the name is compared after
        ' trimming and lowercasing.
        Assert.Equal("product", LCase(Trim(Reg.GetAKey("A Product"))))
        Reg.RegistryPath = "Software\cydeTo\Tests\Product"
        Assert.True(Reg.DeleteSubKey("DisplayName"))
        Reg.RegistryPath = "Software\cydeTo\Tests"
        Assert.True(Reg.DeleteKey("Product"))
        Reg.RegistryPath = "Software\cydeTo"
        Assert.True(Reg.DeleteKey("Tests"))
    End Sub

    <Fact>
    Sub IsInStopsAtTheEndMarker()
        ' Values after -9999 are never searched, so 7 in the last case is not found.
        Assert.True(IsIn(4, 1, 4, 5, -9999))
        Assert.False(IsIn(2, 1, 4, 5, -9999))
        Assert.False(IsIn(7, 1, -9999, 7))
    End Sub

    <Fact>
    Sub ServerFilteringValuesFollowTheModeAndTheISP()
        ' SF and UseISP are stored as "0" first so that InitServerFiltering reads known settings.
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "SF", "0")
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "UseISP", "0")
        InitServerFiltering(1, "198.51.100.9")
        Assert.Equal("http://198.51.100.9:8080/a.php", SERVERFILTERING_PAGEa)
        Assert.False(SERVER_FILTERING_MODE)
        SetServerFilteringValues(3)
        Assert.Equal("KZV", SERVERFILTERING_TITLE)
        Assert.Equal(3, SELECTED_ISP)
        ' ISP 9 gives the same title as ISP 3, while SELECTED_ISP still records 9.
        SetServerFilteringValues(9)
        Assert.Equal("KZV", SERVERFILTERING_TITLE)
        Assert.Equal(9, SELECTED_ISP)
    End Sub

    <Fact>
    Sub SetLanguageTakesTheStoredLanguageOverTheLocale()
        ' SetLanguage reads OS, so the major version is set before the call.
        OS.dwMajorVersion = 6
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Language", "")
        SetLanguage()
        Assert.Equal("EN", TheLanguage)
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Language", "HE")
        SetLanguage()
        Assert.Equal("HE", TheLanguage)
        ' The setting and TheLanguage are restored because the other tests share these globals and
        ' the registry.
        RegistryHdl.VxdSaveSetting("Software\", "cydeTo", "Language", "")
        TheLanguage = "EN"
    End Sub
End Class
