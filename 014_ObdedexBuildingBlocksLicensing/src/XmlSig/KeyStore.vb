Imports System.Security.Cryptography

Namespace XmlSig
    ''' <summary>
    ''' Holds the public key license signatures are checked against. Nothing when there is none;
    ''' then no signature verifies.
    ''' </summary>
    Public MustInherit Class KeyStore
        Public MustOverride ReadOnly Property CryptoServiceProvider As AsymmetricAlgorithm
    End Class
End Namespace
