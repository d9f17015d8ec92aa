Imports System.IO
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports System.Xml.Schema
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports Obdedex.BuildingBlocks.Licensing.XmlSig
Imports Xunit

''' <summary>
''' Licences are signed here with a key made for the test only; the program ships no key, so no
''' real start accepts them (NoLicenceVerifiesWithoutThePublicKey).
''' </summary>
Public Class LicenseStoreTests
    Implements IDisposable

    Private Const Vendor As String = "ObdedexTest"
    Private Shared ReadOnly Ns As XNamespace = "http://licenses.example/schema/Licenses/"
    Private ReadOnly _appName As String = "LicenseTest-" & Guid.NewGuid().ToString("N")
    Private ReadOnly _key As New RSACryptoServiceProvider(1024)
    Private ReadOnly _tempFiles As New List(Of String)

    Private Function TestKeyStore() As KeyStore
        Dim doc As New XmlDocument()
        doc.LoadXml(_key.ToXmlString(False))
        Return New XmlKeyStore(doc)
    End Function

    Private Function SignedLicense(identifier As String, issued As Date, scope As String, Optional tamper As Boolean = False) As XDocument
        Dim license As New XDocument(New XElement(Ns + "PayloadLicense",
            New XElement(Ns + "Identifier", identifier),
            New XElement(Ns + "IssueDate", XmlConvert.ToString(issued, XmlDateTimeSerializationMode.Utc)),
            New XElement(Ns + "Scope", scope),
            New XElement(Ns + "Payload", New XElement(XNamespace.Get("Talbelia.Devices") + "KVStackCalibrationDTO", New XAttribute("Serial", "123456")))))
        Dim xml = license.ToXmlDocument()
        Dim signer As New SignedXml(xml) With {.SigningKey = _key}
        Dim reference As New Reference("")
        reference.AddTransform(New XmlDsigEnvelopedSignatureTransform())
        signer.AddReference(reference)
        signer.ComputeSignature()
        xml.DocumentElement.AppendChild(xml.ImportNode(signer.GetXml(), True))
        Dim signed = XDocument.Parse(xml.OuterXml)
        If tamper Then signed.Descendants(XNamespace.Get("Talbelia.Devices") + "KVStackCalibrationDTO").Single().SetAttributeValue("Serial", "654321")
        Return signed
    End Function

    Private Shared Sub Place(directory As String, name As String, license As XDocument)
        license.Save(Path.Combine(directory, name & LicenseStore.LicenseExtension), SaveOptions.DisableFormatting)
    End Sub

    Private Function TempFile(license As XDocument) As String
        Dim file = Path.Combine(Path.GetTempPath(), "import-" & Guid.NewGuid().ToString("N") & ".license")
        license.Save(file, SaveOptions.DisableFormatting)
        _tempFiles.Add(file)
        Return file
    End Function

    <Fact>
    Public Sub BrokenSignatureIsABadLicence()
        Dim machine = LicenseStore.GetMachineDirectory(_appName, Vendor)
        Place(machine, "intact", SignedLicense("A", #2020-01-01#, "Machine"))
        Place(machine, "broken", SignedLicense("B", #2020-01-01#, "Machine", tamper:=True))

        Using store As New LicenseStore(_appName, TestKeyStore(), Vendor)
            Assert.Equal("A", Assert.IsType(Of PayloadLicense)(store.GoodLicenses.Single()).Identifier)
            Dim bad = Assert.IsType(Of InvalidLicense)(store.BadLicenses.Single())
            Assert.EndsWith("broken.license", bad.FilePath)
            Assert.Equal(2, store.NumberOfLicensesInMachineStore)
        End Using
    End Sub

    <Fact>
    Public Sub LicenceForAnotherScopeIsIgnored()
        Place(LicenseStore.GetMachineDirectory(_appName, Vendor), "user-licence", SignedLicense("A", #2020-01-01#, "User"))

        Using store As New LicenseStore(_appName, TestKeyStore(), Vendor)
            Assert.Empty(store.GoodLicenses)
            Assert.IsType(Of InvalidLicense)(store.BadLicenses.Single())
        End Using
    End Sub

    ''' <summary>
    ''' The program's key resource holds no key: then a correctly signed licence is bad as well.
    ''' </summary>
    <Fact>
    Public Sub NoLicenceVerifiesWithoutThePublicKey()
        Place(LicenseStore.GetUserDirectory(_appName, Vendor), "signed", SignedLicense("A", #2020-01-01#, "User"))
        Dim noKey As New XmlDocument()
        noKey.LoadXml("<RSAKeyValue />")

        Using store As New LicenseStore(_appName, New XmlKeyStore(noKey), Vendor)
            Assert.Empty(store.GoodLicenses)
            Assert.Single(store.BadLicenses)
        End Using
    End Sub

    <Fact>
    Public Sub ImportCopiesByScopeAndRefusesAFileOutsideTheSchema()
        LicenseStore.Add(TempFile(SignedLicense("A", #2020-01-01#, "User")), _appName, Vendor)
        Dim notALicence = TempFile(New XDocument(New XElement(Ns + "PayloadLicense", New XElement(Ns + "Scope", "User"))))

        Assert.Throws(Of XmlSchemaValidationException)(Sub() LicenseStore.Add(notALicence, _appName, Vendor))
        Assert.Single(Directory.GetFiles(LicenseStore.GetUserDirectory(_appName, Vendor)))
        Assert.Empty(Directory.GetFiles(LicenseStore.GetMachineDirectory(_appName, Vendor)))
        Using store As New LicenseStore(_appName, TestKeyStore(), Vendor)
            Assert.Single(store.GoodLicenses)
        End Using
    End Sub

    <Fact>
    Public Sub OnlyTheNewestLicenceOfAnIdentifierIsGood()
        Dim user = LicenseStore.GetUserDirectory(_appName, Vendor)
        Place(user, "old", SignedLicense("A", #2019-01-01#, "User"))
        Place(user, "new", SignedLicense("A", #2021-01-01#, "User"))
        Place(user, "other", SignedLicense("B", #2018-01-01#, "User"))

        Using store As New LicenseStore(_appName, TestKeyStore(), Vendor)
            Assert.Equal({"A", "B"}, store.GoodLicenses.Select(Function(l) l.Identifier).OrderBy(Function(i) i))
            Assert.Equal(#2021-01-01#, store.GoodLicenses.Single(Function(l) l.Identifier = "A").IssueDate.ToUniversalTime().Date)
            Assert.EndsWith("old.license", store.BadLicenses.Single().FilePath)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each directory In {LicenseStore.GetMachineDirectory(_appName, Vendor), LicenseStore.GetUserDirectory(_appName, Vendor)}
            IO.Directory.Delete(directory, True)
            ' The vendor folders, once no other test's licences are left in them.
            Dim vendorDirectory = Path.GetDirectoryName(Path.GetDirectoryName(directory))
            Try
                IO.Directory.Delete(Path.GetDirectoryName(directory))
                IO.Directory.Delete(vendorDirectory)
            Catch ex As IOException
            End Try
        Next
        For Each file In _tempFiles
            IO.File.Delete(file)
        Next
        _key.Dispose()
    End Sub
End Class
