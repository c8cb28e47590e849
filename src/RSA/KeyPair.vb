' Groups a public and a private Key in one object. Both start as Nothing and are set
' independently, with no check that they belong together.
Namespace RSA
Public Class KeyPair

    Private m_objPublicKey As Key
    Private m_objPrivateKey As Key

    Public Property PublicKey() As Key
        Get
            Return m_objPublicKey
        End Get
        Set(ByVal Value As Key)
            m_objPublicKey = Value
        End Set
    End Property
    Public Property PrivateKey() As Key
        Get
            Return m_objPrivateKey
        End Get
        Set(ByVal Value As Key)
            m_objPrivateKey = Value
        End Set
    End Property
End Class
End Namespace
