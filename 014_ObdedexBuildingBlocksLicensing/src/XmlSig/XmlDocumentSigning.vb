Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Xml

Namespace XmlSig
    Public NotInheritable Class XmlDocumentSigning

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True only when the document holds exactly one XML signature and it verifies against the
        ''' key. Without a key nothing verifies.
        ''' </summary>
        Public Shared Function VerifyXmlDocument(document As XmlDocument, key As AsymmetricAlgorithm) As Boolean
            If document Is Nothing Then Throw New ArgumentNullException(NameOf(document))
            If key Is Nothing Then Return False
            Dim signatures = document.GetElementsByTagName("Signature", SignedXml.XmlDsigNamespaceUrl)
            If signatures.Count <> 1 Then Return False
            Dim signature As New SignedXml(document)
            Try
                signature.LoadXml(CType(signatures(0), XmlElement))
                Return signature.CheckSignature(key)
            Catch ex As CryptographicException
                Return False
            End Try
        End Function
    End Class
End Namespace
