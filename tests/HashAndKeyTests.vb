Imports System.Security.Cryptography
Imports System.Text

Public Class HashAndKeyTests

    <Fact>
    Public Sub FileSHA512HashesExactlyTheFileContent()
        Dim fileName = Path.GetTempFileName()
        Try
            File.WriteAllText(fileName, "abc", Encoding.ASCII)
            ' The expected value is the 64 digest bytes read as UTF-16 text, the form FileSHA512
            ' is compared in.
            Dim expected = New UnicodeEncoding().GetString(SHA512.Create().ComputeHash(Encoding.ASCII.GetBytes("abc")))

            Assert.Equal(expected, New RalriTia.ClassSHA512().FileSHA512(fileName))
            ' Another reader that lets others only read, as a file open elsewhere does.
            Using reader As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read)
                ' The second hash must match while another stream holds the file open for reading.
                Assert.Equal(expected, New RalriTia.ClassSHA512().FileSHA512(fileName))
            End Using
        Finally
            File.Delete(fileName)
        End Try
    End Sub

    <Fact>
    Public Sub MakeKeyPairGivesAMatchingPublicAndPrivateKey()
        Dim pair = New RalriTia.RSA.PublicKeyGenerator().MakeKeyPair()

        Assert.Equal(RalriTia.RSA.Key.KeyTypeEnum.PublicKey, pair.PublicKey.KeyType)
        Assert.Equal(RalriTia.RSA.Key.KeyTypeEnum.PrivateKey, pair.PrivateKey.KeyType)
        ' In RSA XML the private exponent is the D element, so only the private key carries it.
        Assert.DoesNotContain("<D>", pair.PublicKey.m_strKey)
        Assert.Contains("<D>", pair.PrivateKey.m_strKey)

        Dim encrypter As New RSACryptoServiceProvider()
        encrypter.FromXmlString(pair.PublicKey.m_strKey)
        ' The key is 2048 bits long.
        Assert.Equal(2048, encrypter.KeySize)
        Dim decrypter As New RSACryptoServiceProvider()
        decrypter.FromXmlString(pair.PrivateKey.m_strKey)
        Dim secret = Encoding.UTF8.GetBytes("secret")
        ' Encrypting with the public key and decrypting with the private key, both with PKCS#1
        ' v1.5 padding (OAEP off), must give the secret back.
        Assert.Equal(secret, decrypter.Decrypt(encrypter.Encrypt(secret, False), False))
    End Sub

End Class
