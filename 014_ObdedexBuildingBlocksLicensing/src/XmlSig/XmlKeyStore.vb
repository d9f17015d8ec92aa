Imports System.Security.Cryptography
Imports System.Xml

Namespace XmlSig
    ''' <summary>
    ''' The public key from the first RSAKeyValue element of an XML document (Modulus and Exponent).
    ''' A document without one gives no key.
    ''' </summary>
    Public Class XmlKeyStore
        Inherits KeyStore

        Private ReadOnly _provider As RSACryptoServiceProvider

        Public Sub New(document As XmlDocument)
            If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
            Dim keyValue = document.GetElementsByTagName("RSAKeyValue").OfType(Of XmlElement)().FirstOrDefault()
            If keyValue Is Nothing OrElse keyValue("Modulus") Is Nothing OrElse keyValue("Exponent") Is Nothing Then Return
            _provider = New RSACryptoServiceProvider()
            _provider.FromXmlString(keyValue.OuterXml)
        End Sub

        Public Overrides ReadOnly Property CryptoServiceProvider As AsymmetricAlgorithm
            Get
                Return _provider
            End Get
        End Property
    End Class
End Namespace
