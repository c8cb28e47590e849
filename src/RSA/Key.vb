Namespace RSA
''' <summary>
''' One key of a KeyPair: its type and its XML, as RSA.ToXmlString gives it.
''' </summary>
Public Class Key

    Public Enum KeyTypeEnum
        PublicKey
        PrivateKey
    End Enum

    Public KeyType As KeyTypeEnum
    Public m_strKey As String

End Class
End Namespace
