Imports System.IO
Imports System.IO.Abstractions
Imports GalaSoft.MvvmLight.Messaging
Imports Obdedex.MeasurementFramework.Zip
Imports Talbelia.AccuGold.ViewModel.Helpers
Imports Talbelia.AccuGold.ViewModel.Helpers.Zip
Imports Talbelia.AccuGold.ViewModel.ViewModels.Helpers
Imports Talbelia.AccuGold.ViewModel.YukonAdapters
Imports Talbelia.Yukon.YukonClient.Contracts
Imports Xunit

''' <summary>
''' The settings view hands the chosen zip to the importer with the real file system and zip reader;
''' the device model's adapter passes the importer's request on to the device.
''' </summary>
Public Class ProfileLibraryImportTests
    Implements IDisposable

    ''' <summary>
    ''' The archive goes to a unique temp path, so repeated runs never share a file. Dispose deletes
    ''' it.
    ''' </summary>
    Private ReadOnly _zipPath As String = Path.Combine(Path.GetTempPath(), "ProfileLibrary_" & Guid.NewGuid().ToString("N") & ".zip")
    ''' <summary>
    ''' The backup name is the library folder's own path plus a unique suffix, so it sits next to
    ''' the library. The constructor moves an existing library here, and Dispose moves it back once
    ''' the test's folder is gone.
    ''' </summary>
    Private ReadOnly _backupPath As String = ResourcesPathHelper.ProfileLibraryPath & "_" & Guid.NewGuid().ToString("N")
    ''' <summary>
    ''' Holds the highest folder on the resources path that did not exist before the test, or
    ''' Nothing if the resources folder already existed. Dispose deletes it, so folders the test
    ''' caused to be created do not remain.
    ''' </summary>
    Private ReadOnly _createdRoot As String

    Private Class Device
        Implements ICanUpdateMeasurementProfileLibrary
        Public Updates As Integer
        Public Sub UpdateMeasurementProfileLibrary() Implements ICanUpdateMeasurementProfileLibrary.UpdateMeasurementProfileLibrary
            Updates += 1
        End Sub
    End Class

    Public Sub New()
        ' The library folder is fixed under the common application data; an existing one is kept aside.
        _createdRoot = ResourcesPathHelper.YukonResourcesPath
        ' This walks up until the parent exists. For example, if only A exists on the path A\B\C,
        ' the loop stops at A\B, the topmost folder that the test's CreateDirectory will make.
        While Not Directory.Exists(Path.GetDirectoryName(_createdRoot))
            _createdRoot = Path.GetDirectoryName(_createdRoot)
        End While
        ' After the loop the parent always exists. So this folder can exist only when the loop
        ' never moved, meaning the resources folder was already there and nothing needs removing.
        If Directory.Exists(_createdRoot) Then _createdRoot = Nothing
        ' Moving the user's library aside lets the assertions see only the test's files.
        If Directory.Exists(ResourcesPathHelper.ProfileLibraryPath) Then Directory.Move(ResourcesPathHelper.ProfileLibraryPath, _backupPath)
    End Sub

    <Fact>
    Public Sub ImportUnpacksTheLibraryZipAndAsksTheDeviceToUpdate()
        Directory.CreateDirectory(ResourcesPathHelper.ProfileLibraryPath)
        ' The seeded file must be gone after the import, because the assertion expects Mammo.xml
        ' to be the only file.
        File.WriteAllText(Path.Combine(ResourcesPathHelper.ProfileLibraryPath, "old.xml"), "old")
        ' Both the stream and the archive are disposed before the importer reads the file at this
        ' path.
        Using stream = File.Create(_zipPath), zip As New ZipFile(stream)
            ' The entry sits under a LibraryProfiles folder, yet the assertions expect Mammo.xml
            ' directly in the library folder.
            zip.AddEntry("LibraryProfiles/Mammo.xml", "<Profile Name=""Mammo""/>")
        End Using
        Dim messenger As New Messenger()
        Dim device As New Device()
        ' The adapter registers on the same messenger as the importer, so the importer's request
        ' reaches the device through it.
        Dim adapter As New UpdateMeasurementProfileLibraryAdapter(device, messenger)

        Dim imported = New ProfileLibraryImporter(messenger).ImportProfileLibrary(_zipPath, New FileSystem(), New ZipFileReaderWrapper())

        Assert.True(imported)
        ' Comparing file names only keeps the check independent of the absolute library path.
        Assert.Equal({"Mammo.xml"}, Directory.GetFiles(ResourcesPathHelper.ProfileLibraryPath).Select(Function(f) Path.GetFileName(f)))
        Assert.Equal("<Profile Name=""Mammo""/>", File.ReadAllText(Path.Combine(ResourcesPathHelper.ProfileLibraryPath, "Mammo.xml")))
        Assert.Equal(1, device.Updates)
    End Sub

    ''' <summary>
    ''' A chosen file that is no zip archive is reported as a failed import, and the device is not
    ''' asked to update its library.
    ''' </summary>
    <Fact>
    Public Sub ImportOfAFileThatIsNoZipFailsAndAsksNoUpdate()
        ' This is plain text, not an archive.
        File.WriteAllText(_zipPath, "no archive")
        Dim messenger As New Messenger()
        Dim device As New Device()
        Dim adapter As New UpdateMeasurementProfileLibraryAdapter(device, messenger)

        Dim imported = New ProfileLibraryImporter(messenger).ImportProfileLibrary(_zipPath, New FileSystem(), New ZipFileReaderWrapper())

        Assert.False(imported)
        Assert.Equal(0, device.Updates)
        ' Keeps the adapter reachable until after the assertion, so a zero count cannot come from
        ' a registration lost to collection.
        GC.KeepAlive(adapter)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If File.Exists(_zipPath) Then File.Delete(_zipPath)
        ' The test's folder is removed before the backup is restored, because Directory.Move fails
        ' when the destination exists.
        If Directory.Exists(ResourcesPathHelper.ProfileLibraryPath) Then Directory.Delete(ResourcesPathHelper.ProfileLibraryPath, True)
        If Directory.Exists(_backupPath) Then Directory.Move(_backupPath, ResourcesPathHelper.ProfileLibraryPath)
        If _createdRoot IsNot Nothing AndAlso Directory.Exists(_createdRoot) Then Directory.Delete(_createdRoot, True)
    End Sub
End Class
