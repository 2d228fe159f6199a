' Checks RegToken: RegKeyStatus turns down a key pair it does not accept and clears
' CurrentTokenRegID. CODEC round-trips strings and files, and only the first 8 key characters
' count. EncReadVerify reports an unreadable file through ok.
Imports System.IO
Imports Xunit

Public Class RegTokenTests
    <Fact>
    Public Sub RegKeyStatusRefusesAWrongKeyPair()
        ' Set beforehand so the assert shows the refused check clears it.
        Global.RegToken.RegToken.CurrentTokenRegID = "left over"
        Dim check As New Global.RegToken.RegToken()
        Assert.False(check.RegKeyStatus("AAAAA-BBBBB-CCCCC", "DDDDD-EEEEE-FFFFF", "1234567890"))
        Assert.Equal("", Global.RegToken.RegToken.CurrentTokenRegID)
    End Sub

    <Fact>
    Public Sub KeyedCodecRoundTripsStringsAndFiles()
        Dim secret As String = Global.RegToken.CODEC.EncryptString("<Token>x</Token>", "0x1234567890")
        Assert.NotEqual("<Token>x</Token>", secret)
        ' Both keys share "0x12345678", the only part Left(key, 8) keeps.
        Assert.Equal("<Token>x</Token>", Global.RegToken.CODEC.DecryptString(secret, "0x12345678-other-tail"))
        Assert.NotEqual("<Token>x</Token>", Global.RegToken.CODEC.DecryptString(secret, "0x87654321"))

        Dim tempPath As String = Path.GetTempFileName()
        Try
            Global.RegToken.CODEC.EncWrite(tempPath, "<TokenBackUp/>", "password1")
            Assert.Equal("<TokenBackUp/>", Global.RegToken.CODEC.EncRead(tempPath, "password1"))
            Dim ok As Boolean
            Assert.Equal("<TokenBackUp/>", Global.RegToken.CODEC.EncReadVerify(tempPath, "password1", ok))
            Assert.True(ok)
            ' ok becomes True only after FlushFinalBlock succeeds.
            Global.RegToken.CODEC.EncReadVerify(tempPath, "wrongpass", ok)
            Assert.False(ok)
            ' Not Base64, so FromBase64String throws before ok is set.
            File.WriteAllText(tempPath, "not an encrypted file")
            Global.RegToken.CODEC.EncReadVerify(tempPath, "password1", ok)
            Assert.False(ok)
        Finally
            File.Delete(tempPath)
        End Try
    End Sub
End Class
