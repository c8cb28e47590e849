Imports System.Security.Cryptography
Namespace RSA
''' <summary>
''' The purpose of this class is to functionally support with the classGenerate.exe application
''' so new public keys may be created
''' </summary>
''' <remarks></remarks>
Public Class PublicKeyGenerator
    Public Function GetRSA() As RSACryptoServiceProvider
        Dim CspParams As New CspParameters
        ' Machine key store keeps the container out of the user profile, so no loaded profile is
        ' needed.
        CspParams.Flags = CspProviderFlags.UseMachineKeyStore
        Dim RSA As New RSACryptoServiceProvider(2048, CspParams)

        Return RSA

    End Function

    Public Function MakeKeyPair() As KeyPair

        Dim RSA As System.Security.Cryptography.RSA
        Dim KeyPair As KeyPair
        Dim PublicKey As Key
        Dim PrivateKey As Key

        ' Both keys come from this one instance, so they form a matching pair; each call makes a
        ' new key.
        RSA = GetRSA() 'Get instance of RSA
        PublicKey = New Key
        PrivateKey = New Key
        KeyPair = New KeyPair 'Create new key pair

        KeyPair.PublicKey = PublicKey
        KeyPair.PrivateKey = PrivateKey

        PublicKey.KeyType = Key.KeyTypeEnum.PublicKey
        PrivateKey.KeyType = Key.KeyTypeEnum.PrivateKey

        PublicKey.m_strKey = RSA.ToXmlString(False) 'Get xml for public key
        ' True adds the private parameters to the XML, so this string must stay secret.
        PrivateKey.m_strKey = RSA.ToXmlString(True) 'Get xml for private key
        RSA.Dispose() 'Release the key container

        Return KeyPair

    End Function

End Class
End Namespace
