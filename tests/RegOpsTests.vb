<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' modRegOps: the program's own encoding, the registry and the trial.
Public Class RegOpsTests

    ''' <summary>
    ''' Checks a round trip with no key and with the key "site", that err is empty on success, and
    ''' that decoding with another key doesn't return the data.
    ''' </summary>
    <Fact>
    Public Sub EncryptThenDecryptGivesTheDataBack()
        Dim err As String = Nothing
        Dim plain As String = "Hello, wörld <Name> 123"
        Dim noKey As String = Encrypt(plain)
        Assert.NotEqual(plain, noKey)
        Assert.Equal(plain, Decrypt(noKey))
        Dim keyed As String = Encrypt(plain, String.Empty, "site", err)
        Assert.Equal(String.Empty, err)
        Assert.Equal(plain, Decrypt(keyed, String.Empty, "site", err))
        Assert.Equal(String.Empty, err)
        ' Another key does not give the data.
        Assert.NotEqual(plain, Decrypt(keyed, String.Empty, "other"))
    End Sub

    <Fact>
    Public Sub DecryptOfTextNotInTheEncodingGivesItBackAndSaysWhy()
        Dim err As String = Nothing
        ' The text lacks the mark that Encrypt puts in front, so Decrypt returns it as it is and
        ' err is filled in.
        Assert.Equal("just plain text", Decrypt("just plain text", String.Empty, String.Empty, err))
        Assert.NotEqual(String.Empty, err)
    End Sub

    <Fact>
    Public Sub UpdateKeyThenGetKeyValueRoundTrip()
        Dim value As String = Nothing
        ' A new GUID subkey under the current user keeps each run's values apart.
        Dim subKey As String = "Software\SimTests\" & Guid.NewGuid().ToString("N")
        Assert.True(UpdateKey(Registry.CurrentUser, subKey, "Value", "stored"))
        Assert.True(GetKeyValue(Registry.CurrentUser, subKey, "Value", value))
        Assert.Equal("stored", value)
        ' A missing value and a missing subkey must both give False.
        Assert.False(GetKeyValue(Registry.CurrentUser, subKey, "Missing", value))
        Assert.False(GetKeyValue(Registry.CurrentUser, subKey & "\none", "Value", value))
    End Sub

    ''' <summary>
    ''' Expects today's day number as the install day and all 30 days left. A second call must keep
    ''' that day, so GetKeyID, built from the computer name and the install day, must give the same
    ''' result.
    ''' </summary>
    <Fact>
    Public Sub GetRegDataStartsTheTrialAndKeepsTheInstallDay()
        GetRegData()
        ' Date.Today is midnight, so ToOADate is already whole, and CInt gives the same day number
        ' that GetRegData computes.
        Dim today As String = CStr(CInt(Date.Today.ToOADate()))
        Assert.Equal(today, gsJInstallDay)
        Assert.Equal(30, giDaysLeft)
        Assert.True(gbTrialPeriod)
        Assert.False(gbRegValid)
        Assert.NotEqual(String.Empty, gsComputerName)
        Dim keyID As String = GetKeyID()
        GetRegData()
        Assert.Equal(today, gsJInstallDay)
        Assert.Equal(keyID, GetKeyID())
    End Sub

    <Fact>
    Public Sub CompressThenDecompressGivesTheTextBack()
        Dim text As String = "aaaaabbbbcccdde the quick brown fox jumps over the lazy dog"
        Dim comp As New clsCompress()
        ' The text mixes letter runs with plain words, and Decompress with the same password must
        ' return it unchanged.
        comp.Compress(text, "pass")
        Assert.Equal(text, comp.Decompress("pass"))
    End Sub

End Class
