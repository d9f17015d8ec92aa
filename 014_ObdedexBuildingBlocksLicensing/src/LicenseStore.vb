' Manages license files for one application, kept in a per-user and a per-machine folder under the
' vendor's Licenses directory. The shared Add method schema-checks a license file or list and
' copies each license into the folder named by its Scope. An instance loads both folders lazily on
' first access to a collection property. It splits the result into all, good and bad collections
' and reloads whenever a FileSystemWatcher reports a change. Loading runs under a lock shared by
' every store with the same application name, so rebuilds and count queries never interleave.
Imports System.Collections.ObjectModel
Imports System.Diagnostics.CodeAnalysis
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml
Imports System.Xml.Schema
Imports Obdedex.BuildingBlocks.Licensing.Licenses
Imports Obdedex.BuildingBlocks.Licensing.XmlSig
Imports <xmlns="http://licenses.example/schema/Licenses/">

Public Class LicenseStore
	Implements IDisposable

	Private Const PathPartLicenses As String = "Licenses"
	Public Const LicenseExtension As String = ".license"
	Private Const SchemaRessourceName As String = "Obdedex.BuildingBlocks.Licensing.LicenseSchema.xsd"
	Private Const SchemaSigRessourceName As String = "Obdedex.BuildingBlocks.Licensing.xmldsig-core-schema.xsd"

	''' <summary>
	''' Supplies the CryptoServiceProvider used to check each loaded license's XML signature.
	''' </summary>
	Private ReadOnly _keyStore As KeyStore
	Private ReadOnly _applicationName As String
	Private ReadOnly _vendorName As String
	''' <summary>
	''' Created once and then only cleared and refilled, so the read-only wrapper built around it in
	''' Licenses keeps showing the current contents after every reload.
	''' </summary>
	Private _licenses As LicenseCollection
	''' <summary>
	''' Built lazily by the Licenses getter, not by PopulateLicenses.
	''' </summary>
	Private _readonlyLicenses As ReadOnlyLicenseCollection
	Private _goodLicenses As LicenseCollection
	''' <summary>
	''' Created together with _goodLicenses by InitCollection, so a wrapper handed out earlier stays
	''' attached to the refilled list.
	''' </summary>
	Private _readonlyGoodLicenses As ReadOnlyLicenseCollection
	Private _badLicenses As LicenseCollection
	Private _readonlyBadLicenses As ReadOnlyLicenseCollection
	''' <summary>
	''' Declared WithEvents so the Handles clause of _fileSystemWatcher_OnChange binds to it once it
	''' is assigned.
	''' </summary>
	Private WithEvents _watcherUser As FileSystemWatcher
	Private WithEvents _watcherMachine As FileSystemWatcher
	Private _disposedValue As Boolean

	''' <summary>
	''' Maps a sanitized application name to one lock object, so separate store instances for the
	''' same application serialize their reloads against each other.
	''' </summary>
	Private Shared ReadOnly Lock As New Dictionary(Of String, Object)
	Private Shared ReadOnly Logger As New Obdedex.LogWrapper.Logger("LicenseStore")

	Public ReadOnly Property ApplicationName As String
		Get
			Return _applicationName
		End Get
	End Property

	Public ReadOnly Property VendorName As String
		Get
			Return _vendorName
		End Get
	End Property

	Public ReadOnly Property GoodLicenses As ReadOnlyLicenseCollection
		Get
			' The first access triggers a full load of both folders, which also starts the
			' watchers.
			If _goodLicenses Is Nothing Then
				PopulateLicenses()
			End If
			Return _readonlyGoodLicenses
		End Get
	End Property

	Public ReadOnly Property BadLicenses As ReadOnlyLicenseCollection
		Get
			If _badLicenses Is Nothing Then
				PopulateLicenses()
			End If
			Return _readonlyBadLicenses
		End Get
	End Property

	Public ReadOnly Property Licenses As ReadOnlyLicenseCollection
		Get
			' PopulateLicenses is only called here when the wrapper is missing; afterwards,
			' reloads come from the watchers.
			If _readonlyLicenses Is Nothing Then
				PopulateLicenses()
				_readonlyLicenses = New ReadOnlyLicenseCollection(_licenses)
			End If
			Return _readonlyLicenses
		End Get
	End Property

	Public ReadOnly Property NumberOfLicensesInMachineStore As Integer
		Get
			' Reading Licenses may call PopulateLicenses, which takes this same lock again on this
			' thread; SyncLock is reentrant, so this nesting does not block.
			SyncLock AppLock
				Return Licenses.Where(Function(l) l.ValidityScope = ValidityScope.Machine).Count()
			End SyncLock
		End Get
	End Property

	Public ReadOnly Property NumberOfLicensesInUserStore As Integer
		Get
			SyncLock AppLock
				Return Licenses.Where(Function(l) l.ValidityScope = ValidityScope.User).Count()
			End SyncLock
		End Get
	End Property

	Private ReadOnly Property AppLock As Object
		Get
			Return Lock(_applicationName)
		End Get
	End Property

	Public Sub New(appName As String, keyStore As KeyStore, Optional vendorName As String = "Obdedex")
		' appName rejects only null or empty, while vendorName also rejects whitespace-only text.
		If String.IsNullOrEmpty(appName) Then
			Throw New ArgumentNullException("appName")
		End If
		If keyStore Is Nothing Then
			Throw New ArgumentNullException("keyStore")
		End If
		If String.IsNullOrWhiteSpace(vendorName) Then
			Throw New ArgumentNullException("vendorName")
		End If
		' The sanitized name is used both for the folder paths and as the key into the shared Lock
		' dictionary.
		_applicationName = MakeSafeForFileSystem(appName)
		_keyStore = keyStore
		_vendorName = vendorName
		' Registers the lock before any property can reach AppLock, which would otherwise fail on
		' a missing key.
		InitLock()
	End Sub

	Private Sub InitLock()
		If Not Lock.ContainsKey(_applicationName) Then
			Lock.Add(_applicationName, New Object())
		End If
	End Sub

	Public Shared Sub Add(licenseFileName As String, applicationName As String, vendorName As String)
		If String.IsNullOrEmpty(licenseFileName) Then
			Throw New ArgumentNullException("licenseFileName")
		End If
		If String.IsNullOrWhiteSpace(applicationName) Then
			Throw New ArgumentNullException("applicationName")
		End If
		If Not File.Exists(licenseFileName) Then
			Throw New ArgumentException(My.Resources.FileDoesnotExist + licenseFileName)
		End If
		Dim xml As XDocument = XDocument.Load(licenseFileName)
		' Schema validation runs before anything is copied. Add never checks the signature; that
		' happens only when a store loads the folders.
		VerifyFile(xml)
		' A LicenseList root holds several licenses, each routed to its own folder; any other root
		' is treated as a single license.
		If xml.Root.Name = "{http://licenses.example/schema/Licenses/}LicenseList" Then
			HandleLicenseList(xml, applicationName, vendorName)
			Return
		End If
		HandleSingleLicense(licenseFileName, xml, applicationName, vendorName)
	End Sub

	Private Shared Sub InitCollection(ByRef collection As LicenseCollection, ByRef readonlyCollection As ReadOnlyLicenseCollection)
		If collection Is Nothing Then
			collection = New LicenseCollection()
			readonlyCollection = New ReadOnlyLicenseCollection(collection)
		End If
	End Sub

	Private Shared Sub HandleLicenseList(xml As XDocument, appName As String, vendorName As String)
		For Each element As XElement In xml.<LicenseList>.Elements()
			' CopyTo needs a file path, so each child element is written to a temporary file
			' first. The temporary file's base name also becomes the name of the installed file.
			Dim tempFile As String = Path.GetTempFileName()
			Try
				element.Save(tempFile)
				HandleSingleLicense(tempFile, New XDocument(element), appName, vendorName)
			Finally
				' Runs even when HandleSingleLicense throws, so no temporary file is left behind.
				File.Delete(tempFile)
			End Try
		Next
	End Sub

	Private Shared Sub HandleSingleLicense(licenseFileName As String, xml As XDocument, appName As String, vendorName As String)
		' First() throws if the document has no Scope element. The text must exactly match the
		' enum name Machine or User; any other value ends in LicenseTypeException.
		If xml...<Scope>.First().Value = ValidityScope.Machine.ToString() Then
			' GetMachineDirectory also creates the target folder if it is missing.
			CopyTo(licenseFileName, GetMachineDirectory(appName, vendorName))
			Return
		End If
		If xml...<Scope>.First().Value = ValidityScope.User.ToString() Then
			CopyTo(licenseFileName, GetUserDirectory(appName, vendorName))
			Return
		End If
		Throw New LicenseTypeException("Wrong Scope: " + xml...<Scope>.First().Value)
	End Sub

	Private Shared Sub CopyTo(sourceFilePath As String, targetDirectory As String)
		Dim fileName As String = Path.GetFileNameWithoutExtension(sourceFilePath)
		' MakeFileNameSave takes its argument ByRef, so the variable is cleaned in place as well
		' as returned.
		fileName = MakeFileNameSave(fileName)
		Dim targetFilePath As String = targetDirectory & Path.DirectorySeparatorChar & fileName & LicenseExtension
		Dim suffix As String = String.Empty
		' Never overwrites an existing file: if Pro.license exists it tries Pro_.license, then
		' Pro__.license, adding one underscore per taken name.
		While File.Exists(targetFilePath)
			suffix &= "_"
			targetFilePath = targetDirectory & Path.DirectorySeparatorChar & fileName & suffix & LicenseExtension
		End While
		File.Copy(sourceFilePath, targetFilePath)
	End Sub

	Private Shared Function MakeFileNameSave(ByRef fileName As String) As String
		' Invalid characters are dropped, not replaced, unlike MakeSafeForFileSystem, which puts
		' an underscore in their place.
		For Each invalidChar As Char In Path.GetInvalidFileNameChars()
			If fileName.Contains(invalidChar) Then
				fileName = fileName.Replace(invalidChar, "")
			End If
		Next
		Return fileName
	End Function

	Private Shared Sub VerifyFile(license As XDocument)
		' Both embedded schemas are passed because the license schema relies on the XML digital
		' signature schema for its Signature element.
		Dim schema As XDocument = XDocument.Load(Assembly.GetExecutingAssembly().GetManifestResourceStream(SchemaRessourceName))
		Dim sigSchema As XDocument = XDocument.Load(Assembly.GetExecutingAssembly().GetManifestResourceStream(SchemaSigRessourceName))
		Dim verifier As New XmlSchemaVerify()
		verifier.ValidateAgainSchema(license, New XDocument() {schema, sigSchema})
	End Sub

	Private Sub PopulateLicenses()
		' Order matters: user and machine files are loaded first, redundant duplicates are then
		' downgraded, and only after that are the good and bad lists split, so the downgraded
		' duplicates land in BadLicenses.
		SyncLock AppLock
			InitLicenseCollections()
			GetUserLicenses()
			GetMachineLicenses()
			CleanRedundantLicenses(_licenses)
			UpdateSpecialLicenseCollections()
			RenameLicenses()
		End SyncLock
	End Sub

	Public Sub RenameLicenses()
		' Runs over every license, valid or invalid, after the collections have been rebuilt.
		For Each license As License In _licenses
			LicenseRenamer.Rename(license)
		Next
	End Sub

	Private Sub UpdateSpecialLicenseCollections()
		InitCollection(_goodLicenses, _readonlyGoodLicenses)
		InitCollection(_badLicenses, _readonlyBadLicenses)
		UpdateCollection(_goodLicenses, _licenses.Where(Function(license) license.IsValid))
		UpdateCollection(_badLicenses, _licenses.Where(Function(license) Not license.IsValid))
	End Sub

	Private Shared Sub UpdateCollection(licenses As LicenseCollection, iEnumerable As IEnumerable(Of License))
		' Clears and refills the existing instance instead of replacing it, so read-only wrappers
		' already given to callers stay valid.
		licenses.Clear()
		licenses.AddRange(iEnumerable.ToList())
	End Sub

	Private Sub InitLicenseCollections()
		If _licenses Is Nothing Then
			_licenses = New LicenseCollection()
		End If
		_licenses.Clear()
	End Sub

	Private Sub GetUserLicenses()
		Dim userDirectory As String = GetUserDirectory(_applicationName, _vendorName)
		GetLicensesFromPath(userDirectory, ValidityScope.User)
		' Each watcher is created only on the first load. Later reloads triggered by the watcher
		' reuse it rather than stacking new ones.
		If _watcherUser Is Nothing Then
			_watcherUser = New FileSystemWatcher(userDirectory)
			_watcherUser.EnableRaisingEvents = True
		End If
	End Sub

	Public Shared Function GetUserDirectory(appName As String, vendorName As String) As String
		' Getting the path has the side effect of creating the folder, which Add depends on before
		' copying.
		Return GetAndCreatePath(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), appName, vendorName)
	End Function

	Public Shared Function GetMachineDirectory(appName As String, vendorName As String) As String
		Return GetAndCreatePath(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), appName, vendorName)
	End Function

	Private Sub GetMachineLicenses()
		Dim machineDirectory As String = GetMachineDirectory(_applicationName, VendorName)
		GetLicensesFromPath(machineDirectory, ValidityScope.Machine)
		If _watcherMachine Is Nothing Then
			_watcherMachine = New FileSystemWatcher(machineDirectory)
			_watcherMachine.EnableRaisingEvents = True
		End If
	End Sub

	''' <summary>
	''' Gives, for example, &lt;ApplicationData&gt;\Obdedex\Licenses\&lt;app&gt;. The folder is
	''' created if missing, because FileSystemWatcher rejects a directory that does not exist.
	''' </summary>
	Private Shared Function GetAndCreatePath(baseDirectory As String, appName As String, vendorName As String) As String
		baseDirectory = Path.Combine(baseDirectory, vendorName)
		baseDirectory = Path.Combine(baseDirectory, PathPartLicenses)
		baseDirectory = Path.Combine(baseDirectory, appName)
		CreatePathIfNotExists(baseDirectory)
		Return baseDirectory
	End Function

	Private Sub GetLicensesFromPath(path As String, validityScope As ValidityScope)
		' No extension filter is applied: every file in the folder is examined, and non-license
		' files end up as invalid entries.
		Dim files As IEnumerable(Of String) = Directory.EnumerateFiles(path)
		ExaminFiles(validityScope, files)
	End Sub

	Private Sub ExaminFiles(validityScope As ValidityScope, files As IEnumerable(Of String))
		For Each file As String In files
			If IsValidXmlLicenseFile(file) Then
				ExaminValidXmlLicenses(validityScope, file)
			Else
				' A file that fails XML parsing or schema validation gets an empty XDocument, so
				' the resulting InvalidLicense carries no license data.
				AddInvalidLicenseForXmlInvalid(file, String.Format(My.Resources.XmlLicenseFileIsNotValid))
			End If
		Next
	End Sub

	Private Sub ExaminValidXmlLicenses(validityScope As ValidityScope, file As String)
		Dim xmlLicense As XDocument = XDocument.Load(file)
		' A file whose Scope does not match the folder it sits in is rejected before its signature
		' is checked. For example, a Machine license placed in the user folder is rejected.
		If HasRightScope(xmlLicense, validityScope) Then
			ExamineRightScopeLicenses(file, xmlLicense)
			Return
		End If
		AddInvalidLicense(file, xmlLicense, String.Format(CultureInfo.CurrentCulture, My.Resources.ScopeIsNotValid, validityScope.ToString()))
	End Sub

	Private Sub ExamineRightScopeLicenses(file As String, xmlLicense As XDocument)
		If SignatureIsValid(xmlLicense) Then
			AddValidLicense(file, xmlLicense)
			Return
		End If
		AddInvalidLicense(file, xmlLicense, String.Format(CultureInfo.CurrentCulture, My.Resources.SignatureIsNotValid))
	End Sub

	Private Shared Sub CleanRedundantLicenses(licenses As LicenseCollection)
		Dim similarLicensesCollection As IEnumerable(Of IEnumerable(Of License)) = GetValidLicensesWithSameIdentifier(licenses)
		ReplaceRedundantLicensesWithInvalidLicense(licenses, similarLicensesCollection)
	End Sub

	Private Shared Sub ReplaceRedundantLicensesWithInvalidLicense(licenses As LicenseCollection, similarLicensesCollection As IEnumerable(Of IEnumerable(Of License)))
		For Each similarLicenses As IEnumerable(Of License) In similarLicensesCollection
			Dim redundantLicenses As New List(Of License)
			' Index 0 of each group is the newest license, because the group is sorted by
			' IssueDate descending, so it is kept. ElementAtOrDefault yields Nothing past the end
			' of the group, and those entries are skipped below.
			For index As Integer = 1 To licenses.Count - 1
				redundantLicenses.Add(similarLicenses.ElementAtOrDefault(index))
			Next
			For Each redundantLicense As License In redundantLicenses
				If redundantLicense IsNot Nothing Then
					Dim position As Integer = licenses.IndexOf(redundantLicense)
					Dim invalidLicense As New InvalidLicense(redundantLicense.FilePath, redundantLicense.LicenseBaseInformation, String.Format(CultureInfo.CurrentCulture, My.Resources.LicenseIsRedundant, redundantLicense.IssueDate.ToShortDateString()))
					' The duplicate is replaced at its own position, so the list keeps its count
					' and order. For example, three valid licenses with identifier A issued at t3
					' > t2 > t1 keep t3, and t2 and t1 become InvalidLicense entries marked
					' redundant.
					licenses(position) = invalidLicense
				End If
			Next
		Next
	End Sub

	Private Shared Function GetValidLicensesWithSameIdentifier(licenses As LicenseCollection) As IEnumerable(Of IEnumerable(Of License))
		Dim similarLicensesCollection As New Collection(Of IOrderedEnumerable(Of License))
		For index As Integer = 0 To licenses.Count - 1
			Dim currentLicense As License = licenses(index)
			' Already-invalid licenses never start a group. Because the group filter also requires
			' the same runtime type as the current license, they never join one either.
			If currentLicense.GetType() IsNot GetType(InvalidLicense) Then
				FindLicensesWithSameIdentifierAndType(licenses, similarLicensesCollection, currentLicense)
			End If
		Next
		Return similarLicensesCollection
	End Function

	Private Shared Sub FindLicensesWithSameIdentifierAndType(licenses As LicenseCollection, similarLicensesCollection As Collection(Of IOrderedEnumerable(Of License)), currentLicense As License)
		Dim similarLicenses As IOrderedEnumerable(Of License) = licenses.Where(Function(license) license.Identifier = currentLicense.Identifier And license.GetType() Is currentLicense.GetType()).OrderByDescending(Function(license) license.IssueDate)
		' Each group contains at least currentLicense itself. The intersect check stops the same
		' group from being added again when a later member of it is visited.
		If similarLicenses.Count() > 0 AndAlso Not CollectionContainsCollectionWithElementFromSecondCollection(similarLicensesCollection, similarLicenses) Then
			similarLicensesCollection.Add(similarLicenses)
		End If
	End Sub

	Private Shared Function CollectionContainsCollectionWithElementFromSecondCollection(similarLicensesCollection As Collection(Of IOrderedEnumerable(Of License)), similiarLicenses As IOrderedEnumerable(Of License)) As Boolean
		For Each existingLicenses As IOrderedEnumerable(Of License) In similarLicensesCollection
			If existingLicenses.Intersect(similiarLicenses).Count() > 0 Then
				Return True
			End If
		Next
		Return False
	End Function

	Private Shared Function MakeSafeForFileSystem(appName As String) As String
		Dim builder As New StringBuilder(appName)
		' Replaces invalid path characters with underscores, so distinct names can map to the same
		' folder and the same lock.
		For Each invalidChar As Char In Path.GetInvalidPathChars()
			builder.Replace(invalidChar, "_"c)
		Next
		Return builder.ToString()
	End Function

	Private Shared Function IsValidXmlLicenseFile(file As String) As Boolean
		Try
			Dim xmlLicense As XDocument = XDocument.Load(file)
			Dim schema As XDocument = XDocument.Load(Assembly.GetExecutingAssembly().GetManifestResourceStream(SchemaRessourceName))
			Dim sigSchema As XDocument = XDocument.Load(Assembly.GetExecutingAssembly().GetManifestResourceStream(SchemaSigRessourceName))
			Dim verifier As New XmlSchemaVerify()
			' Exceptions other than the two caught below, such as I/O errors, propagate out of
			' PopulateLicenses.
			Return verifier.IsValidXmlDocument(xmlLicense, New XDocument() {schema, sigSchema})
		Catch ex As XmlException
			Logger.WarnException(My.Resources.XmlFileIsNotValidXml, ex)
			Return False
		Catch ex As XmlSchemaValidationException
			Logger.WarnException(My.Resources.XmlFileIsNotValidSchema, ex)
			Return False
		End Try
	End Function

	Private Shared Function HasRightScope(xmlLicense As XDocument, validityScope As ValidityScope) As Boolean
		' Value on an element sequence reads only the first Scope element. If none exists it
		' yields Nothing, which matches neither scope name.
		If xmlLicense...<Scope>.Value = validityScope.ToString() Then
			Return True
		Else
			Return False
		End If
	End Function

	Private Function SignatureIsValid(xml As XDocument) As Boolean
		' The signature check works on System.Xml.XmlDocument, so the LINQ document is converted
		' first.
		Return XmlDocumentSigning.VerifyXmlDocument(xml.ToXmlDocument(), _keyStore.CryptoServiceProvider)
	End Function

	Private Sub AddInvalidLicenseForXmlInvalid(file As String, message As String)
		Dim xml As New XDocument()
		AddInvalidLicense(file, xml, message)
	End Sub

	Private Sub AddInvalidLicense(file As String, xml As XDocument, message As String)
		Dim license As New InvalidLicense(file, xml, message)
		_licenses.Add(license)
	End Sub

	Private Sub AddValidLicense(file As String, xmlLicense As XDocument)
		' The concrete License type is picked from the root element's local name and must have a
		' constructor taking the file path and the XDocument, in that order.
		Dim license As License = CType(Activator.CreateInstance(LicenseTypeChecker.GetLicenseType(xmlLicense.Root.Name.LocalName), New Object() {file, xmlLicense}), License)
		_licenses.Add(license)
	End Sub

	Private Shared Sub CreatePathIfNotExists(path As String)
		If Not Directory.Exists(path) Then
			Directory.CreateDirectory(path)
		End If
	End Sub

	<SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")>
	Private Sub _fileSystemWatcher_OnChange(sender As Object, e As FileSystemEventArgs) Handles _watcherUser.Created, _watcherUser.Changed, _watcherUser.Deleted, _watcherMachine.Created, _watcherMachine.Changed, _watcherMachine.Deleted
		Try
			PopulateLicenses()
		Catch ex As Exception
			Logger.ErrorException(My.Resources.AnErrorOccuredWhileWatchingTheFileSystem, ex)
		End Try
	End Sub

	Protected Overridable Sub Dispose(disposing As Boolean)
		If Not _disposedValue Then
			' Only the managed watchers are released, and only when called through Dispose(). The
			' flag is set either way, so a second call does nothing.
			If disposing Then
				If _watcherMachine IsNot Nothing Then
					_watcherMachine.Dispose()
				End If
				If _watcherUser IsNot Nothing Then
					_watcherUser.Dispose()
				End If
			End If
		End If
		_disposedValue = True
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		Dispose(True)
		' Tells the garbage collector that the object has already been cleaned up, so it does not
		' need to finalize it.
		GC.SuppressFinalize(Me)
	End Sub

End Class
