Imports System.IO
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports System.Xml.Schema
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports Obdedex.BuildingBlocks.Licensing.XmlSig
Imports Xunit

''' <summary>
''' No key is made here: the licences carry a signature element as the schema asks, signed by no
''' key, so the tests stay behind the licence check.
''' </summary>
Public Class LicenseStoreTests
    Implements IDisposable

    ''' <summary>
    ''' The vendor and application name pick the folders the store reads and the tests clean up.
    ''' </summary>
    Private Const Vendor As String = "ObdedexTest"
    ''' <summary>
    ''' Namespace of the licence elements that the schema validates.
    ''' </summary>
    Private Shared ReadOnly Ns As XNamespace = "http://licenses.example/schema/Licenses/"
    ''' <summary>
    ''' The Signature element must sit in the XML-DSig namespace to match the schema.
    ''' </summary>
    Private Shared ReadOnly Ds As XNamespace = SignedXml.XmlDsigNamespaceUrl
    ''' <summary>
    ''' A new name per test instance keeps this test's folders apart from those of other tests and
    ''' runs.
    ''' </summary>
    Private ReadOnly _appName As String = "LicenseTest-" & Guid.NewGuid().ToString("N")
    Private ReadOnly _tempFiles As New List(Of String)

    ''' <summary>
    ''' Builds a licence with every element the schema needs. The signature has the XML-DSig shape,
    ''' but its digest and signature value are fixed text.
    ''' </summary>
    Private Shared Function UnsignedLicense(identifier As String, scope As String) As XDocument
        Return New XDocument(New XElement(Ns + "PayloadLicense",
            New XElement(Ns + "Identifier", identifier),
            New XElement(Ns + "IssueDate", XmlConvert.ToString(#2020-01-01#, XmlDateTimeSerializationMode.Utc)),
            New XElement(Ns + "Scope", scope),
            New XElement(Ns + "Payload", New XElement(XNamespace.Get("Talbelia.Devices") + "KVStackCalibrationDTO", New XAttribute("Serial", "123456"))),
            New XElement(Ds + "Signature",
                New XElement(Ds + "SignedInfo",
                    New XElement(Ds + "CanonicalizationMethod", New XAttribute("Algorithm", SignedXml.XmlDsigC14NTransformUrl)),
                    New XElement(Ds + "SignatureMethod", New XAttribute("Algorithm", SignedXml.XmlDsigRSASHA1Url)),
                    New XElement(Ds + "Reference", New XAttribute("URI", ""),
                        New XElement(Ds + "DigestMethod", New XAttribute("Algorithm", SignedXml.XmlDsigSHA1Url)),
                        New XElement(Ds + "DigestValue", "AAAA"))),
                New XElement(Ds + "SignatureValue", "AAAA"))))
    End Function

    Private Function TempFile(license As XDocument) As String
        Dim file = Path.Combine(Path.GetTempPath(), "import-" & Guid.NewGuid().ToString("N") & ".license")
        ' Saved without indentation, so no whitespace is added to the document.
        license.Save(file, SaveOptions.DisableFormatting)
        _tempFiles.Add(file)
        Return file
    End Function

    ''' <summary>
    ''' The program's key resource holds no key: then no licence is good.
    ''' </summary>
    <Fact>
    Public Sub NoLicenceVerifiesWithoutThePublicKey()
        ' Saved straight into the user folder with the licence extension, so the store finds it
        ' when it is constructed.
        UnsignedLicense("A", "User").Save(Path.Combine(LicenseStore.GetUserDirectory(_appName, Vendor), "licence" & LicenseStore.LicenseExtension), SaveOptions.DisableFormatting)
        Dim noKey As New XmlDocument()
        ' An empty RSAKeyValue element gives XmlKeyStore no key material.
        noKey.LoadXml("<RSAKeyValue />")

        Using store As New LicenseStore(_appName, New XmlKeyStore(noKey), Vendor)
            Assert.Empty(store.GoodLicenses)
            ' The file is kept as an InvalidLicense that still reports its Identifier "A".
            Assert.Equal("A", Assert.IsType(Of InvalidLicense)(store.BadLicenses.Single()).Identifier)
        End Using
    End Sub

    <Fact>
    Public Sub ImportCopiesByScopeAndRefusesAFileOutsideTheSchema()
        ' Scope "User" sends the copy to the user folder, as the counts below show.
        LicenseStore.Add(TempFile(UnsignedLicense("A", "User")), _appName, Vendor)
        ' This document has only a Scope element, so it lacks required elements and fails schema
        ' validation.
        Dim notALicence = TempFile(New XDocument(New XElement(Ns + "PayloadLicense", New XElement(Ns + "Scope", "User"))))

        Assert.Throws(Of XmlSchemaValidationException)(Sub() LicenseStore.Add(notALicence, _appName, Vendor))
        ' The refused file was not copied: the user folder still holds one file and the machine
        ' folder none.
        Assert.Single(Directory.GetFiles(LicenseStore.GetUserDirectory(_appName, Vendor)))
        Assert.Empty(Directory.GetFiles(LicenseStore.GetMachineDirectory(_appName, Vendor)))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each directory In {LicenseStore.GetMachineDirectory(_appName, Vendor), LicenseStore.GetUserDirectory(_appName, Vendor)}
            IO.Directory.Delete(directory, True)
            ' The vendor folders, once no other test's licences are left in them.
            Dim vendorDirectory = Path.GetDirectoryName(Path.GetDirectoryName(directory))
            ' The vendor folder is two levels up from each store folder; the parent goes first,
            ' then the vendor folder. A non-recursive delete throws IOException on a folder that
            ' is not empty, and the catch swallows it, so a failure on the parent skips the vendor
            ' folder.
            Try
                IO.Directory.Delete(Path.GetDirectoryName(directory))
                IO.Directory.Delete(vendorDirectory)
            Catch ex As IOException
            End Try
        Next
        For Each file In _tempFiles
            ' The temporary import files sit outside the store folders and are removed here.
            IO.File.Delete(file)
        Next
    End Sub
End Class
