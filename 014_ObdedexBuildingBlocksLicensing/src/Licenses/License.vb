Imports System.Globalization
Imports System.Xml

Namespace Licenses
    ''' <summary>
    ''' A license file whose signature was checked. Identifier, IssueDate and Scope are read from the
    ''' license document.
    ''' </summary>
    Public Class License
        ''' <summary>
        ''' Values are looked up only in this namespace.
        ''' </summary>
        Friend Shared ReadOnly LicensesNamespace As XNamespace = "http://licenses.example/schema/Licenses/"

        Private ReadOnly _licenseBaseInformation As XDocument

        Public Sub New(filePath As String, licenseBaseInformation As XDocument)
            Me.FilePath = filePath
            _licenseBaseInformation = licenseBaseInformation
        End Sub

        ''' <summary>
        ''' Writable so that LicenseRenamer can point it at the moved file.
        ''' </summary>
        Public Property FilePath As String

        Public ReadOnly Property LicenseBaseInformation As XDocument
            Get
                Return _licenseBaseInformation
            End Get
        End Property

        Public Overridable ReadOnly Property IsValid As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Searches all descendants, not just children, and takes the first match in document
        ''' order. It gives Nothing when the document or the element is missing.
        ''' </summary>
        Protected Function ReadValue(name As String) As String
            Dim element = _licenseBaseInformation?.Descendants(LicensesNamespace + name).FirstOrDefault()
            Return element?.Value
        End Function

        Public ReadOnly Property Identifier As String
            Get
                Return ReadValue("Identifier")
            End Get
        End Property

        Public ReadOnly Property IssueDate As Date
            Get
                Dim value = ReadValue("IssueDate")
                ' A missing IssueDate gives Date.MinValue; a present but malformed one makes
                ' XmlConvert throw FormatException.
                If value Is Nothing Then Return Date.MinValue
                ' RoundtripKind keeps the zone: a value ending in Z yields Kind Utc, and one
                ' without a zone yields Kind Unspecified.
                Return XmlConvert.ToDateTime(value, XmlDateTimeSerializationMode.RoundtripKind)
            End Get
        End Property

        Public ReadOnly Property ValidityScope As ValidityScope
            Get
                Dim scope As ValidityScope
                ' TryParse is case-sensitive and also accepts numbers, so "User" and "2" both give
                ' User. A missing or unmatched value gives Unknown.
                If [Enum].TryParse(ReadValue("Scope"), scope) Then Return scope
                Return ValidityScope.Unknown
            End Get
        End Property

        Public Overrides Function ToString() As String
            Return String.Format(CultureInfo.InvariantCulture, "{0} {1} ({2})", [GetType]().Name, Identifier, FilePath)
        End Function
    End Class
End Namespace
