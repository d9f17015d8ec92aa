Namespace Licenses
    ''' <summary>
    ''' A license that carries one XML payload (for example a calibration) in its Payload element.
    ''' </summary>
    Public Class PayloadLicense
        Inherits License

        Public Sub New(filePath As String, licenseBaseInformation As XDocument)
            MyBase.New(filePath, licenseBaseInformation)
        End Sub

        Public ReadOnly Property XmlPayload As XElement
            Get
                Return LicenseBaseInformation.Descendants(LicensesNamespace + "Payload").Elements().FirstOrDefault()
            End Get
        End Property

        ''' <summary>
        ''' A description of the payload set by whoever reads it; the license file is renamed after
        ''' it (LicenseRenamer).
        ''' </summary>
        Public Property AdditionalDescriptionCallback As String
    End Class
End Namespace
